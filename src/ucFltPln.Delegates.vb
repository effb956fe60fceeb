' Declares delegate signatures for cross-thread updates, each taking the target label, text box,
' grid or radio button plus the value or position to apply to it.
Imports System.Security.AccessControl
Imports System.Threading
Imports GMap.NET
Imports System.Resources

Partial Public Class ucFltPln
    Inherits System.Windows.Forms.UserControl

    'Cross Thread Calls to change data input controls
    Private Delegate Sub SetEvlPnlCallBk(Lbl As Label, txt As String)
    Private Delegate Sub SetSpaceTxtCallBk(TxtBox As TextBox, txt As String)
    Private Delegate Sub RejoinCallBk(DGV As DataGridView, Pos As Integer)
    Private Delegate Sub SetSpaceChkCallBk(RB As RadioButton, chk As Boolean)

End Class
