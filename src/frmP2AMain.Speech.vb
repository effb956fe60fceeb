Partial Public Class frmP2AMain

    ' The Say It panel and the conversation text of the main window.

    ''' <summary>
    ''' Shows the phrase in the conversation and speaks it in the pilot voice; once spoken it goes to
    ''' ATC as if heard (modTTSGlobal.SayItSpeak, which keeps it among the recent phrases by the Say It
    ''' header). A leading list number ("1) ") is only shown.
    ''' </summary>
    Public Sub SayIt(Phrase As String, TxtColor As Color)
        If String.IsNullOrEmpty(Phrase) Then Return
        Dim spoken As String = Phrase
        If spoken.Length > 3 AndAlso Char.IsDigit(spoken(0)) AndAlso spoken.Substring(1, 2) = ") " Then spoken = spoken.Substring(3)
        AddConversationText(Phrase & vbCrLf, TxtColor)
        SayItSpeak(_PhraseBalloon_Command & spoken)
    End Sub

    ''' <summary>A line the speech module publishes (ATC or pilot) goes into the conversation.</summary>
    Private Sub OnPublishRequestReceived(Phrase As String, TxtColor As Color)
        If String.IsNullOrEmpty(Phrase) Then Return
        AddConversationText(Phrase & If(Phrase.EndsWith(vbCrLf), "", vbCrLf), TxtColor)
    End Sub

    ''' <summary>
    ''' The interaction types of the phrases the tuned controller accepts, for the phrase-type list.
    ''' </summary>
    Private Sub CreatePhraseTypeData()
        Dim items As List(Of GrammarData) = PhrasesForTunedController()
        Dim types As List(Of SpeechInteractionType) = items.Select(Function(g) g.Type).Distinct.OrderBy(Function(t) t).ToList
        UIAction(Of ComboBox)(cbPhraseTypes, Sub(c)
                                                 Dim cb As ComboBox = DirectCast(c, ComboBox)
                                                 cb.DataSource = types
                                             End Sub)
    End Sub

    ''' <summary>
    ''' Fills the Say It lists: the phrase types, then the phrases of the selected type for the
    ''' tuned controller and the present flight state.
    ''' </summary>
    Private Sub SetupGrammarLists()
        RemoveHandler cbPhraseTypes.SelectedIndexChanged, AddressOf PhraseTypeChanged
        CreatePhraseTypeData()
        AddHandler cbPhraseTypes.SelectedIndexChanged, AddressOf PhraseTypeChanged
        PhraseTypeChanged(cbPhraseTypes, EventArgs.Empty)
    End Sub

    Private Sub PhraseTypeChanged(sender As Object, e As EventArgs)
        If cbPhraseTypes.SelectedItem Is Nothing Then Return
        Dim t As SpeechInteractionType = CType(cbPhraseTypes.SelectedItem, SpeechInteractionType)
        Dim phrases As List(Of GrammarData) = PhrasesForTunedController().Where(Function(g) g.Type = t).ToList
        UIBindingSourceAction(bsPhrases, Sub(bs) bs.DataSource = phrases)
    End Sub

    ''' <summary>
    ''' The Say It phrases allowed for the tuned controller's type (all when none is tuned) and the
    ''' present flight state (a phrase without states is always allowed).
    ''' </summary>
    Private Function PhrasesForTunedController() As List(Of GrammarData)
        Dim all As List(Of GrammarData) = m_GrmrDataMgr.GetAllGrmrDataItems
        Dim ctlr As ATCController = Nothing
        If gRadioStack IsNot Nothing Then ctlr = gRadioStack.ActiveComController
        Dim state As FlightState = gATCFlt.State.State
        Return all.Where(Function(g) (ctlr Is Nothing OrElse Not ctlr.Type.HasValue OrElse g.AllowedControllerTypes.Count = 0 OrElse
                                      g.AllowedControllerTypes.Contains(ctlr.Type.Value)) AndAlso
                                     (g.AllowedFlightStates.Count = 0 OrElse g.AllowedFlightStates.Contains(state))).ToList
    End Function

    ''' <summary>
    ''' Saves the whole conversation of this session as a text file in the program's data folder
    ''' (Conversation_yyyyMMdd_HHmmss.txt).
    ''' </summary>
    Private Sub SaveConversationToTextFile()
        Try
            If String.IsNullOrEmpty(txtConversation.Text) Then Return
            Dim folder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Pilot2ATC", "Conversations")
            IO.Directory.CreateDirectory(folder)
            IO.File.WriteAllText(IO.Path.Combine(folder, "Conversation_" & Now.ToString("yyyyMMdd_HHmmss") & ".txt"), txtConversation.Text)
        Catch ex As Exception
            Trace.WriteLine("SaveConversationToTextFile: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the conversation shown so far to RecentCommunications.txt in the program's data
    ''' folder, before the text is cleared.
    ''' </summary>
    Private Sub SaveRecentCommumications()
        Try
            If String.IsNullOrEmpty(txtConversation.Text) Then Return
            Dim folder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Pilot2ATC")
            IO.Directory.CreateDirectory(folder)
            IO.File.AppendAllText(IO.Path.Combine(folder, "RecentCommunications.txt"),
                                  "---- " & Now.ToString("yyyy-MM-dd HH:mm:ss") & vbCrLf & txtConversation.Text & vbCrLf)
        Catch ex As Exception
            Trace.WriteLine("SaveRecentCommumications: " & ex.Message)
        End Try
    End Sub

End Class
