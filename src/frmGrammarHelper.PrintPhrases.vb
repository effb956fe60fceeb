' Builds a color-formatted, printable listing of grammar phrases in a hidden rich-text print
' control, and keeps the phrase combo boxes in step with one another. Choosing a phrase type
' filters ControllerDefs by that type and the selected controller to fill the phrase-name list.
' Choosing a name loads that subject's phrases from GrmrMgr into bsPhrases and sets the allowed
' controller types on the current phrase. The print button walks each interaction type and each
' subject under it, writing headings, controller types and phrases through PrintPhrase, then
' offers the print dialog. PrintControl is created on first use and shared by every printing
' method, which all append to its text.
Imports System.Drawing.Printing

Partial Public Class frmGrammarHelper

    Inherits Form
    Dim GrmrMgr As GrmrDataMgr
    ''' <summary>
    ''' Every filter in this form queries this list, so it must be assigned before any handler runs,
    ''' or the LINQ calls fail on Nothing.
    ''' </summary>
    Dim ControllerDefs As List(Of ControllerInteractionSubject)

    ''' <summary>
    ''' Created on demand and never shown, so its text exists only to be printed.
    ''' </summary>
    Dim PrintControl As RTBPrintControl

    ''' <summary>
    ''' Rebinding cbPhraseNames replaces its items and can change its selection, which in turn runs
    ''' cbPhraseNames_SelectedIndexChanged.
    ''' </summary>
    Private Sub cbPhraseTypes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPhraseTypes.SelectedIndexChanged
        Dim PhraseType = cbPhraseTypes.SelectedItem
        Dim ControllerName = cbControllerNames.SelectedItem
        Dim Subjects = ControllerDefs.Where(Function(x) x.InteractionType = PhraseType AndAlso x.ControllerName = ControllerName)
        Dim SubjectNames = Subjects.Select(Function(x) x.SubjectName)
        cbPhraseNames.DataSource = SubjectNames.ToList()
    End Sub

    Private Sub cbPhraseNames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPhraseNames.SelectedIndexChanged
        ' The phrase lookup uses only the type and subject name, while the controller name narrows
        ' only the list of subject names.
        Dim Phrases As List(Of GrammarData) = GrmrMgr.GetGrmrPhrases(CType(cbPhraseTypes.SelectedItem, SpeechInteractionType), CStr(cbPhraseNames.SelectedItem))
        bsPhrases.DataSource = Phrases
        ' This match spans all controllers, so AllowedTypes holds one entry per matching
        ' definition, and duplicates are kept.
        Dim Subjects = ControllerDefs.Where(Function(x) x.InteractionType = CType(cbPhraseTypes.SelectedItem, SpeechInteractionType) AndAlso x.SubjectName = CStr(cbPhraseNames.SelectedItem))
        Dim AllowedTypes As List(Of ATCControllerType) = Subjects.Select(Function(x) x.ControllerType).ToList()
        ' An empty phrase list leaves Current as Nothing, and then no phrase is changed.
        If bsPhrases.Current IsNot Nothing Then
            Dim gd As GrammarData = DirectCast(bsPhrases.Current, GrammarData)
            ' Clearing first stops the types from piling up when the same subject is picked again.
            gd.AllowedControllerTypes.Clear()
            gd.AllowedControllerTypes.AddRange(AllowedTypes)
            bsPhrases.ResetBindings(False)
        End If
    End Sub

    Private Sub btnPrintAllPhrases_Click(sender As Object, e As EventArgs) Handles btnPrintAllPhrases.Click
        If PrintControl Is Nothing Then
            PrintControl = New RTBPrintControl()
            PrintControl.Visible = False
        End If
        ' Clearing the control and moving the caret to the start makes each run print a fresh
        ' document.
        PrintControl.Clear()
        PrintControl.Select(0, 0)
        Dim Defs As List(Of ControllerInteractionSubject) = ControllerDefs
        ' Distinct and then OrderBy on the enum give one heading per type, in ascending enum value
        ' order.
        Dim InteractionTypes As List(Of SpeechInteractionType) = Defs.Select(Function(x) x.InteractionType).Distinct().ToList()
        For Each PhraseType As SpeechInteractionType In InteractionTypes.OrderBy(Function(t) t)
            PrintControl.SelectionFont = New Font("", 18.0F, FontStyle.Bold)
            PrintControl.SelectionColor = Color.Blue
            PrintControl.AppendText("" & [Enum].GetName(GetType(SpeechInteractionType), PhraseType) & "")
            Dim SubjectNames As List(Of String) = ControllerDefs.Where(Function(x) x.InteractionType = PhraseType).Select(Function(x) x.SubjectName).Distinct().ToList()
            For Each PhraseName As String In SubjectNames.OrderBy(Function(n) n)
                PrintControl.SelectionFont = New Font("", 12.0F, FontStyle.Bold)
                PrintControl.SelectionColor = Color.Red
                PrintControl.AppendText("" & PhraseName & "")
                Dim Phrases As List(Of GrammarData) = GrmrMgr.GetGrmrPhrases(PhraseType, PhraseName).ToList()
                ' Distinct controller types for this type and subject pair, listed in the order
                ' they first appear in ControllerDefs.
                Dim CtrlTypes As List(Of ATCControllerType) = ControllerDefs.Where(Function(x) x.InteractionType = PhraseType AndAlso x.SubjectName = PhraseName).Select(Function(x) x.ControllerType).Distinct().ToList()
                PrintControl.SelectionFont = New Font("", 12.0F, FontStyle.Bold)
                PrintControl.SelectionColor = Color.Blue
                PrintControl.AppendText("")
                ' The font and color are set once here, before the loop, so they cover the whole
                ' run of controller-type names.
                PrintControl.SelectionFont = New Font("", 10.0F, FontStyle.Bold)
                PrintControl.SelectionColor = Color.Black
                For Each CtrlType As ATCControllerType In CtrlTypes
                    ' Because CtrlTypes is distinct, only the final entry equals Last(). For types
                    ' A, B, C, only C gets the closing suffix.
                    PrintControl.AppendText([Enum].GetName(GetType(ATCControllerType), CtrlType) & IIf(CtrlType = CtrlTypes.Last(), "", ""))
                Next
                PrintControl.AppendText("")
                For Each gd As GrammarData In Phrases
                    ' ClearFirst is False, so each phrase is appended after the headings instead
                    ' of wiping them.
                    PrintPhrase(gd, False)
                Next
            Next
        Next
        If PrintDialog1.ShowDialog() = DialogResult.OK Then
            PrintDocument1.Print()
        End If
    End Sub

    ''' <summary>
    ''' Writes the raw phrase in brown, then the PhraseSpokenString result in bold green. Passing
    ''' True for ClearFirst starts a new document.
    ''' </summary>
    Private Sub PrintPhrase(gd As GrammarData, ClearFirst As Boolean)
        If PrintControl Is Nothing Then
            PrintControl = New RTBPrintControl()
            PrintControl.Visible = False
        End If
        If ClearFirst Then
            PrintControl.Clear()
            PrintControl.Select(0, 0)
        Else
            PrintControl.SelectionStart = PrintControl.Text.Length
        End If
        ' The caret is moved to the end on both paths, which after a clear is position 0.
        PrintControl.SelectionStart = PrintControl.Text.Length
        PrintControl.SelectionFont = New Font("", 12.0F, FontStyle.Regular)
        PrintControl.SelectionColor = Color.Brown
        PrintControl.AppendText("" & gd.Phrase & "")
        Dim Expanded As String = PhraseSpokenString(gd.Phrase, False) & ""
        PrintControl.SelectionFont = New Font("", 12.0F, FontStyle.Bold)
        PrintControl.SelectionColor = Color.Green
        PrintControl.AppendText("" & Expanded)
    End Sub

    Private Sub ShowControllerGrammar(sender As Object, e As EventArgs)
        If PrintControl Is Nothing Then
            PrintControl = New RTBPrintControl()
            PrintControl.Visible = False
        End If
        ' Does nothing until a controller name is selected.
        If cbControllerNames.SelectedItem IsNot Nothing Then
            PrintControllerPhrases(CStr(cbControllerNames.SelectedItem))
        End If
    End Sub

    Private Sub PrintControllerPhrases(ControllerName As String)
    End Sub

    ''' <summary>
    ''' Picks one style for the header line: black for text, blue for a OneOf group, or green for an
    ''' unnamed optional item with no value. Each level indents three spaces, so Level 2 gives six.
    ''' It then prints the children through PrintSubItem and the rules through PrintGrammarRule.
    ''' </summary>
    Private Sub PrintGrammarItem(item As GrammarItem)
        Dim ItemValue As String
        ItemValue = item.Value.Trim()
        If Not String.IsNullOrEmpty(ItemValue) Then
            PrintControl.SelectionStart = PrintControl.Text.Length
            PrintControl.SelectionFont = New Font("", 10.0F, FontStyle.Regular)
            PrintControl.SelectionColor = Color.Black
            PrintControl.AppendText(Space(item.Level * 3) & IIf(item.OptionalPhrase, "", "") & ItemValue & "")
        ElseIf item.OneOf Then
            PrintControl.SelectionStart = PrintControl.Text.Length
            PrintControl.SelectionFont = New Font("", 10.0F, FontStyle.Regular)
            PrintControl.SelectionColor = Color.Blue
            PrintControl.AppendText(Space(item.Level * 3) & "")
        ElseIf item.OptionalPhrase Then
            ' The value is checked here without Trim. A whitespace-only Value such as "  " is
            ' empty after trimming above but fails this test, so no header is printed for it.
            If String.IsNullOrEmpty(item.Name) Then
                If String.IsNullOrEmpty(item.Value) Then
                    PrintControl.SelectionStart = PrintControl.Text.Length
                    PrintControl.SelectionFont = New Font("", 10.0F, FontStyle.Regular)
                    PrintControl.SelectionColor = Color.Green
                    PrintControl.AppendText(Space(item.Level * 3) & "")
                End If
            End If
        End If
        For Each child As GrammarItem In item.Items
            PrintSubItem(child)
        Next
        For Each rule As GrammarRule In item.Rules
            PrintGrammarRule(rule)
        Next
        PrintControl.AppendText("")
    End Sub

    ''' <summary>
    ''' Works like PrintGrammarItem but does not trim Value, so a whitespace-only value is printed
    ''' as a black text line. It recurses through the whole item tree.
    ''' </summary>
    Private Sub PrintSubItem(item As GrammarItem)
        Dim ItemValue As String
        ItemValue = item.Value
        If Not String.IsNullOrEmpty(ItemValue) Then
            PrintControl.SelectionStart = PrintControl.Text.Length
            PrintControl.SelectionFont = New Font("", 10.0F, FontStyle.Regular)
            PrintControl.SelectionColor = Color.Black
            PrintControl.AppendText(Space(item.Level * 3) & IIf(item.OptionalPhrase, "", "") & ItemValue & "")
        ElseIf item.OneOf Then
            PrintControl.SelectionStart = PrintControl.Text.Length
            PrintControl.SelectionFont = New Font("", 10.0F, FontStyle.Regular)
            PrintControl.SelectionColor = Color.Blue
            PrintControl.AppendText(Space(item.Level * 3) & "")
        ElseIf item.OptionalPhrase Then
            If String.IsNullOrEmpty(item.Name) Then
                If String.IsNullOrEmpty(item.Value) Then
                    PrintControl.SelectionStart = PrintControl.Text.Length
                    PrintControl.SelectionFont = New Font("", 10.0F, FontStyle.Regular)
                    PrintControl.SelectionColor = Color.Green
                    PrintControl.AppendText(Space(item.Level * 3) & "")
                End If
            End If
        End If
        For Each child As GrammarItem In item.Items
            PrintSubItem(child)
        Next
        ' The separator is added only for more than one child: one child gives none, three give
        ' one.
        If item.Items.Count > 1 Then
            PrintControl.AppendText("")
        End If
        For Each rule As GrammarRule In item.Rules
            PrintGrammarRule(rule)
        Next
        ' Rules follow the same rule: a separator only after two or more of them.
        If item.Rules.Count > 1 Then
            PrintControl.AppendText("")
        End If
    End Sub
End Class
