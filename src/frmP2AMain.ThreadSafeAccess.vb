' Moves work from background threads onto the form's UI thread. The UI*Action methods hand a
' delegate to SynchContext.Send, which blocks the caller until the delegate has run on that
' context's thread. The private helpers check InvokeRequired and, off the UI thread, use
' Control.Invoke to re-run themselves there with the same arguments, where the second pass touches
' the control directly.
Partial Public Class frmP2AMain
    Inherits System.Windows.Forms.Form

#Region "Class Properties"

    ''' <summary>
    ''' Must be assigned before any UI*Action method is called, since each one calls Send on it.
    ''' </summary>
    Public Property SynchContext As WindowsFormsSynchronizationContext

    Public Sub UIBindingSourceAction(Of T As BindingSource)(ByVal control As T, ByVal Action As Action(Of BindingSource))
        SynchContext.Send(
            Sub()
                Action.Invoke(control)
            End Sub,
            Nothing)
    End Sub

    Public Sub UIFormAction(Of T As Form)(ByVal Frm As T, ByVal Action As Action(Of Form))
        SynchContext.Send(
            Sub()
                Action.Invoke(Frm)
            End Sub,
            Nothing)
    End Sub

    Public Sub UIAction(Of T As Control)(ByVal control As T, ByVal Action As Action(Of Control))
        SynchContext.Send(
            Sub()
                Action.Invoke(control)
            End Sub,
            Nothing)
    End Sub

    Private WithEvents ucMap1 As ucMap

#End Region

#Region "Thread-safe Control Access"

    Private Sub SetCallSignText(ByVal text As String)
        If txtCallSign.InvokeRequired Then
            Dim d As Object = txtCallSign.Invoke(New SetCallSignTextCallback(AddressOf SetCallSignText), New Object() {text})
            Return
        End If
        txtCallSign.Text = text
    End Sub

    Private Sub SetTextBoxText(ByVal txtBox As TextBox, ByVal text As String)
        If txtBox.InvokeRequired Then
            Dim b As Object = txtBox.Invoke(New SetTextBoxTextCallback(AddressOf SetTextBoxText), New Object() {txtBox, text})
            Return
        End If
        txtBox.Text = text
    End Sub

    Private Sub SetComboDataSource(ByVal cbo As ComboBox, ByVal dataSource As Object)
        If cbo.InvokeRequired Then
            ' Invoke waits until the re-entered call has set the data source, so the caller can
            ' rely on it once this returns.
            cbo.Invoke(New SetComboDataSourceCallback(AddressOf SetComboDataSource), New Object() {cbo, dataSource})
            Return
        End If
        cbo.DataSource = dataSource
    End Sub

    Private Function GetComboSelectedItem(ByVal cbo As ComboBox) As Object
        Dim item As Object
        If cbo.InvokeRequired Then
            ' Invoke blocks and returns the re-entered call's result, so item holds SelectedItem
            ' as read on the UI thread.
            item = cbo.Invoke(New GetComboSelectedItemCallback(AddressOf GetComboSelectedItem), New Object() {cbo})
        Else
            item = cbo.SelectedItem
        End If
        Return item
    End Function

#End Region

End Class
