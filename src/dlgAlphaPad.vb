''' <summary>
''' An on-screen letter keypad dialog that builds up a string in its entry text box. Each handled
''' letter-style button appends its own caption, Space appends a blank, Backspace drops the last
''' character, and Clear empties the box. Callers preset or read the text through Value. Pressing
''' Enter in the box, or the Enter button, sets the result to OK, and Cancel sets it to Cancel.
''' </summary>
Public Class dlgAlphaPad
#Region "Public Methods"
    Public Sub Clear()
        Me.txtAlphaPadEntry.Clear()
    End Sub

    Public Property Value() As String
        Get
            Return Me.txtAlphaPadEntry.Text
        End Get
        Set(ByVal Value As String)
            Me.txtAlphaPadEntry.Text = Value
        End Set
    End Property
#End Region

#Region "Private Methods"

    Private Sub btnAlphaPad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlphaPadPoint.Click, BtnSingleLine1.Click, BtnSingleLine2.Click, btnAlphaPadY.Click, BtnSingleLine3.Click, btnAlphaPadZ.Click, BtnSingleLine4.Click, btnAlphaPadT.Click, BtnSingleLine5.Click, btnAlphaPadU.Click, BtnSingleLine6.Click, btnAlphaPadV.Click, BtnSingleLine7.Click, btnAlphaPadX.Click, BtnSingleLine8.Click, btnAlphaPadW.Click, BtnSingleLine9.Click, btnAlphaPadS.Click, BtnSingleLine10.Click, btnAlphaPadN.Click, btnAlphaPadO.Click, btnAlphaPadP.Click, btnAlphaPadR.Click, btnAlphaPadQ.Click, btnAlphaPadM.Click, btnAlphaPadH.Click, btnAlphaPadI.Click, btnAlphaPadJ.Click, btnAlphaPadL.Click, btnAlphaPadK.Click, btnAlphaPadG.Click, btnAlphaPadB.Click, btnAlphaPadC.Click, btnAlphaPadD.Click, btnAlphaPadF.Click, btnAlphaPadE.Click, btnAlphaPadA.Click
        ' sender is typed as Object, so .Text is late-bound; every control in the Handles list
        ' must expose Text. A button captioned "A" turns "AB" into "ABA".
        Me.AddKey(CStr(sender.Text))
    End Sub

    Private Sub btnAlphaPadSpace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlphaPadSpace.Click
        Me.AddKey(" ")
    End Sub

    Private Sub btnAlphaPadBackspace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlphaPadBackspace.Click
        ' The length check keeps Substring from getting a negative length on an empty box; "CAT"
        ' (length 3) becomes Substring(0, 2) = "CA".
        If ( Me.txtAlphaPadEntry.Text.Length > 0 ) Then
            Me.txtAlphaPadEntry.Text = Me.txtAlphaPadEntry.Text.Substring(0, Me.txtAlphaPadEntry.Text.Length - 1)
        End If
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Me.Clear()
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Keeps the keypad above other windows while it is open.
        Me.TopMost = True
    End Sub

    Private Sub Me_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Focus is set once the form is visible, so physical keystrokes, including Enter, reach
        ' the entry box.
        Dim nResult As Boolean = Me.txtAlphaPadEntry.Focus()
    End Sub

    Private Sub txtAlphaPadEntry_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlphaPadEntry.KeyDown
        If ( e.KeyCode = Keys.Enter ) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            ' The Enter key hides the form, while the Enter button closes it.
            Me.Hide()
        End If
    End Sub

    Private Sub btnAlphaPadCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAlphaPadCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnAlphaPadEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlphaPadEnter.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    Private Sub AddKey(ByVal value As String)
        ' Always appends at the end of the text, whatever the caret position.
        Me.txtAlphaPadEntry.Text = Me.txtAlphaPadEntry.Text + value
    End Sub
#End Region
End Class
