' Drives the grammar manager form's phrase editing and speech practice. Two combo boxes filter
' CtlrDataItems by type and name, and the chosen pair pulls grammar phrases from the grammar data
' manager into bsPhrases. The add and delete buttons edit the manager's in-memory list until Save
' writes it out. Practice builds an en-US SpeechRecognitionEngine through LoadPilotGrammar, and
' its recognition events append SpeechInteraction objects to SpeechBuffer; HandleRecognizedSpeech
' merges the whole buffer into one interaction and shows its fields in the practice text box.
' Pause releases the engine, so the next Practice click builds a fresh one.
#Region "Imports directives"
Imports System.ComponentModel
Imports System.Text

Imports System.Speech.Recognition
Imports System.Speech.Synthesis
Imports System.Speech


#End Region
Partial Public Class frmGrammarMgr
    Inherits System.Windows.Forms.Form

#Region "Declarations region"
    ' I want users to be able to modify phrases for each interaction so I need a separate field for each phrase
    ' and I might as well display it in a UI that the users have to figure out so writes phrases to the Db one at a time in the right fields
    ' so, we'll read the file into a list and then update the db from the file one by one
    Private CtlrDataItems As List(Of ControllerInteractionSubject)
#Disable Warning IDE0044 ' Add readonly modifier
    ''' <summary>
    ''' Read-only view of odataMgr; every phrase lookup, add, delete and save below goes through
    ''' this object.
    ''' </summary>
    Private ReadOnly Property GrmrMgr As GrmrDataMgr
        Get
            Return odataMgr
        End Get
    End Property
