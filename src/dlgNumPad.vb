''' <summary>
''' Shows a numeric keypad dialog whose text box collects digits under per-mode rules chosen by
''' InputType. Digit keys go through AddByte, which checks length and value limits for the current
''' mode and may insert a dot before appending. The sign key, backspace and clear edit the same text
''' box directly. The caller sets InputType before showing the dialog, then reads Value after an OK
''' result from the Enter button or the Enter key.
''' </summary>
Public Class dlgNumPad
    Public Property InputType As String = My.Resources.Defines.CS_DLG_INPUT_NAV_FULL

    ''' <summary>
    ''' Reads and writes the text box directly, so a value set here is not checked against AddByte's
    ''' limits.
    ''' </summary>
    Public Property Value As String
        Get
            Return txtFreqEnter.Text
        End Get
        Set(value As String)
            txtFreqEnter.Text = value
        End Set
    End Property

    Sub Clear()
        txtFreqEnter.Text = ""
        txtFreqEnter.Focus()
    End Sub

    ''' <summary>
    ''' Checks the current text against the mode's limits and either drops the digit or falls
    ''' through to the append. Example for FREQ_FULL: "123" plus 4 gives "123.4".
    ''' </summary>
    Private Sub AddByte(aVal As Integer)
        Select Case InputType
            Case My.Resources.Defines.CS_DLG_INPUT_NAV_FULL
                ' At most four characters, and digits 8 and 9 are refused.
                If txtFreqEnter.Text.Length > 3 Then
                    Return
                ElseIf aVal > 7 Then
                    Return
                End If
            Case My.Resources.Defines.CS_DLG_INPUT_NAV_SHORT
                If txtFreqEnter.Text.Length > 2 Then
                    Return
                End If
            Case My.Resources.Defines.CS_DLG_INPUT_FREQ_FULL
                ' Refuses at seven characters. Six characters such as "123.45" still take one more
                ' digit.
                If txtFreqEnter.Text.Length > 6 Then
                    Return
                ElseIf txtFreqEnter.Text.Length = 3 Then
                    txtFreqEnter.Text &= "."
                End If
            Case My.Resources.Defines.CS_DLG_INPUT_FREQ_HZ
                If txtFreqEnter.Text.Length = 2 Then
                    txtFreqEnter.Text &= "."
                End If
            Case My.Resources.Defines.CS_DLG_INPUT_SQWK
                ' Drops the digit and moves the caret to the end. An InputType matching no case
                ' appends with no limit.
                If txtFreqEnter.Text.Length > 3 Then
                    txtFreqEnter.SelectionStart = txtFreqEnter.Text.Length
                    Return
                End If
        End Select

        txtFreqEnter.Text &= aVal.ToString
    End Sub

    Private Sub btnEnter_Click(sender As Object, e As EventArgs) Handles btnEnter.Click
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub Numbers_Click(sender As Object, e As EventArgs) Handles btnPlusMinus.Click, btnNum1.Click, btnNum9.Click, btnNum8.Click, btnNum7.Click, btnNum6.Click, btnNum5.Click, btnNum4.Click, btnNum3.Click, btnNum2.Click, btnNum0.Click
        ' The dispatch reads the key's caption: a digit or "+/-".
        If IsNumeric(sender.Text) Then
            AddByte(Val(sender.Text))
        ElseIf sender.Text = "+/-" Then
            If txtFreqEnter.Text.StartsWith("-") Then
                ' Replace strips every "-" in the text, not only the leading one.
                txtFreqEnter.Text = txtFreqEnter.Text.Replace("-", "")
            Else
                txtFreqEnter.Text = "-" & txtFreqEnter.Text
            End If
        End If
    End Sub

    Private Sub btnBackspace_Click(sender As Object, e As EventArgs) Handles btnBackspace.Click
        If txtFreqEnter.Text.Length > 0 Then
            ' Uses Contains, so any InputType that includes the SQWK or RA text matches. At length
            ' 5 two characters go, leaving three.
            If InputType.Contains(My.Resources.Defines.CS_DLG_INPUT_SQWK) OrElse InputType.Contains(My.Resources.Defines.CS_DLG_INPUT_RA) Then
                If txtFreqEnter.Text.Length = 5 Then
                    txtFreqEnter.Text = txtFreqEnter.Text.Substring(0, txtFreqEnter.Text.Length - 2)
                Else
                    txtFreqEnter.Text = txtFreqEnter.Text.Substring(0, txtFreqEnter.Text.Length - 1)
                End If
            Else
                txtFreqEnter.Text = txtFreqEnter.Text.Substring(0, txtFreqEnter.Text.Length - 1)
            End If

        End If
    End Sub

    Private Sub dlgNumPad_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.TopMost = True
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        Clear()
    End Sub

    Private Sub dlgNumPad_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        txtFreqEnter.Focus()
    End Sub

    Private Sub txtFreqEnter_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFreqEnter.KeyDown
        ' Confirms the same way as btnEnter.
        If e.KeyCode = Keys.Enter Then
            DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class
