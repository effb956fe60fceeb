' Handles the form's grammar display, printing and speech practice. DisplayGrammar writes grammar
' rules into a rich-text print control, and the PrintDocument handlers page through that text
' using a shared character offset. LoadPilotGrammar builds the recognition engine, applies the
' timeout settings and loads the practice grammar. Listen and StopListening control continuous
' recognition. The recognition events collect results into userInputs, and HandleRecognizedSpeech
' merges them into one summary once continuous mode has been turned off.
Imports P2A2021
Imports System.Collections.ObjectModel
Imports System.Text
Imports System.Speech.Recognition
Imports NAudio.CoreAudioApi
Imports System.Threading.Thread

Partial Public Class frmGrammarHelper
    Inherits System.Windows.Forms.Form

    Private mPrintFormat As RTBPrintControl
    ''' <summary>
    ''' Character offset where the next printed page starts. It is reset by BeginPrint and advanced
    ''' by each PrintPage.
    ''' </summary>
    Private mCurrentPosition As Integer

    Private mRecognizedAudio As RecognizedAudio
    ''' <summary>
    ''' Set by a rejected utterance and cleared by HandleRecognizedSpeech, which then shows a retry
    ''' message instead of the merged text.
    ''' </summary>
    Private recognizeRejected As Boolean

    ''' <summary>
    ''' Every recognized phrase collected by RecoEng_SpeechRecognized. HandleRecognizedSpeech reads
    ''' the whole list.
    ''' </summary>
    Private userInputs As List(Of SpeechInteraction) = New List(Of SpeechInteraction)
    Private RouteConfirmationGrammar As Grammar
    Private loaded As Boolean
    ''' <summary>
    ''' While true, RecognizeCompleted restarts recognition instead of handling the collected
    ''' speech.
    ''' </summary>
    Private mContinuousListening As Boolean


    ''' <summary>
    ''' Appends the rule name in red, indented three spaces per level. It opens with "[" for
    ''' optional phrases and "&lt;" otherwise; for example, an optional rule "Runway" at level 2
    ''' becomes six spaces followed by "[Runway&gt;".
    ''' </summary>
    Private Sub DisplayGrammar(InBaseGrammar As GrammarRule)
        Dim v As String = InBaseGrammar.Name
        If Not String.IsNullOrEmpty(v) Then
            mPrintFormat.SelectionStart = mPrintFormat.Text.Length
            mPrintFormat.SelectionFont = New System.Drawing.Font("Segoe UI", 10, FontStyle.Regular)
            mPrintFormat.SelectionColor = Color.Red
            mPrintFormat.AppendText(Space(InBaseGrammar.Level * 3) & IIf(InBaseGrammar.OptionalPhrase, "[", "<") & "" & v & ">" & vbCrLf)
        End If
        If InBaseGrammar.Items.Count > 0 Then
            ' Children are printed for unnamed rules and for rules whose name does not start with
            ' "$". OrElse keeps First from being called on an empty name.
            If String.IsNullOrEmpty(v) OrElse v.First <> "$" Then
                For Each node As GrammarItem In InBaseGrammar.Items
                    PrintSubNodes(node)
                Next
                mPrintFormat.AppendText(vbCrLf)
            End If
        End If
    End Sub

    Private Sub printDoc_BeginPrint(sender As Object, e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint

        ' Restarting at zero lets each new print job begin from the top of the text.
        mCurrentPosition = 0
    End Sub

    Private Sub printDoc_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' The value returned by Print is kept as the start of the next page.
        mCurrentPosition = mPrintFormat.Print(mCurrentPosition, mPrintFormat.TextLength, e)

        ' For example, with 5000 characters and 2100 returned after the first page, another page
        ' is requested.
        If mCurrentPosition < mPrintFormat.TextLength Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
    End Sub

    Private Sub btnPageSetup_Click(sender As System.Object, e As System.EventArgs) Handles btnPageSetup.Click
        PageSetupDialog1.ShowDialog()
    End Sub

    Private Sub BtnPractice_Click(sender As Object, e As EventArgs) Handles BtnPractice.Click
        ' The button caption acts as the on/off state for practice mode.
        If BtnPractice.Text = "Start Practicing" Then
            If LoadPilotGrammar() Then
                UpdatePracticeText("")
                ' Blocks the calling thread for two seconds after clearing the practice text and
                ' before the device report is built.
                Sleep(2000)

                ' Print device info
                Dim s As New StringBuilder
                Dim enumerator As New MMDeviceEnumerator
                Dim devices As MMDeviceCollection = enumerator.EnumerateAudioEndPoints(DataFlow.Capture, DeviceState.Active)
                Dim defaultDevice As MMDevice = enumerator.GetDefaultAudioEndpoint(DataFlow.Capture, Role.Multimedia)
                s.AppendLine("Using device: " & defaultDevice.FriendlyName)
                ' The endpoint and enumerator are disposed once the device name has been read.
                defaultDevice.Dispose()
                enumerator.Dispose()
                s.AppendLine("Translating using Grammar: " & RecoEng.RecognizerInfo.Name)
                s.AppendLine("Description: " & RecoEng.RecognizerInfo.Description)
                s.AppendLine("Culture : " & RecoEng.RecognizerInfo.Culture.DisplayName)
                If RecoEng.Grammars.Count > 0 Then
                    s.AppendLine("Grammar loaded: " & RecoEng.Grammars(0).Name)
                    s.AppendLine("Grammar Loaded ? " & RecoEng.Grammars(0).Loaded)
                End If
                Dim rc = MsgBox(s.ToString, CType(262144, MsgBoxStyle), "Now listening for Pilot")
                ' The timestamp is added after the message box, so it appears only in the trace
                ' output.
                s.AppendLine(Now.ToString)
                Trace.WriteLine(s.ToString)

                BtnPractice.Text = "Stop Practicing"
            End If
        Else
            BtnPractice.Text = "Start Practicing"
            ' Disposing the engine and setting it to Nothing turns Listen and StopListening into
            ' no-ops until LoadPilotGrammar runs again.
            If Not (RecoEng Is Nothing) Then
                RecoEng.Dispose()
                RecoEng = Nothing
            End If
        End If
    End Sub

    Private Sub UpdatePracticeText(InValue As String)
        ' Marshals the call onto the textbox's owning thread when it comes from another thread.
        If txtPracticeSpeech.InvokeRequired Then
            Dim d As New UpdateTextDelegate(AddressOf UpdatePracticeText)
            Dim o = txtPracticeSpeech.Invoke(d, New Object() {InValue})
        Else
            txtPracticeSpeech.Text = InValue

        End If
    End Sub
    Private Sub RecoEng_SpeechDetected(sender As Object, e As SpeechDetectedEventArgs) Handles RecoEng.SpeechDetected

    End Sub

    Private Sub RecoEng_SpeechRejected(sender As Object, e As SpeechRecognitionRejectedEventArgs) Handles RecoEng.SpeechRecognitionRejected
        ' Keeps the rejected audio and raises the flag that HandleRecognizedSpeech checks.
        mRecognizedAudio = e.Result.Audio
        recognizeRejected = True
        Trace.WriteLine("Speech Rejected " & e.Result.Text)
    End Sub

    Private Sub RecoEng_SpeechRecognized(sender As Object, e As SpeechRecognizedEventArgs) Handles RecoEng.SpeechRecognized
        Dim result As RecognitionResult = e.Result

        mRecognizedAudio = e.Result.Audio
        Try
            ' Each recognized result is wrapped and added to userInputs, to be merged later.
            Dim ui As New SpeechInteraction(result)
            userInputs.Add(ui)
            Trace.WriteLine(result.Text)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub recoEng_RecognizeComplete(sender As Object, e As RecognizeCompletedEventArgs) Handles RecoEng.RecognizeCompleted
        ' In continuous mode, recognition starts again and handling is skipped. Collected input is
        ' summarized only once the flag is false.
        If mContinuousListening Then
            RecoEng.RecognizeAsync(RecognizeMode.Multiple)
            Trace.WriteLine("Restarting Async")
            Exit Sub
        End If
        HandleRecognizedSpeech()
    End Sub
    Public Sub HandleRecognizedSpeech()
        Trace.WriteLine("Handling Full text.....")

        Dim rc As New SpeechInteraction
        Dim info As New StringBuilder
        ' A pending rejection takes priority. The flag is cleared and the user is asked to repeat,
        ' with no merge.
        If recognizeRejected Then
            recognizeRejected = False
            UpdatePracticeText("Speech rejected - please re-state request")
            Exit Sub
        End If
        For Each ui As SpeechInteraction In userInputs
            ' The first non-empty call sign in input order wins.
            If String.IsNullOrEmpty(rc.CallSign) Then
                rc.CallSign = ui.CallSign
            End If
            ' Except returns only types not already present, so each type appears once in the
            ' merged list.
            rc.InteractionTypes.AddRange(ui.InteractionTypes.Except(rc.InteractionTypes))

            ' Each phrase is bracketed in order; for example, "a" then "b" gives "[a][b]".
            rc.FullText &= "[" & ui.FullText & "]"

        Next
        Dim i As StringBuilder = info.AppendLine("Text Recognized as : " & rc.FullText)

        UpdatePracticeText(info.ToString)
    End Sub

    Public Sub Listen()
        If Not RecoEng Is Nothing Then
            mContinuousListening = True
            ' Recognition is started only when audio is stopped, so repeated calls do not start a
            ' second session.
            If RecoEng.AudioState = AudioState.Stopped Then
                RecoEng.RecognizeAsync(RecognizeMode.Multiple)
                Trace.WriteLine("Starting Async")
            End If
        End If
    End Sub

    Public Sub StopListening()
        If Not IsNothing(RecoEng) Then
            RecoEng.RecognizeAsyncStop()
            mContinuousListening = False
        End If
    End Sub
    Public Function LoadPilotGrammar() As Boolean
        ' Any previous engine is disposed so that each load starts from a fresh engine.
        If Not RecoEng Is Nothing Then
            RecoEng.Dispose()
            RecoEng = Nothing
        End If
        If (RouteConfirmationGrammar IsNot Nothing) Then

            RouteConfirmationGrammar = Nothing
        End If
        Dim useRecognizer As RecognizerInfo = Nothing
        Try
            ' Get the installed speech recognizers.  Only expect one!  
            Dim installedRecognizers As ReadOnlyCollection(Of RecognizerInfo) = SpeechRecognitionEngine.InstalledRecognizers()

            ' Use this one - first one that has "en-us" culture info.
            For Each ri As RecognizerInfo In installedRecognizers
                ' Culture names are compared in lower case, and the first en-US match is used.
                If ri.Culture.Name.ToLower = "en-us" Then
                    useRecognizer = ri
                    Exit For
                End If
            Next

            If Not useRecognizer Is Nothing Then
                RecoEng = New SpeechRecognitionEngine(useRecognizer)
            Else
                ' With no match, the installed culture names are listed for the user and loading
                ' fails.
                Dim s As New StringBuilder
                Dim c As StringBuilder = s.AppendLine("Cant find a Speech Recognition Engine")
                For Each ri As RecognizerInfo In installedRecognizers
                    s.AppendLine(ri.Culture.Name)

                Next
                MsgBox("Cant find a Speech Recognition Engine " & s.ToString & vbCrLf & "You do not seem to have a compatible lanauge library installed", CType(262144, MsgBoxStyle))
                Return False
            End If
        Catch ex As Exception
            MsgBox("Error in SpeechRecognitionEngine - will try from scratch <" & ex.Message & ">", CType(262144, MsgBoxStyle))
            ' After an exception, loading falls back to a default engine built with no recognizer
            ' choice.
            RecoEng = New SpeechRecognitionEngine
        End Try

        If RecoEng Is Nothing Then
            Dim rc = MsgBox("Cant find working speech recognition engine, please reinstall PelvaRa", CType(262144, MsgBoxStyle))
            Return False
        End If
        Try
            ' Without a usable default input device this call throws, and loading fails.
            RecoEng.SetInputToDefaultAudioDevice()

        Catch ex As Exception
            Dim rc = MsgBox("No Microphone detected to do speech recognition, please check audio devices", CType(262144, MsgBoxStyle))
            Return False
        End Try

        ' Timeouts are applied while the new engine is still stopped, which is the only state in
        ' which LoadRecoEngineSettings changes them.
        LoadRecoEngineSettings()

        loaded = True
        ' The practice grammar (call signs and the airports around txtDepartICAO/txtArrivalICAO).
        CreateNearAirportGrammar(RecoEng)
        Return True
    End Function
    Public Sub LoadRecoEngineSettings()

        If RecoEng IsNot Nothing Then
            ' Settings are changed only while audio is stopped; otherwise the call leaves the
            ' engine as it is.
            If (RecoEng.AudioState = AudioState.Stopped) Then
                Dim t As Object = Nothing

                ' The global values are in milliseconds, and zero or negative values use the
                ' defaults of 300, 200 and 500 ms. For example, 750 gives a 750 ms timeout and 0
                ' gives 300 ms.
                If gEndSilenceTimeout > 0 Then

                    t = gEndSilenceTimeout
                    RecoEng.EndSilenceTimeout = New System.TimeSpan(0, 0, 0, 0, CType(t, Integer))
                Else
                    RecoEng.EndSilenceTimeout = New System.TimeSpan(0, 0, 0, 0, 300)
                End If
                If gEndSIlenceTimeoutAmbiguous > 0 Then
                    t = gEndSIlenceTimeoutAmbiguous
                    RecoEng.EndSilenceTimeoutAmbiguous = New System.TimeSpan(0, 0, 0, 0, CType(t, Integer))
                Else
                    RecoEng.EndSilenceTimeoutAmbiguous = New System.TimeSpan(0, 0, 0, 0, 200)
                End If
                If gInitialSilenceTimeout > 0 Then
                    t = gInitialSilenceTimeout

                    RecoEng.InitialSilenceTimeout = New System.TimeSpan(0, 0, 0, 0, CType(t, Integer))
                Else
                    RecoEng.InitialSilenceTimeout = New System.TimeSpan(0, 0, 0, 0, 500)
                End If
                loaded = True

            End If

        End If

    End Sub

End Class