#Enable Warning IDE0044 ' Add readonly modifier
    ''' <summary>
    ''' Only appended to here, so each HandleRecognizedSpeech call merges every utterance buffered
    ''' so far; it must already hold a list before recognition starts, since SpeechRecognized adds
    ''' to it without creating it.
    ''' </summary>
    Private SpeechBuffer As List(Of SpeechInteraction)

#Disable Warning IDE0069
#Disable Warning IDE0069
    ''' <summary>
    ''' WithEvents ties the Handles clauses below to whichever engine is currently assigned; setting
    ''' the field to Nothing detaches them from the old engine.
    ''' </summary>
    Private WithEvents RecoEng As SpeechRecognitionEngine
#Enable Warning IDE0069
#Enable Warning IDE0069

    Private PilotGrammar As Grammar
    Private PilotGrammarLoaded As Boolean
    Private IsListening As Boolean
    ''' <summary>
    ''' When True, the next SpeechRecognized processes the buffer once and resets the flag; while
    ''' False, recognized speech is only buffered and is shown on RecognizeCompleted or
    ''' EmulateRecognizeCompleted.
    ''' </summary>
    Private ReadyToProcessSpeech As Boolean
    ''' <summary>
    ''' Overwritten with the audio of the latest recognized, rejected or completed result.
    ''' </summary>
    Private _recoAudio As RecognizedAudio

    ''' <summary>
    ''' Signature SetPracticeText uses to re-invoke itself on the UI thread when a recognition event
    ''' calls it from another thread.
    ''' </summary>
    Private Delegate Sub SetPracticeTextCallback(pt As String)

#End Region

#Region "Form and grid setup"
#Disable Warning BC42105
#Disable Warning BC42105
    ''' <summary>
    ''' Rebinds the type list, then the name list for the chosen type. When checked, the type list
    ''' holds all distinct types; when unchecked, only ATC_Instruction items sent controller to
    ''' pilot are kept, so the type list holds at most that one value.
    ''' </summary>
    Private Sub ChkShowAllPhrases_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAllPhrases.CheckedChanged
        ' Captured before the type list is rebound. The unchecked branch filters names by this
        ' earlier selection, while the checked branch reads the combo again after rebinding.
        Dim SelectedType = cbPhraseTypes.SelectedItem
        Dim p As List(Of SpeechInteractionType)
        Dim n As List(Of String)
        If chkShowAllPhrases.Checked Then
            p = CtlrDataItems.Select(Function(s) s.Type).Distinct.ToList
            cbPhraseTypes.DataSource = p
            n = CtlrDataItems.Where(Function(i) i.Type = cbPhraseTypes.SelectedItem).Select(Function(i) i.Name).Distinct.ToList
        Else
            p = CtlrDataItems.Where(Function(s) _
                (s.MsgDirection = MessageDirection.ControllerToPilot) AndAlso (s.Type = SpeechInteractionType.ATC_Instruction) _
            ).Select(Function(t) t.Type).Distinct.ToList
            cbPhraseTypes.DataSource = p
            n = CtlrDataItems.Where(Function(i) (i.MsgDirection = MessageDirection.ControllerToPilot) AndAlso i.Type = SelectedType).Select(Function(i) i.Name).Distinct.ToList
        End If
        ' everything else is triggered by firre of the control change event
        cbPhraseNames.DataSource = n
    End Sub

    ''' <summary>
    ''' Fetches the grammar phrases for the selected type and name pair and binds them to bsPhrases.
    ''' When there is a current row, its phrase goes through DecodePhrase into txtDecodedPhrase and
    ''' the matching grid row is selected.
    ''' </summary>
    Private Sub CbPhraseNames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPhraseNames.SelectedIndexChanged
        ' read generic and appl specific grmr data for this phrase name, to get all the pilot phrases from appl db file based on the name
        Dim d = GrmrMgr.GetGrmrPhrases(cbPhraseTypes.SelectedItem, cbPhraseNames.SelectedItem)
        ' Setting DataSource resets Current. If the lookup returns an empty list, Current is
        ' Nothing and the decode and grid steps are skipped.
        bsPhrases.DataSource = d

        ' and lets see if we can decode it using our current syntax analysis algorythm
        If bsPhrases.Current IsNot Nothing Then
            Dim GrmrItem As GrammarData = bsPhrases.Current
            If bsPhrases.Current IsNot Nothing Then
                txtDecodedPhrase.Text = DecodePhrase(bsPhrases.Current.Phrase)
            End If
            ' select the item in the datagrid that matches the currnt item in pilotphrasesbs
            Call SelectGridRowByGrammarId(d)

        End If
    End Sub

#Enable Warning BC42105
#Enable Warning BC42105

#Disable Warning BC42105
#Disable Warning BC42105
    ''' <summary>
    ''' Adds an empty phrase for the selected type and name to both the manager's list and
    ''' bsPhrases, so the grid and the data SaveGrmrData writes stay in step, then moves to the new
    ''' row for editing. Nothing is persisted until Save is clicked.
    ''' </summary>
    Private Sub BtnAddPhrase_Click(sender As Object, e As EventArgs) Handles btnAddPhrase.Click
        Dim newGrmrRec As New GrammarData With {
            .Type = cbPhraseTypes.SelectedItem,
            .PhraseName = cbPhraseNames.SelectedItem,
            .Phrase = "",
            .LastChanged = Now
        }
        Call GrmrMgr.GrmrDataItems.Add(newGrmrRec)
        Dim InsertedItemPosition = bsPhrases.Add(newGrmrRec)
        bsPhrases.ResetBindings(False)
        ' Position is found by looking up the record itself after ResetBindings refreshes the
        ' grid, rather than by using the index Add returned.
        bsPhrases.Position = bsPhrases.IndexOf(newGrmrRec)
    End Sub

    ''' <summary>
    ''' Removes the current phrase from the manager's list first, while Current still refers to it,
    ''' then from the binding source. The row leaves the grid even when Remove returns False.
    ''' </summary>
    Private Sub BtnDeletePhrase_Click(sender As Object, e As EventArgs) Handles btnDeletePhrase.Click
        If bsPhrases.Current Is Nothing Then Return
        Dim b As Boolean = GrmrMgr.GrmrDataItems.Remove(bsPhrases.Current)
        bsPhrases.RemoveCurrent()
    End Sub

    ''' <summary>
    ''' Persists the manager's in-memory list, including every add and delete since the last save.
    ''' </summary>
    Private Sub BtnsaveAddedPhrase_Click(sender As Object, e As EventArgs) Handles btnSaveAddedPhrase.Click
        GrmrMgr.SaveGrmrData()
    End Sub
#Enable Warning BC42105
#Enable Warning BC42105


#End Region

#Region "Grammar practice"

    ''' <summary>
    ''' The button caption doubles as the practice state, with "Practice" meaning idle. The caption
    ''' flips only when LoadPilotGrammar succeeds, so after a failure the next click tries again.
    ''' </summary>
    Private Sub BtnPractice_Click(sender As Object, e As EventArgs) Handles BtnPractice.Click
        If BtnPractice.Text = "Practice" Then
            If LoadPilotGrammar() Then
                SetPracticeText("")
                BtnPractice.Text = "Pause"
            End If
        Else
            BtnPractice.Text = "Practice"
            If RecoEng IsNot Nothing Then
                ' Pausing cancels recognition and releases the engine, which unhooks its handlers; the next
                ' Practice click builds a new engine through LoadPilotGrammar.
                ReleaseRecoEng()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The field is cleared before cancelling, so the WithEvents handlers are detached and the
    ''' RecognizeCompleted raised by the cancel is not handled. Callers must check RecoEng for
    ''' Nothing first, because oldEng is used without a check.
    ''' </summary>
    Private Sub ReleaseRecoEng()
        Dim oldEng = RecoEng
        RecoEng = Nothing
        IsListening = False
        oldEng.RecognizeAsyncCancel()
        oldEng.Dispose()
    End Sub

    ''' <summary>
    ''' Recognition events can arrive off the UI thread, so the call is marshalled through Invoke,
    ''' which waits until the UI thread runs it. The re-entered call then finds InvokeRequired False
    ''' and assigns the text directly.
    ''' </summary>
    Private Sub SetPracticeText(pt As String)
        If txtPracticeSpeech.InvokeRequired Then
            Dim inv = txtPracticeSpeech.Invoke(New SetPracticeTextCallback(AddressOf SetPracticeText), New Object() {pt})
            Return
        End If
        txtPracticeSpeech.Text = pt
    End Sub
    ''' <summary>
    ''' Clears IsListening when audio input stops on its own, so a later Listen call can restart
    ''' recognition.
    ''' </summary>
    Private Sub RecoEng_AudioStateChanged(sender As Object, e As AudioStateChangedEventArgs) Handles RecoEng.AudioStateChanged
        If RecoEng.AudioState = AudioState.Stopped Then
            IsListening = False
        End If
    End Sub
    ''' <summary>
    ''' Shows the best-guess text of rejected speech; rejected results are not added to
    ''' SpeechBuffer.
    ''' </summary>
    Private Sub RecoEng_SpeechRecognitionRejected(sender As Object, e As SpeechRecognitionRejectedEventArgs) Handles RecoEng.SpeechRecognitionRejected
        _recoAudio = e.Result.Audio
        SetPracticeText("Rejected: " + e.Result.Text)
        Trace.WriteLine("Rejected: " + e.Result.Text)
    End Sub
    ''' <summary>
    ''' Each recognized result becomes a SpeechInteraction in the buffer. An exception from the
    ''' constructor drops that result, and one raised while handling the buffer is caught and traced
    ''' the same way.
    ''' </summary>
    Private Sub RecoEng_SpeechRecognized(sender As Object, e As SpeechRecognizedEventArgs) Handles RecoEng.SpeechRecognized
        Dim res = e.Result
        _recoAudio = e.Result.Audio
        Try
            Dim si As New SpeechInteraction(res)
            SpeechBuffer.Add(si)
            Trace.WriteLine(res.Text)

            If ReadyToProcessSpeech Then
                ReadyToProcessSpeech = False
                HandleRecognizedSpeech()
            End If
        Catch ex As Exception
            Trace.WriteLine("Invalid speech interaction object")
        End Try

    End Sub
    ''' <summary>
    ''' Raised when asynchronous recognition ends or is cancelled. A Nothing Result skips
    ''' processing; otherwise the whole buffer is displayed.
    ''' </summary>
    Private Sub RecoEng_RecognizeCompleted(sender As Object, e As RecognizeCompletedEventArgs) Handles RecoEng.RecognizeCompleted

        If e.Result IsNot Nothing Then
            _recoAudio = e.Result.Audio
            HandleRecognizedSpeech()
        End If

    End Sub
    ''' <summary>
    ''' Emulated input ends here, so text fed through emulation gets the same merged display as
    ''' microphone input.
    ''' </summary>
    Private Sub RecoEng_EmulateRecognizeCompleted(sender As Object, e As EmulateRecognizeCompletedEventArgs) Handles RecoEng.EmulateRecognizeCompleted
        HandleRecognizedSpeech()
    End Sub
    ''' <summary>
    ''' Folds every buffered interaction into one SpeechInteraction. For example, buffered texts
    ''' "N123 climb" and "maintain 5000" give FullText " N123 climb. maintain 5000.", and the call
    ''' sign comes from the first interaction that has a non-empty one.
    ''' </summary>
    Public Sub HandleRecognizedSpeech()
        ' merge parts into one string so we an look at phrases split across multiple phrase recognition events
        Trace.WriteLine("Total current records")
        ' Relies on the parameterless constructor creating the InteractionTypes, Subjects and
        ' Verbs collections, since the merge uses them without checks.
        Dim si As New SpeechInteraction
        ' combine everythign recognized up to this point
        Dim siVss As New StringBuilder
        Dim siTextWithVssFields As New StringBuilder
        For Each interaction In SpeechBuffer
            ' assumes the first phrase is not null and no subsequent phrases have callsign values
            If String.IsNullOrEmpty(si.CallSign) Then
                si.CallSign = interaction.CallSign
            End If
            ' Except adds only types not yet merged, so a type seen in several utterances is
            ' listed once. Subjects, by contrast, are appended as they are.
            si.InteractionTypes.AddRange(interaction.InteractionTypes.Except(si.InteractionTypes))
            si.FullText += " " + interaction.FullText + "."
            si.Subjects.AddRange(interaction.Subjects)
            ' Loops over the merged subject list, not only this interaction's subjects. With two
            ' interactions holding subjects A and B, siVss gets three lines: A, then A and B.
            For Each subj In si.Subjects
                siVss.AppendLine("Subject: " + subj.Name + " Value: " + CStr(subj.Value))
            Next
        Next
        ' we should now have a speech interaction object with SOMETHING in almost every standard field.
        siTextWithVssFields.AppendLine("text: " + si.FullText)
        siTextWithVssFields.AppendLine("buffer count: " + CStr(SpeechBuffer.Count))
        siTextWithVssFields.AppendLine("csgn: " + si.CallSign)
        For Each p In si.InteractionTypes
            ' GetName with the value's own enum type yields the member name rather than its
            ' number.
            siTextWithVssFields.AppendLine("type: " + System.Enum.GetName(p.GetType, p))
        Next
        ' The merge copies no verbs, so this lists only what the new SpeechInteraction holds on
        ' its own.
        For Each v In si.Verbs
            siTextWithVssFields.AppendLine("verb: " + v)
        Next
        For Each s In si.Subjects
            siTextWithVssFields.AppendLine("ph: " + s.Name + " v: " + s.Value)
        Next
        SetPracticeText(siTextWithVssFields.ToString())
    End Sub

#Disable Warning BC42105
#Disable Warning BC42105
#Disable Warning BC42105
#Disable Warning BC42105
    ''' <summary>
    ''' RecognizeMode.Multiple keeps the engine listening after each phrase. IsListening is set
    ''' before the call and reset only if RecognizeAsync throws; if the audio state is not Stopped,
    ''' the flag is set without a new call.
    ''' </summary>
    Public Sub Listen()
        If RecoEng IsNot Nothing AndAlso Not IsListening Then
            IsListening = True
            If RecoEng.AudioState = AudioState.Stopped Then
                Try
                    RecoEng.RecognizeAsync(RecognizeMode.Multiple)
                    Trace.WriteLine("Recognizing speech")
                Catch ex As Exception
                    Dim emsg = ex.ToString
                    IsListening = False
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancels only while audio is active, and always clears IsListening so Listen can start again.
    ''' </summary>
    Public Sub StopListening()
        If RecoEng IsNot Nothing Then
            If RecoEng.AudioState <> AudioState.Stopped Then
                RecoEng.RecognizeAsyncCancel()
            End If
        End If
        IsListening = False
    End Sub

    ''' <summary>
    ''' Replaces any existing engine with one bound to the first installed en-US recognizer, points
    ''' it at the default audio device, applies settings and loads the grammar rules. Returns False
    ''' after a message box when no en-US recognizer is installed or the audio device cannot be set.
    ''' </summary>
    Public Function LoadPilotGrammar() As Boolean
        If RecoEng IsNot Nothing Then
            ReleaseRecoEng()
        End If
        If PilotGrammar IsNot Nothing Then
            PilotGrammar = Nothing
        End If
        Try
            Dim InstalledRecognizers = SpeechRecognitionEngine.InstalledRecognizers
            Dim UsRecognizer As RecognizerInfo = Nothing
            For Each reco In InstalledRecognizers
                ' Comparing the lower-cased culture name lets "en-US" match, and the first match
                ' wins.
                If reco.Culture.Name.ToLower = "en-us" Then
                    UsRecognizer = reco
                    Exit For
                End If
            Next
            If UsRecognizer IsNot Nothing Then
                RecoEng = New SpeechRecognitionEngine(UsRecognizer)
            Else
                Dim msg As New StringBuilder
                msg.AppendLine("US English recognizer not found, check Windows spech settings.")
                For Each reco In InstalledRecognizers
                    msg.AppendLine(reco.Culture.Name)
                Next
                Dim Z = MsgBox("Unable to initialize speech recognition because en-US components are not installed." + msg.ToString +
                              vbCrLf + vbCrLf + "Install one of the above en-US solutions and restart this application.",
                           MsgBoxStyle.OkOnly Or MsgBoxStyle.MsgBoxSetForeground,
                           Nothing)
                Return False
            End If
        Catch ex As Exception
            Dim Z = MsgBox("Unable to initialize speech recognition engine." +
                              vbCrLf + ex.Message + vbCrLf +
                              "You will need to assign a default input device for speech recognition using a microphone or USB headset. " + vbCrLf + vbCrLf +
                              "The app can be loaded but a microphone for speech input is required.",
                          MsgBoxStyle.DefaultButton1 Or MsgBoxStyle.OkOnly Or MsgBoxStyle.MsgBoxSetForeground,
                          Nothing)
            ' After the message, the parameterless constructor is used so the default recognizer
            ' is tried and the remaining setup can still run.
            RecoEng = New SpeechRecognitionEngine
        End Try

        If RecoEng Is Nothing Then
            Dim Z = MsgBox("Speech recognition engine not installed. Please install Windows Speech Recognition and the US-English language component." +
                              "You will need to assign a default input device for speech recognition using a microphone or USB headset. " + vbCrLf + vbCrLf +
                              "You will get warning or error messages when loading this app until you install a US-English speech recognition component.",
                          MsgBoxStyle.DefaultButton1 Or MsgBoxStyle.OkOnly Or MsgBoxStyle.MsgBoxSetForeground,
                          Nothing)
            Return False
        End If
        Try
            RecoEng.SetInputToDefaultAudioDevice()
        Catch ex As Exception
            Dim Z = MsgBox("Unable to initialize speech recognition default input device." +
                             vbCrLf +
                             "You will need to assign a default input device for speech recognition using a microphone or USB headset. " + vbCrLf + vbCrLf +
                             "The app can be loaded but a microphone for speech input is required.",
                         MsgBoxStyle.OkOnly Or MsgBoxStyle.MsgBoxSetForeground,
                         Nothing)
            Return False
        End Try
        ' Settings are applied to the new engine before its grammar rules are loaded.
        Call LoadRecoEngineSettings()

        PilotGrammarLoaded = True
        LoadGrammarRules(RecoEng)
        Return True
    End Function

    ''' <summary>
    ''' Builds the engine the same way as LoadPilotGrammar but loads rules through
    ''' LoadGrammarRulesFromDb. Missing engine and audio device failures are thrown with the
    ''' guidance as the inner exception instead of shown, and PilotGrammar and PilotGrammarLoaded
    ''' are left unchanged.
    ''' </summary>
    Public Function LoadPilotGrammarDB() As Boolean
        If RecoEng IsNot Nothing Then
            ReleaseRecoEng()
        End If
        Try
            Dim InstallRecognizers = SpeechRecognitionEngine.InstalledRecognizers
            Dim UsRecognizer As RecognizerInfo = Nothing
            For Each reco In InstallRecognizers
                If reco.Culture.Name.ToLower = "en-us" Then
                    UsRecognizer = reco
                    Exit For
                End If
            Next
            If UsRecognizer IsNot Nothing Then
                RecoEng = New SpeechRecognitionEngine(UsRecognizer)
            Else
                Dim msg As New StringBuilder
                msg.AppendLine("US English recognizer not found, check Windows spech settings.")
                For Each reco In InstallRecognizers
                    msg.AppendLine(reco.Culture.Name)
                Next
                Dim Z = MsgBox("Unable to initialize speech recognition because en-US components are not installed." + msg.ToString +
                              vbCrLf + vbCrLf + "Install one of the above en-US solutions and restart this application.",
                           MsgBoxStyle.OkOnly Or MsgBoxStyle.MsgBoxSetForeground,
                           Nothing)
                ' The missing en-US case still shows a message box and returns False instead of
                ' throwing.
                Return False
            End If
        Catch ex As Exception
            Dim Z = MsgBox("Unable to initialize speech recognition engine." +
                              vbCrLf + ex.Message + vbCrLf +
                              "You will need to assign a default input device for speech recognition using a microphone or USB headset. " + vbCrLf + vbCrLf +
                              "The app can be loaded but a microphone for speech input is required.",
                          MsgBoxStyle.DefaultButton1 Or MsgBoxStyle.OkOnly Or MsgBoxStyle.MsgBoxSetForeground,
                          Nothing)
            RecoEng = New SpeechRecognitionEngine
        End Try

        If RecoEng Is Nothing Then
            ' The first message becomes the exception text, and the setup guidance is carried in
            ' the InnerException for the caller to show.
            Throw New Exception("Speech recognition engine not installed. Please install Windows Speech Recognition and the US-English language component.",
                                New Exception("You will need to assign a default input device for speech recognition using a microphone or USB headset. " + vbCrLf + vbCrLf +
                                 "You will get warning or error messages when loading this app until you install a US-English speech recognition component."))
        End If
        Try
            RecoEng.SetInputToDefaultAudioDevice()
        Catch ex As Exception
            Throw New Exception("Unable to initialize speech recognition default input device.",
                                New Exception("You will need to assign a default input device for speech recognition using a microphone or USB headset. " + vbCrLf + vbCrLf +
                                                "The app can be loaded but a microphone for speech input is required."))
        End Try
        Call LoadRecoEngineSettings()
        LoadGrammarRulesFromDb(RecoEng)
        Return True
    End Function
#Enable Warning BC42105
#Enable Warning BC42105
#Enable Warning BC42105
#Enable Warning BC42105

#End Region

End Class
