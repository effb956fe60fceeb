''' <summary>
''' Delegates the windows use to re-enter their own methods on the UI thread through
''' Control.Invoke (each names the method shape it stands for). Argument arrays passed to Invoke
''' must follow the parameter order given here.
''' </summary>
Public Delegate Sub SetTextCallback(ByVal [text] As String, ByVal ld As Label)
Public Delegate Sub SetLabelTextCallback(ByVal lbl As Label, ByVal sText As String)
Public Delegate Sub SetTextBoxTextCallback(ByVal txt As TextBox, ByVal value As String)
Public Delegate Sub SetTextBoxValueCallback(ByVal ctrl As TextBox, ByVal Text As String)
Public Delegate Sub SetRadioButtonCheckedCallBack(ByVal ctl As RadioButton, ByVal Checked As Boolean)
Public Delegate Sub SetLabelValueInvoker(ByVal lbl As Label, ByVal value As String)
Public Delegate Sub SetLabelValueCallback(ByVal ctl As Label, ByVal Text As String)
Public Delegate Sub SetDataGridRowSelectionCallback(ByVal dg As DataGridView, ByVal row As Integer)
Public Delegate Sub SetCursorInvoker(ByVal c As Cursor, ByVal frm As Form)
Public Delegate Sub SetComboSelectedItemCallback(ByVal cbo As ComboBox, ByVal item As Object)
Public Delegate Sub SetComboDataSourceCallback(ByVal cbo As ComboBox, ByVal dataSource As Object)
Public Delegate Sub SetCallSignTextCallback(ByVal [text] As String)
Public Delegate Function GetComboSelectedItemCallback(ByVal cbo As ComboBox) As Object
Public Delegate Sub UpdateTextDelegate(ByVal InValue As String)
Public Delegate Sub AddConversationTextCallback(ByVal sText As String, ByVal clr As Color)
Public Delegate Sub ClearConversationTextCallback()

''' <summary>
''' FlightData.InitProgressChanged: raised without arguments; the progress is in
''' FlightData.InitProgress.
''' </summary>
Public Delegate Sub InitProgressChangedEventHandler()

Partial Public Class frmConfig
    ' frmConfig's SetLabelText takes (value, label), the reverse of the other windows.
    Private Delegate Sub SetLabelTextCallback(ByVal value As String, ByVal lbl As Label)
End Class
