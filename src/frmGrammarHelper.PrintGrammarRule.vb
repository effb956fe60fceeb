''' <summary>
''' Members of the grammar helper window that its other pieces call: the combo update guard, the
''' grammar printing of rules and items, and the practice status line.
''' </summary>
Partial Public Class frmGrammarHelper
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True while the combo boxes are being bound, so their change events do nothing.
    ''' </summary>
    Private CBoxUpdatesDisabled As Boolean

    ''' <summary>
    ''' Appends a rule to the print document: its name at the rule's level ("[" for an optional
    ''' rule, "&lt;" otherwise), then its items.
    ''' </summary>
    Private Sub PrintGrammarRule(rule As GrammarRule)
        If rule Is Nothing Then Exit Sub
        If Not String.IsNullOrEmpty(rule.Name) Then
            PrintControl.SelectionStart = PrintControl.Text.Length
            PrintControl.SelectionFont = New Font("Segoe UI", 10.0F, FontStyle.Regular)
            PrintControl.SelectionColor = Color.Red
            PrintControl.AppendText(Space(rule.Level * 3) & IIf(rule.OptionalPhrase, "[", "<") & rule.Name & ">" & vbCrLf)
        End If
        For Each item As GrammarItem In rule.Items
            PrintSubItem(item)
        Next
    End Sub

    ''' <summary>
    ''' Appends an item of a displayed rule (DisplayGrammar) to mPrintFormat: its value at the
    ''' item's level, then its children and rules.
    ''' </summary>
    Private Sub PrintSubNodes(node As GrammarItem)
        If node Is Nothing Then Exit Sub
        If Not String.IsNullOrEmpty(node.Value) Then
            mPrintFormat.SelectionStart = mPrintFormat.Text.Length
            mPrintFormat.SelectionFont = New System.Drawing.Font("Segoe UI", 10, FontStyle.Regular)
            mPrintFormat.SelectionColor = If(node.OptionalPhrase, Color.Green, Color.Black)
            mPrintFormat.AppendText(Space(node.Level * 3) & node.Value & vbCrLf)
        End If
        For Each child As GrammarItem In node.Items
            PrintSubNodes(child)
        Next
        For Each rule As GrammarRule In node.Rules
            DisplayGrammar(rule)
        Next
    End Sub

    ''' <summary>
    ''' Shows a practice message (an empty text clears it).
    ''' </summary>
    Private Sub CheckPracticePhrases(Msg As String)
        UpdatePracticeText(Msg)
    End Sub

End Class
