' Listens to the pilot's radio calls through a System.Speech recognition engine and hands each
' finished call to a Controller, which answers as the tuned air traffic controller. The
' recognition grammar is rebuilt at run time: a base SRGS document from the database gets
' call-sign, departure, arrival, approach-transition and place-name rules, is compiled to a
' temporary file and loaded as the ATCComms grammar. Push-to-talk presses start multi-phrase
' recognition, each recognized phrase is queued in SpeechItems, and when recognition completes the
' queue is merged into one interaction for the controller. Typed or suggested phrases take the
' same path through EmulateRecognize, marked by SuggestNextInstant. Radio stack property changes
' decide which controller responds, and copilot options let the code tune frequencies and set the
' squawk code. Init must run after the simulator and aircraft globals exist, since it creates the
' engine and wires the push-to-talk, radio and timer handlers.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Speech.Recognition
Imports System.Speech.Recognition.SrgsGrammar
Imports System.Text

Public Class ATCListener

    ''' <summary>
    ''' Window handle given to the Controller at construction; the parameterless constructor leaves
    ''' it at its default value.
    ''' </summary>
    Dim mAtcFormHandle As IntPtr

    Sub New()
        ATCController = New Controller(mAtcFormHandle)
    End Sub

    ''' <summary>
    ''' The handle is stored before the Controller is created because the Controller receives this
    ''' field's value, not the parameter.
    ''' </summary>
    Sub New(FrmHandle As IntPtr)
        mAtcFormHandle = FrmHandle
        ATCController = New Controller(mAtcFormHandle)
    End Sub

    ''' <summary>
    ''' Declared WithEvents, so each method with a Handles RecoEng clause is attached to whichever
    ''' engine is assigned here and detached when the field is replaced or set to Nothing.
    ''' </summary>
    Private WithEvents RecoEng As SpeechRecognitionEngine

    Public Event ATCControllerChanged(NewCtlr As ATCController)

    ''' <summary>
    ''' While True, Listen and InjectPilotSpeech leave the engine idle instead of starting real or
    ''' emulated recognition.
    ''' </summary>
    Public RecognitionInterrupted As Boolean

    ''' <summary>
    ''' Phonetic alphabet words; AddUserNames drops any place name equal to one of these after
    ''' lowercasing and trimming, so none of them enters the user-names rule.
    ''' </summary>
    Public Alphas As List(Of String) = {"alpha", "bravo", "charlie", "delta", "echo", "fox trot",
                                        "golf", "hotel", "india", "juliet", "kilo", "lima", "mike", "november",
                                        "oscar", "papa", "quebeck", "romeo", "sierra", "tango", "uniform", "victor",
                                        "whiskey", "x-ray", "yankee", "zulu"}.ToList

    Public ATCController As Controller

    Dim HandleRecoTextCount As Integer = 0

    ''' <summary>
    ''' Phrases recognized during one push-to-talk press; cleared when a press starts or a phrase is
    ''' injected, and merged into a single interaction by HandleRecognizedSpeech.
    ''' </summary>
    Dim SpeechItems As New List(Of SpeechInteraction)

    Dim AlphaDashList As New List(Of String)

    Dim rListeningEnabled As Boolean
    Dim rGrammarsLoaded As Boolean
    Dim rWaitingForPilotInteraction As Boolean

    ''' <summary>
    ''' When True, a finished load of the ATCComms grammar is not announced through PublishPhrase.
    ''' </summary>
    Dim mChangingGrammars As Boolean

    Dim mTransmitting As Boolean
    Dim rRadioStack As simRadioStack

    Dim mLastRecoText As String
    Dim mLastRejectedText As String

    ''' <summary>
    ''' Set True when a recognition is rejected, and cleared after a recognition completes or an
    ''' injected phrase is confirmed.
    ''' </summary>
    Dim EventStartOfRecognition As Boolean
    ''' <summary>
    ''' True from the moment InjectPilotSpeech starts an emulated recognition until the first
    ''' recognized or rejected handler consumes it, which tells those handlers the phrase came from
    ''' text rather than the microphone.
    ''' </summary>
    Dim SuggestNextInstant As Boolean

    Public GenericController As ATCController

    Public Event PilotInteractionStarted(Phrase As String, SuggestedPhrase As String, PilotTalking As Boolean)

    Public Event FlightPlanChanged(newFltPlan As FltPlan)

    Public Event TaxiRouteChanged(newTaxiRoute As TaxiRoute)

    Public Event PilotSpeaking()
    Public Event PilotEndSpeaking()

    Public Event AudioMutedChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event GrammarStateChanged(ByVal sender As Object, ByVal e As EventArgs)

    Private mSelectedSTBYController As ATCController
    Public Property SelectedStbyController As ATCController
        Get
            Return mSelectedSTBYController
        End Get
        Set(value As ATCController)
            mSelectedSTBYController = value
        End Set
    End Property

    ''' <summary>
    ''' Does nothing until LoadPilotGrammar has created an engine. Rebuilds the grammar first and
    ''' only then, when asked, re-selects the responding controller.
    ''' </summary>
    Public Sub ReloadGrammars(bSetResponder As Boolean)

        If Me.RecoEng IsNot Nothing Then
            Me.ReloadRecognizerGrammars(Me.RecoEng)
            If bSetResponder Then SetResponderType()
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when at least one grammar is present and every grammar in the engine
    ''' reports Loaded; an empty collection counts as not loaded.
    ''' </summary>
    Public Function GrammarsLoaded() As Boolean

        If Me.RecoEng.Grammars Is Nothing OrElse Me.RecoEng.Grammars.Count = 0 Then Return False

        For Each g As Grammar In Me.RecoEng.Grammars
            If g.Loaded = False Then Return False
        Next

        Return True

    End Function

    ''' <summary>
    ''' Replaces the Callsign rule with a public one-of list of four spoken forms of the user's call
    ''' sign. Airline aircraft get the full and short call signs, each built with both False and
    ''' True arguments; other aircraft get the full, short, tail-number and short tail-number forms.
    ''' The old rule is removed first because the document's rule collection is keyed by rule id and
    ''' rejects a second rule with the same id.
    ''' </summary>
    Private Sub AddCallSignNames(ByRef GramDoc As SrgsDocument)

        If GramDoc.Rules.Contains("Callsign") Then
            Dim bRet As Boolean
            bRet = GramDoc.Rules.Remove("Callsign")
        End If

        'Rule: <Callsign>GENERIC CALLSIGN
        Dim NCIList As SrgsOneOf
        If gAcft.IsAirline Then
            NCIList = New SrgsOneOf(New SrgsItem(getPhoneticCallSign(False)), New SrgsItem(getPhoneticCallSign(True)),
                                    New SrgsItem(getPhoneticShortCallSign(False)), New SrgsItem(getPhoneticShortCallSign(True)))
        Else
            NCIList = New SrgsOneOf(New SrgsItem(getPhoneticCallSign(False)), New SrgsItem(getPhoneticShortCallSign(False)),
                                    New SrgsItem(getPhoneticTailCallSign()), New SrgsItem(getPhoneticShortTailCallSign()))
        End If

        Dim CSRule As New SrgsRule("Callsign", New SrgsElement() {NCIList})
        ' Public scope lets the rule be matched on its own as well as referenced from other rules
        ' in the compiled grammar.
        CSRule.Scope = SrgsRuleScope.Public

        GramDoc.Rules.Add(CSRule)

    End Sub

    ''' <summary>
    '''  Adds Distance Names to grammar from Waypoints AND
    ''' adds names from the database
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddUserNames(Route As List(Of FPWpt), PathWidthNM As Single)

        ' A Static local in an instance method keeps its value per instance across calls, so this
        ' flag blocks a nested or overlapping rebuild; the Finally block clears it even when the
        ' Try body returns early.
        Static Running As Boolean

        ' These two checks sit outside the Try, so returning here never touches the guard flag.
        If gAcft Is Nothing Then Return

        If Me.RecoEng Is Nothing Then Return

        If Running Then Return
        Running = True
        Dim RouteList As List(Of FPWpt)
        Try
            ' Route precedence: a non-empty argument wins; otherwise the ATC flight plan, then the
            ' GPS flight plan, each used only when it has at least two waypoints; otherwise a
            ' one-waypoint route at the nearest land airport. With no such airport the method
            ' returns and the current grammar stays loaded.
            If Route Is Nothing OrElse Route.Count = 0 Then
                If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.Route IsNot Nothing AndAlso gATCFlightPlan.Route.Count > 1 Then
                    RouteList = gATCFlightPlan.Route
                ElseIf gGPSFlightPlan IsNot Nothing AndAlso gGPSFlightPlan.Route IsNot Nothing AndAlso gGPSFlightPlan.Route.Count > 1 Then
                    RouteList = gGPSFlightPlan.Route
                Else
                    Dim acftApt As Airport = gAcft.NearestLandAirport
                    If acftApt Is Nothing Then
                        Return
                    Else
                        Dim wpt As New FPWpt(acftApt)
                        RouteList = New List(Of FPWpt)
                        RouteList.Add(wpt)
                    End If
                End If
            Else
                RouteList = Route
            End If

            If Me.RecoEng IsNot Nothing Then

                If RecoEng.Grammars IsNot Nothing Then
                    ' The grammar named ATCComms is found by name; recognition is stopped before
                    ' it is unloaded, and from here until the rebuilt grammar loads the engine
                    ' holds no ATCComms grammar.
                    Dim OldATCGrammar As Grammar = (From g As Grammar In RecoEng.Grammars
                                                    Where g.Name = "ATCComms"
                                                    Select g).FirstOrDefault
                    If OldATCGrammar IsNot Nothing Then
                        If RecoEng.Grammars.Contains(OldATCGrammar) Then
                            RecoEng.RecognizeAsyncStop()
                            RecoEng.UnloadGrammar(OldATCGrammar)
                        End If
                    End If

                End If

            End If
            ' Names found along the chosen route for the given path width; each one is filtered
            ' below before it can enter the grammar.
            Dim namesAlongPath As List(Of String) = FlightData.GetNamesAlongPath(RouteList, PathWidthNM)

            Dim eNames As List(Of String) = [Enum].GetNames(GetType(ATCControllerType)).ToList
            ' Drops names that exactly match, including case, a member name of ATCControllerType,
            ' so controller-type words are not offered as place names.
            Dim iRemoved As Integer = namesAlongPath.RemoveAll(Function(ByVal n As String)
                                                                   Return [Enum].GetNames(GetType(ATCControllerType)).Contains(n)
                                                               End Function)

            'Find names in the name list that are straight-up NOT pronouncable.
            'RemoveAny of them in namesAlongPath
            Dim badNames As List(Of String) = {"FG_", "TB_", "UK_", "DR_", "ILS", "RW_", "VOR", "DME", "TACAN", "MAP", "NDB",
                                               "CMB",
                                               "_VP", "_OM", "_MM", "_IM", "_ILS", "IH_", "IAF", "CAP", "_40", "_CP", "OL_",
                                               "NY_", "SIAP", "RSBN", "_IT_", "_UH_", "Name"}.ToList

            ' Names matching any marker are collected here and removed from the main list, so each
            ' returns only in its cleaned form.
            Dim alphadash As List(Of String) = (From n As String In namesAlongPath
                                                Where StringContainsOneOf(n, badNames)
                                                Select n).ToList

            namesAlongPath.RemoveAll(Function(n As String)
                                         Return alphadash.Contains(n)
                                     End Function)
            ' The candidate is lowercased and trimmed before the lookup, so "Alpha " and "ALPHA"
            ' are removed as well as "alpha".
            iRemoved = namesAlongPath.RemoveAll(Function(n As String)
                                                    Return Alphas.Contains(n.ToLower.Trim)
                                                End Function)

            'Title Case
            Dim culInfo As New CultureInfo("en-ZA", False)

            ' Title casing uses the en-ZA culture's TextInfo, created without user overrides.
            Dim tinfo As TextInfo = culInfo.TextInfo

            'Add names in flight Plan
            For Each s As String In alphadash

                ' Each marker is removed case-insensitively by lowercasing both sides; for example
                ' "ILS ridge" becomes "ils ridge", then " ridge", and "ridge" after trimming. The
                ' result stays lowercase until it is title-cased below.
                For Each strz As String In badNames

                    s = s.ToLower.Replace(strz.ToLower, "").Trim
                Next

                ' A name made only of markers ends up empty and is dropped.
                If Not String.IsNullOrEmpty(s) Then
                    namesAlongPath.Add(s)
                End If
            Next

            'Convert to Title Case
            Dim lstUserNames As New List(Of String)
            For Each str0 As String In namesAlongPath
                ' ToTitleCase leaves all-upper-case words unchanged as acronyms, so each name is
                ' lowercased first: "NEW YORK" becomes "new york" and then "New York".
                str0 = tinfo.ToTitleCase(str0.ToLower)
                lstUserNames.Add(str0)
            Next

            'Remove duplicates
            lstUserNames = lstUserNames.Distinct(StringComparer.OrdinalIgnoreCase).ToList

            ' The base document comes from the database; when it is Nothing no grammar is loaded,
            ' and the ATCComms grammar unloaded above stays unloaded.
            Dim GramDoc As SrgsDocument = modP2AGlobals.GrammarDocFromDB()

            If GramDoc IsNot Nothing Then
                'The grammar document is ready to be rigged up

                AddCallSignNames(GramDoc)
                ' Fills the departure, arrival and approach-transition rules from the flight plan
                ' or from ATC assignments.
                AddTransponderSettingsAndFlightLevels(GramDoc)

                'Insert a Rule for NewNames
                If lstUserNames IsNot Nothing Then
                    ' With no names left, whatever user-names rule the base document already holds
                    ' is kept unchanged.
                    If lstUserNames.Count > 0 Then

                        'Remove current Username rule
                        If GramDoc.Rules.Contains(gUserNamesRule) Then
                            Dim bRet As Boolean
                            bRet = GramDoc.Rules.Remove(gUserNamesRule)
                        End If

                        'Create the new Username rule
                        Dim UserNameRule As New SrgsRule(gUserNamesRule)
                        ' Every non-empty name becomes one alternative of a single one-of list, so
                        ' the rule matches exactly one name each time it is used.
                        Dim UsrList As New SrgsOneOf
                        For Each str0 As String In lstUserNames

                            If Not String.IsNullOrEmpty(str0) Then
                                Dim item0 As New SrgsItem(str0)

                                UsrList.Add(item0)

                            End If

                        Next

                        UserNameRule.Add(UsrList)
                        UserNameRule.Scope = SrgsRuleScope.Public
                        GramDoc.Rules.Add(UserNameRule)

                    End If
                End If

                ' Compiles the document to the file the Grammar below is loaded from;
                ' FileMode.Create overwrites a file of the same name left from an earlier run.
                Using x As New FileStream(gGrammarDirectory & "ATCGrammar.gram", FileMode.Create)

                    SrgsGrammarCompiler.Compile(GramDoc, x)

                End Using

                Dim gram As New Grammar(gGrammarDirectory & "ATCGrammar.gram")

                ' Later lookups and the LoadGrammarCompleted check find the grammar by this Name.
                gram.Name = gATCCommsGramName

                Me.RecoEng.LoadGrammar(gram)
                ' LoadGrammar is synchronous, so the engine has read the compiled file before the
                ' file is deleted.
                File.Delete(gGrammarDirectory & "ATCGrammar.gram")
            End If

        Catch ex As Exception
            ' Any failure is logged and shown in a dialog; the Finally block still clears the
            ' guard, so the next call can rebuild.
            Trace.WriteLine("Exception in ATCListener.AddNamesToGrammar().  Message: ")
            Trace.WriteLine(ex.ToString)
            Dim dlgP = MessageBox.Show("Exception in ATCListener.AddNamesToGrammar().  Message: " & ex.ToString, "Add UserNames to GRammar Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        Finally
            Running = False
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the departure-name and departure-transition rules in the given document. An empty
    ''' name becomes the matching no-SID placeholder response, so both rules always exist with
    ''' exactly one item. The engine's ATCComms grammar is unloaded first, but the document is only
    ''' edited here, not compiled or loaded, so the caller must still compile and load it.
    ''' </summary>
    Public Sub SetDepartureName(ByRef GramDoc As SrgsDocument, DepName As String, TransName As String)
        ' Per-instance re-entry guard, cleared in Finally, including after the early return when
        ' no engine exists.
        Static bRunning As Boolean

        If bRunning Then Return

        Try
            bRunning = True
            If RecoEng Is Nothing Then Return
            Dim OldATCGrammar As Grammar = (From g As Grammar In RecoEng.Grammars
                                            Where g.Name = "ATCComms"
                                            Select g).FirstOrDefault
            If OldATCGrammar IsNot Nothing Then
                If RecoEng.Grammars.Contains(OldATCGrammar) Then
                    RecoEng.RecognizeAsyncStop()
                    RecoEng.UnloadGrammar(OldATCGrammar)
                End If
            End If

            'Add Departure Name if present
            If GramDoc.Rules.Contains(gDepartureNameRule) Then
                Dim bRet As Boolean
                bRet = GramDoc.Rules.Remove(gDepartureNameRule)
            End If
            If GramDoc.Rules.Contains(gDepartureTransitionRule) Then
                Dim bRet As Boolean
                bRet = GramDoc.Rules.Remove(gDepartureTransitionRule)
            End If

            ' For example, an empty DepName gives a rule whose only item is gNoSIDResponse; a
            ' non-empty name gives a rule matching just that text.
            Dim DepItem = If(String.IsNullOrEmpty(DepName), New SrgsItem(gNoSIDResponse), New SrgsItem(DepName))
            Dim SIDRule As New SrgsRule(gDepartureNameRule, DepItem)
            SIDRule.Scope = SrgsRuleScope.Public

            GramDoc.Rules.Add(SIDRule)

            Dim TransItem = If(String.IsNullOrEmpty(TransName), New SrgsItem(gNoSIDTransitionResponse), New SrgsItem(TransName))
            Dim SIDTransitionRule As New SrgsRule(gDepartureTransitionRule, TransItem)
            SIDTransitionRule.Scope = SrgsRuleScope.Public
            GramDoc.Rules.Add(SIDTransitionRule)
        Catch ex As Exception
            Trace.WriteLine("Exception in SetDepartureName: ")
            Trace.WriteLine(ex.ToString)
        Finally
            bRunning = False
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for arrivals: the STAR name goes into the rule with id gArrivalFrequencyRule
    ''' and the transition into gArrivalTransitionRule, each falling back to its no-STAR placeholder
    ''' when empty.
    ''' </summary>
    Public Sub SetArrivalName(ByRef GramDoc As SrgsDocument, ArrName As String, TransName As String)
        Static bRunning As Boolean

        If bRunning Then Return

        Try
            bRunning = True
            If RecoEng Is Nothing Then Return
            Dim OldATCGrammar As Grammar = (From g As Grammar In RecoEng.Grammars
                                            Where g.Name = "ATCComms"
                                            Select g).FirstOrDefault
            If OldATCGrammar IsNot Nothing Then
                If RecoEng.Grammars.Contains(OldATCGrammar) Then
                    RecoEng.RecognizeAsyncStop()
                    RecoEng.UnloadGrammar(OldATCGrammar)
                End If
            End If

            If GramDoc.Rules.Contains(gArrivalFrequencyRule) Then
                Dim bRet As Boolean
                bRet = GramDoc.Rules.Remove(gArrivalFrequencyRule)
            End If
            Dim ArrItem = If(String.IsNullOrEmpty(ArrName), New SrgsItem(gNoSTARResponse), New SrgsItem(ArrName))

            Dim STARRule As New SrgsRule(gArrivalFrequencyRule, ArrItem)
            STARRule.Scope = SrgsRuleScope.Public
            GramDoc.Rules.Add(STARRule)

            If GramDoc.Rules.Contains(gArrivalTransitionRule) Then
                Dim bRet As Boolean
                bRet = GramDoc.Rules.Remove(gArrivalTransitionRule)
            End If

            Dim TransItem = If(String.IsNullOrEmpty(TransName), New SrgsItem(gNoSTARTransitionResponse), New SrgsItem(TransName))

            Dim STARTransitionRule As New SrgsRule(gArrivalTransitionRule, TransItem)
            STARTransitionRule.Scope = SrgsRuleScope.Public
            GramDoc.Rules.Add(STARTransitionRule)
        Catch ex As Exception
            Trace.WriteLine("Exception in SetArrivalName: ")
            Trace.WriteLine(ex.ToString)
        Finally
            bRunning = False
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern with a single rule: the approach transition name, or the no-approach-transition
    ''' placeholder when the name is empty.
    ''' </summary>
    Public Sub SetAPPRTransName(ByRef GramDoc As SrgsDocument, TransName As String)
        Static bRunning As Boolean

        If bRunning Then Return

        Try
            bRunning = True
            If RecoEng Is Nothing Then Return
            Dim OldATCGrammar As Grammar = (From g As Grammar In RecoEng.Grammars
                                            Where g.Name = "ATCComms"
                                            Select g).FirstOrDefault
            If OldATCGrammar IsNot Nothing Then
                If RecoEng.Grammars.Contains(OldATCGrammar) Then
                    RecoEng.RecognizeAsyncStop()
                    RecoEng.UnloadGrammar(OldATCGrammar)
                End If
            End If

            If GramDoc.Rules.Contains(gApproachTransitionRule) Then
                Dim bRet As Boolean
                bRet = GramDoc.Rules.Remove(gApproachTransitionRule)
            End If

            Dim TransItem = If(String.IsNullOrEmpty(TransName), New SrgsItem(gNoApproachTransitionResponse), New SrgsItem(TransName))

            Dim ApproachTransitionRule As New SrgsRule(gApproachTransitionRule, TransItem)
            ApproachTransitionRule.Scope = SrgsRuleScope.Public
            GramDoc.Rules.Add(ApproachTransitionRule)

        Catch ex As Exception
            Trace.WriteLine("Exception in SetAPPRTransName: ")
            Trace.WriteLine(ex.ToString)
        Finally
            bRunning = False
        End Try
    End Sub

    ''' <summary>
    ''' Creates the recognition engine, binds it to the default microphone, applies timeouts and
    ''' builds the grammar. Any earlier engine is disposed first. When no installed recognizer
    ''' matches Currentculture, the user is shown the installed cultures and the method returns
    ''' before grammars are loaded; failure to open the default audio input is rethrown to the
    ''' caller.
    ''' </summary>
    Public Sub LoadPilotGrammar()

        If Me.RecoEng IsNot Nothing Then
            Me.RecoEng.Dispose()
        End If

        Try
            Dim installedRecoEngs As ReadOnlyCollection(Of RecognizerInfo) = SpeechRecognitionEngine.InstalledRecognizers

            Dim efRecognizer As RecognizerInfo = Nothing
            For Each ri As RecognizerInfo In installedRecoEngs
                ' Only the recognizer's culture name is lowercased, so Currentculture must already
                ' be lowercase, such as "en-us", to match; the first match wins.
                If ri.Culture.Name.ToLower = Currentculture Then

                    efRecognizer = ri

                    Exit For
                End If
            Next

            If efRecognizer IsNot Nothing Then
                Me.RecoEng = New SpeechRecognitionEngine(efRecognizer)
            Else
                ' Lists every installed recognizer culture so the user can see which language
                ' packs are present.
                Dim errmsg As New StringBuilder
                errmsg.AppendLine("Available Speech Recognition Languages (you need 'En US' (not En GB)):")
                For Each ri As RecognizerInfo In installedRecoEngs
                    errmsg.AppendLine(ri.Culture.Name)
                Next

                MsgBox("Pilot2ATC requires the Microsoft Speech Recognition Service" & vbCrLf &
                       "and language pack configured for language ""en-US"", region ""United States""." & vbCrLf &
                       "You can get this language pack from:" & vbCrLf &
                       "'https://support.microsoft.com/en-us/windows/improve-speech-recognition-in-windows-10-f3531d9f-62a3-dc55-90dd-aec36a5e4419'" & vbCrLf &
                       "One or more speech recognition engines are not installed." & vbCrLf &
                       "Fix: In command.com, type:   cpl speech  to" & vbCrLf &
                       "install speech recognition language packs." & vbCrLf &
                       errmsg.ToString & vbCrLf & vbCrLf & "Real-time speech recognition will be unavailable.",
                       MsgBoxStyle.OkOnly Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Speech Recognizer Not Found")
                Return

            End If

        Catch ex As Exception
            Trace.WriteLine("Exception in LoadPilotGrammar().  Message: ")
            Trace.WriteLine(ex.ToString)

            Dim x = MsgBox("Load PilotGrammar: Exception creating SpeechRecognitionEngine.  You may need to install the MS windows speech recognition language pack(s).  Exception:" & ex.Message & vbCrLf & vbCrLf & "Real-time speech recognition will be unavailable.", MsgBoxStyle.OkOnly Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Missing Dependencies")

            ' After a construction failure the engine falls back to the parameterless constructor,
            ' which uses the system's default recognizer.
            Me.RecoEng = New SpeechRecognitionEngine

        End Try

        If Me.RecoEng Is Nothing Then 'Time to walk
            Dim x = MsgBox("There was a problem initializing the Microsoft Speech Recognition Engine.  Please uninstall then reinstall P2A.", MsgBoxStyle.OkOnly Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Speech Recognizer Unavailable")
            Dim e As New Exception("Microsoft Speech Recognition Service Not Found.", New Exception("Visit 'https://www.microsoft.com/en-ca/download/details.aspx?id=27224' to install it."))
            Throw e

        End If

        Try
            ' Without an input device the engine cannot listen, so the user is told and a new
            ' exception is thrown, leaving settings and grammars unset.
            Me.RecoEng.SetInputToDefaultAudioDevice()
        Catch ex As Exception
            Trace.WriteLine("Exception in LoadPilotGrammar().  Message: ")
            Trace.WriteLine(ex.ToString)

            Dim r = MsgBox("No sound input device found.  Voice Recognition will be disabled.", MsgBoxStyle.OkOnly Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Speech Recognizer Unavailable")

            Dim e As New Exception("No sound input device found.  Voice Recognition will be disabled.", New Exception("Pilot2ATC is not operative without a default audio input device."))
            Throw e
        End Try

        ' Timeouts are applied while the new engine is still stopped, which LoadRecoEngineSettings
        ' requires.
        LoadRecoEngineSettings()

        ReloadRecognizerGrammars(Me.RecoEng)

    End Sub

    ''' <summary>
    ''' Applies silence timeouts in milliseconds from the global settings, falling back to 300 ms
    ''' end silence, 200 ms ambiguous end silence and 500 ms initial silence when a setting is zero
    ''' or negative. Nothing changes unless the engine exists and its audio is stopped; in that case
    ''' RecognitionEngineInstalled is also left untouched.
    ''' </summary>
    Public Sub LoadRecoEngineSettings()

        If Me.RecoEng Is Nothing Then Return
        If Me.RecoEng.AudioState <> AudioState.Stopped Then Return

        ' The setting is passed through an Object, so VB converts it at run time for the TimeSpan
        ' millisecond argument; a gEndSilenceTimeout of 450 gives an end silence of 0.45 seconds.
        Dim oTimeout As Object
        If gEndSilenceTimeout > 0 Then
            oTimeout = gEndSilenceTimeout
            Me.RecoEng.EndSilenceTimeout = New TimeSpan(0, 0, 0, 0, oTimeout)
        Else
            Me.RecoEng.EndSilenceTimeout = New TimeSpan(0, 0, 0, 0, 300)
        End If

        If gEndSIlenceTimeoutAmbiguous > 0 Then
            oTimeout = gEndSIlenceTimeoutAmbiguous
            Me.RecoEng.EndSilenceTimeoutAmbiguous = New TimeSpan(0, 0, 0, 0, oTimeout)
        Else
            Me.RecoEng.EndSilenceTimeoutAmbiguous = New TimeSpan(0, 0, 0, 0, 200)
        End If

        If gInitialSilenceTimeout > 0 Then
            oTimeout = gInitialSilenceTimeout
            Me.RecoEng.InitialSilenceTimeout = New TimeSpan(0, 0, 0, 0, oTimeout)
        Else
            Me.RecoEng.InitialSilenceTimeout = New TimeSpan(0, 0, 0, 0, 500)
        End If

        RecognitionEngineInstalled = True

    End Sub

    ''' <summary>
    ''' Announces a newly loaded ATCComms grammar by publishing gNewGrammarPhrase as a non-pilot
    ''' phrase, unless grammars are being changed.
    ''' </summary>
    Private Sub RecoEng_LoadGrammarCompleted(sender As Object, e As LoadGrammarCompletedEventArgs)
        If e.Grammar.Name = "ATCComms" AndAlso Not mChangingGrammars Then
            PublishPhrase(gNewGrammarPhrase, "", False)
        End If
    End Sub

    ''' <summary>
    ''' Speaks a radio check from the tuned controller. With no controller yet, the responder is
    ''' chosen once; if there is still none, a message explains why, naming switched-off avionics or
    ''' battery (unless those switches are ignored) and the active frequency with no controller on
    ''' it. Otherwise the controller says "Radio test", its full name and its frequency in phonetic
    ''' form.
    ''' </summary>
    Public Sub RadioTest()

        If ATCController Is Nothing Then
            Dim x = MsgBox("Unable to determine radio frequency.  Please close Pilot2ATC and re-open it.", MsgBoxStyle.OkOnly Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Pilot2ATC Restart Needed")
        End If

        If ATCController.ATC Is Nothing Then
            SetResponderType()
        End If

        If ATCController.ATC Is Nothing Then
            Dim sMsg As String = ""

            If Not gIgnoreAvionicsSwitch Then
                If Not gRadioStack.MasterAvionicsOn Then
                    sMsg = sMsg & "  MASTER AVIONICS switch is OFF." & vbCrLf
                End If
            End If

            If Not gIgnoreBatterySwitch AndAlso Not gRadioStack.MasterBatteryOn Then
                sMsg = sMsg & "  MASTER BATTERY switch is OFF" & vbCrLf
            End If

            If gRadioStack.ActiveComFrequency > 0 Then
                sMsg &= "No ATC Frequency at your selected frequency, " & gRadioStack.ActiveComFrequency & ", on Comm " & gRadioStack.ActiveComChannel & "."

                sMsg &= vbCrLf & "Unable to perform Radio Test."
            End If

            Dim x = MsgBox(sMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Unable to Perform Radio Test")

            Exit Sub
        End If

        ' The returned task is not awaited, so the radio check plays on after this method returns.
        Dim SpeechTask = ATCController.Speak("", "Radio test." & vbCrLf & ATCController.ATC.FullName &
            vbCrLf & GenerateFrequecyPhonetic(ATCController.ATC.Freq), "")

    End Sub

    ''' <summary>
    ''' Wires the listener into the simulator, returning at once unless gSim and gAcft exist. Tones
    ''' and valid call signs are prepared, a new global ATC is created, and the engine and grammar
    ''' are loaded before any handler is attached; if LoadPilotGrammar throws, no handlers are
    ''' attached. Each handler is removed before it is added, so calling Init again does not attach
    ''' it twice.
    ''' </summary>
    Public Sub Init()

        If gSim Is Nothing Then Exit Sub
        If gAcft Is Nothing Then Exit Sub

        SetUpSpeechRecognizedToneInfo()
        SetUpRadioSwapToneInfo()

        Call GenerateValidCallSigns()

        gATC = New ATC
        LoadPilotGrammar()

        ' A changed ATC flight plan rebuilds the place-name rule around the new route.
        RemoveHandler gATCFlightPlanChanged, AddressOf gATC_FlightPlanChanged
        AddHandler gATCFlightPlanChanged, AddressOf gATC_FlightPlanChanged

        RemoveHandler gSim.PTTButtonPressed, AddressOf Listen
        RemoveHandler gSim.PTTButtonReleased, AddressOf StopListening

        RemoveHandler gRadioStack.PropertyChanged, AddressOf RadioStack_PropertyChanged

        ' Push-to-talk press and release drive Listen and StopListening.
        AddHandler gSim.PTTButtonPressed, AddressOf Listen
        AddHandler gSim.PTTButtonReleased, AddressOf StopListening

        ' Frequency, channel, power and transponder changes on the radio stack are handled in
        ' RadioStack_PropertyChanged.
        AddHandler gRadioStack.PropertyChanged, AddressOf RadioStack_PropertyChanged

        ' The controllers' queued transmissions are taken off once a second.
        RemoveHandler gMainSecondTimerFired, AddressOf ProcessNextInSpeechQueue
        AddHandler gMainSecondTimerFired, AddressOf ProcessNextInSpeechQueue

        ' Listening is enabled and a controller is chosen for whatever frequency is already
        ' active.
        Me.ListeningEnabled = True

        SetResponderType()

        If gRadioStack.Com1StandbyControllers IsNot Nothing Then

            Dim sbyCtlrs = gRadioStack.Com1StandbyControllers.Distinct.ToList

            Dim stbyControllerList As List(Of ATCController) = sbyCtlrs

            Select Case gRadioStack.ActiveComChannel
                Case 2
                    stbyControllerList = gRadioStack.Com2StandbyControllers.Distinct.ToList
            End Select

            If stbyControllerList.Count = 0 Then
            ElseIf stbyControllerList.Count > 0 Then
                Dim nfc As ATCController = stbyControllerList.FirstOrDefault
            End If

        End If

    End Sub

    ''' <summary>
    ''' Stops processing the speech queue and releases the engine. Setting the field to Nothing
    ''' detaches its WithEvents handlers, and from then on Listen returns early because it finds no
    ''' engine.
    ''' </summary>
    Public Sub Disconnect()

        RemoveHandler gMainSecondTimerFired, AddressOf ProcessNextInSpeechQueue

        If Me.RecoEng IsNot Nothing Then
            Me.RecoEng.Dispose()
            Me.RecoEng = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the place-name rule around the new ATC flight plan with a path width of 30, only
    ''' when that plan has at least one waypoint.
    ''' </summary>
    Private Sub gATC_FlightPlanChanged(newFltPlan As FltPlan)

        If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.Route.Count > 0 Then
            AddUserNames(gATCFlightPlan.Route, 30.0)
        End If

    End Sub
    Public Sub OnTaxiRouteChanged(newTaxiRoute As TaxiRoute)

        RaiseEvent TaxiRouteChanged(newTaxiRoute)

    End Sub

    Public Sub PublishPhrase(Phrase As String, SuggestedPhrase As String, PilotTalking As Boolean)
        RaiseEvent PilotInteractionStarted(Phrase, SuggestedPhrase, PilotTalking)

    End Sub

    Public Property ListeningEnabled As Boolean
        Get
            Return rListeningEnabled
        End Get
        Set(value As Boolean)
            rListeningEnabled = value

        End Set
    End Property
    Public Property GrammarsAreLoaded As Boolean
        Get
            Return rGrammarsLoaded
        End Get
        Set(value As Boolean)
            rGrammarsLoaded = value
        End Set
    End Property

    Dim rListening As Boolean
    Public Property Listening As Boolean
        Get
            Return rListening
        End Get
        Set(value As Boolean)
            rListening = value
        End Set
    End Property

    ''' <summary>
    ''' Handles a push-to-talk press. The press is ignored with no engine, while mTransmitting is
    ''' set, or while audio is interrupted. Otherwise the previous call's phrases are cleared, the
    ''' optional tone plays and recognition starts in Multiple mode, which keeps recognizing phrase
    ''' after phrase until RecognizeAsyncStop, so one long call can yield several results.
    ''' </summary>
    Public Sub Listen(sender As Object, e As System.EventArgs)

        If Me.RecoEng Is Nothing Then Return
        If mTransmitting Then Return
        If gAudioInterruptCount <> 0 Then Exit Sub

        SpeechItems.Clear()

        Listening = True

        If gPlayPTTPressedTone Then Call PlaySystemSound(gPTTPressedToneFileName, gPTTPressedToneVolume)
        RaiseEvent PilotSpeaking()

        ' Recognition only starts from the stopped state; a press while the engine is already
        ' running just marks Listening and raises PilotSpeaking.
        If Me.RecoEng.AudioState = AudioState.Stopped Then
            If Not RecognitionInterrupted Then
                Me.RecoEng.RecognizeAsync(RecognizeMode.Multiple)
                Trace.WriteLine("RecoEng.RecognizeAsync(RecognizeMode.Multiple)")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles push-to-talk release. RecognizeAsyncStop lets the phrase in progress finish before
    ''' stopping, and the resulting RecognizeCompleted event is where the collected phrases are
    ''' processed. A release with Listening already False does nothing.
    ''' </summary>
    Public Sub StopListening(sender As Object, e As System.EventArgs)

        If Me.Listening Then
            RaiseEvent PilotEndSpeaking()
            Listening = False
            If RecoEng.AudioState <> AudioState.Stopped Then
                RecoEng.RecognizeAsyncStop()
            End If

            Trace.WriteLine("RecoEng.RecognizeAsyncStop()")
        End If

    End Sub

    ''' <summary>
    ''' Stops any recognition in progress, whether or not the button is held, before calling
    ''' gClearSpeech.
    ''' </summary>
    Public Sub ClearSpeech()

        If Me.RecoEng IsNot Nothing Then

            RecoEng.RecognizeAsyncStop()
        End If

        gClearSpeech()

    End Sub

    Public RecognitionEngineInstalled As Boolean

    ''' <summary>
    ''' Runs when spoken or injected text matches no grammar rule. For a rejected injected phrase
    ''' with a last say-it phrase, the phrase is acted on directly: on the ground a squawk-code
    ''' phrase on an IFR plan is read back through the controller and may set the transponder, and a
    ''' turn-heading phrase is published as pilot speech; in the air only the copilot transponder
    ''' change applies. Frequency tuning and controller-change flags are then handled for every
    ''' rejection that gets that far.
    ''' </summary>
    Private Sub RecoEng_SpeechRecognitionRejected(sender As Object, e As SpeechRecognitionRejectedEventArgs) Handles RecoEng.SpeechRecognitionRejected

        Dim strRecText As String = "Speech Recognition Rejected at "

        If e.Result IsNot Nothing AndAlso Not String.IsNullOrEmpty(e.Result.Text) Then
            strRecText &= e.Result.Text
        Else
            strRecText &= "Text Empty"
        End If

        Trace.WriteLine(strRecText & Now.ToString)

        If Not String.IsNullOrEmpty(gLastSayItPhrase) AndAlso SuggestNextInstant Then
            If gAcft.OnGround Then

                ' Clearing the flag first means the injected-phrase handling below runs only once
                ' per injection.
                SuggestNextInstant = False

                ' The preferred spoken call sign and an empty string go into the readback check,
                ' and the same two variables are then passed to Speak for the confirmation.
                Dim MatchText As String = gATCListener.ATCController.ATC.PreferredSpokenUserCallSign
                Dim CallSign As String = ""
                If gLastSayItPhrase.ToLower.Contains(gSquawkThisCode) Then
                    If gATCFlightPlan IsNot Nothing Then
                        If gATCFlightPlan.Type = FlightType.IFR Then
                            If gLastSayItPhrase.ToLower.Contains(gSquawkThisCode) Then
                                Dim xs = ATCController.IFRReadbackSuccess(MatchText, CallSign)
                                Dim ConfirmationTas As Task = ATCController.Speak(gATCFlt.CallSign, MatchText, CallSign)

                                ' The transponder is changed only when the copilot option is on,
                                ' the aircraft's code differs from the flight's assigned code and
                                ' the phrase matches one of the copilot squawk phrases; the mode
                                ' is then set to C.
                                If gAcft.SquawkCode <> gATCFlt.SquawkCode AndAlso gCopilotChangesXPDR AndAlso
                                       StringContainsOneOf(gLastSayItPhrase.ToLower, {gCPTXfrControlSquawkPhrase, gCPTSquawkThisCodePhrase}.ToList) Then
                                    gAcft.SquawkCode = gATCFlt.SquawkCode
                                    gAcft.SquawkMode = "C"
                                End If

                                ' Returning here skips the frequency handling below and leaves
                                ' EventStartOfRecognition as it was.
                                Return

                            End If
                        End If
                    End If

                End If

                If gLastSayItPhrase.ToLower.Contains(gTurnThisHeadingPhrase) Then
                    If gPlaySpeechTone Then Call PlaySpeechRecognizedTone()

                    ' The heading phrase is published as pilot speech even though the recognizer
                    ' rejected it.
                    RaiseEvent PilotInteractionStarted(gLastSayItPhrase, "", True)
                    Return

                End If
            Else
                If gAcft.SquawkCode <> gATCFlt.SquawkCode AndAlso gCopilotChangesXPDR Then
                    If StringContainsOneOf(gLastSayItPhrase.ToLower, {gCPTXfrControlSquawkPhrase, gCPTSquawkThisCodePhrase}.ToList) Then
                        gAcft.SquawkCode = gATCFlt.SquawkCode
                        gAcft.SquawkMode = "C"
                    End If
                End If

            End If
        End If

        SuggestNextInstant = False

        If Not String.IsNullOrEmpty(gLastSuggestedPhrase) Then

            ' When the assigned frequency is not yet active and the suggested phrase names a
            ' facility or frequency, the copilot option lets SetFrequencyAssignedByATC tune it.
            If gATC.AssignedFreq <> gRadioStack.ActiveComFrequency Then

                If StringContainsOneOf(gLastSuggestedPhrase, {gTWR_Phrase, gGND_Phrase, gAPP_Notation,
                                                gCTR_Phrase, gFSS_Phrase, gUnicom_Phrase, gDEL_Phrase, gCLR_Phrase,
                            gATIS_Phrase, gRMP_Phrase, gDepFreq_Phrase, gAppFreq_Phrase, gTchDn_Phrase}.ToList) Then

                    If gCopilotChangesFrequencies Then Call SetFrequencyAssignedByATC()

                End If
            End If
        End If

        ' Once the assigned frequency is active, a pending controller change is finished by
        ' clearing both change flags.
        If gATC.AssignedFreq = gRadioStack.ActiveComFrequency AndAlso gControllerChanged Then
            'new controller already dialed into radio
            gControllerChanged = False
            gControllerChanging = False

        End If

        Trace.WriteLine("Speech Recognition Rejected: handled.")

        ' Marks that a rejection occurred; PilotConfirmSpeechRecognitionWasCorrect and
        ' RecognizeCompleted clear it again.
        EventStartOfRecognition = True
    End Sub

    ''' <summary>
    ''' Queues each recognized phrase as a SpeechInteraction. Live speech is processed later in
    ''' RecognizeCompleted, while an injected phrase is processed at once. Exceptions are logged
    ''' rather than thrown back into the engine's event dispatch.
    ''' </summary>
    Private Sub RecoEng_SpeechRecognized(sender As Object, e As SpeechRecognizedEventArgs) Handles RecoEng.SpeechRecognized
        Dim result As RecognitionResult
        result = e.Result

        Try
            Dim si As New SpeechInteraction(result)

            SpeechItems.Add(si)

            Trace.WriteLine("Speech Recognized: " & result.Text & " " & Now.ToLongTimeString)

            If SuggestNextInstant Then
                SuggestNextInstant = False
                PilotConfirmSpeechRecognitionWasCorrect(e.Result)

            End If
        Catch ex As Exception
            Trace.WriteLine("Exception in SpeechRecognized at " & Now.ToLongTimeString & " " & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Processes the queued injected phrase right away, then clears EventStartOfRecognition.
    ''' </summary>
    Private Sub PilotConfirmSpeechRecognitionWasCorrect(result As RecognitionResult)
        SuggestNextInstant = False
        HandleRecognizedSpeech(True)

        If Not String.IsNullOrEmpty(gLastSuggestedPhrase) Then

            If SuggestNextInstant AndAlso EventStartOfRecognition Then
                If gLastSayItPhrase.ToLower.Contains(gSquawkThisCode) Then
                    If gLastSayItPhrase.ToLower.Contains(gSquawkThisCode) Then
                        Dim tempCallSign As String = gATCListener.ATCController.ATC.PreferredSpokenUserCallSign
                        Dim resp As String = ""
                        Dim MatchText As String =
                       ATCController.IFRReadbackSuccess(tempCallSign, resp)

                        Dim ConfirmationTask As Task = ATCController.Speak(gATCFlt.CallSign, tempCallSign, resp)

                    End If

                End If
            End If
        End If

        EventStartOfRecognition = False

    End Sub
    ''' <summary>
    ''' Raised when recognition stops, whether from a button release, ClearSpeech or a stop during a
    ''' grammar rebuild. If the button is still marked held, StopListening runs so PilotEndSpeaking
    ''' is still raised, and then the queue is processed.
    ''' </summary>
    Private Sub RecoEng_RecognizeCompleted(sender As Object, e As RecognizeCompletedEventArgs) Handles RecoEng.RecognizeCompleted

        If Listening Then
            StopListening(Me, New EventArgs)
        End If

        ' An empty queue, as after a stop with nothing recognized, makes HandleRecognizedSpeech
        ' return without a response.
        HandleRecognizedSpeech(False)

        EventStartOfRecognition = False
    End Sub

    ''' <summary>
    ''' Completion of an asynchronous emulated recognition is treated like a recognized injected
    ''' phrase.
    ''' </summary>
    Private Sub RecoEng_EmulateRecognizeCompleted(sender As Object, e As EmulateRecognizeCompletedEventArgs) Handles RecoEng.EmulateRecognizeCompleted
        PilotConfirmSpeechRecognitionWasCorrect(e.Result)
    End Sub
    ''' <summary>
    ''' mTransmitting is set only when there is a controller to tune, and then stays set until
    ''' RadioStack_PropertyChanged sees the active COM frequency change. Until then Listen ignores
    ''' push-to-talk. If no controller is assigned, the first frequency in the last sentence is
    ''' parsed. Among controllers on that frequency within 75 of the aircraft, the one with the
    ''' smallest Position value is picked. An exception while tuning clears mTransmitting.
    ''' </summary>
    Private Sub SetFrequencyAssignedByATC()

        'This Proc is to address the situation where the ATC frequency
        'is modified and not read back correctly, or read back incorrectly.

        Try

            If gATC.AssignedATCController Is Nothing Then

                Dim freqstring As String = Me.ATCController.FirstFrequencyInSentence("")
                If Not String.IsNullOrEmpty(freqstring) Then
                    ' SpokenFreqToSingle turns the spoken frequency into a number; zero or below
                    ' means no usable frequency, and the controller lookup is skipped.
                    Dim f As Single = SpokenFreqToSingle(freqstring, False)

                    If f > 0 Then
                        gATC.AssignedATCController = gRadioStack.GetNearbyATCControllersWithFreq(f, gAcft.Position, 75).OrderBy(Of Single)(Function(ctlr As ATCController)
                                                                                                                                               Return ctlr.Position(gAcft.Position)
                                                                                                                                           End Function).FirstOrDefault
                    End If
                End If
            End If
            mTransmitting = gATC.AssignedATCController IsNot Nothing

            'Tune the controller to where the pilot read back
            If gRadioStack.StandbyComController Is Nothing OrElse gATC.AssignedFreq <> gRadioStack.StandbyComController.Freq Then

                ' The standby is empty or on another frequency, so the assigned controller is
                ' placed on the active channel's standby and then swapped to active.
                If gATC.AssignedATCController IsNot Nothing Then

                    If gRadioStack.ActiveComChannel = Gen_Enum.Radio_Channel.COM1 Then

                        'Tune-up a new Controller
                        gRadioStack.Com1StandbyCtlr = gATC.AssignedATCController
                        ' Blocks the calling thread for one second between setting the standby
                        ' controller and swapping.
                        Threading.Thread.Sleep(1000)
                        gRadioStack.SwapCom1()

                    Else

                        'Tune-up a new Controller
                        gRadioStack.Com2StandbyCtlr = gATC.AssignedATCController
                        Threading.Thread.Sleep(1000)

                        gRadioStack.SwapCom2()

                    End If

                    Trace.WriteLine("SetFrequencyAssignedByATC: Prepare RadioStack.STBYController " & gRadioStack.StandbyComController.ShortNameAndFreq & " to swap with CURRENT controller at " & Now.ToString)

                ElseIf gATC.AssignedFreq = gRadioStack.StandbyComController.Freq Then

                    If gRadioStack.ActiveComChannel = Gen_Enum.Radio_Channel.COM1 Then

                        gRadioStack.SwapCom1()

                    Else

                        gRadioStack.SwapCom2()

                    End If

                    Trace.WriteLine("SetFrequencyAssignedByATC: Swap to STBY controller at " & Now.ToString)

                End If

            Else

                ' The standby already holds the assigned frequency, so only a swap is needed, and
                ' only when the active radio is not already on it.
                If gRadioStack.ActiveComController.Freq <> gATC.AssignedFreq Then

                    If gRadioStack.StandbyComController.Freq = gATC.AssignedFreq Then

                        If gRadioStack.ActiveComChannel = Gen_Enum.Radio_Channel.COM1 Then

                            gRadioStack.SwapCom1()

                        Else

                            gRadioStack.SwapCom2()

                        End If

                        Trace.WriteLine("SetFrequencyAssignedByATC: Swap to STBY controller at " & Now.ToString)

                    End If
                End If
            End If

        Catch ex As Exception
            Trace.WriteLine("Exception in SetFrequencyAssignedByATC: ")
            Trace.WriteLine(ex.ToString)
            ' Clearing the flag on failure lets Listen accept push-to-talk again.
            mTransmitting = False
        End Try

    End Sub

    ''' <summary>
    ''' Reads SuggestNextInstant: True between an InjectPilotSpeech call and the handler that
    ''' consumes the injected phrase.
    ''' </summary>
    Public ReadOnly Property LastSpeechRecognitionEmulated As Boolean
        Get
            Return SuggestNextInstant
        End Get
    End Property
    ''' <summary>
    ''' Runs a typed or suggested phrase through the grammar as if spoken. Grammars are rebuilt
    ''' first when none are loaded. The raw phrase is kept in gLastSuggestedPhrase before markup and
    ''' station tokens are replaced, and emulation only runs while the engine is stopped and
    ''' recognition is not interrupted.
    ''' </summary>
    Public Sub InjectPilotSpeech(phrase As String)

        If Me.RecoEng IsNot Nothing Then

            If Me.RecoEng.Grammars.Count = 0 Then Me.ReloadGrammars(True)
            SpeechItems.Clear()

            gLastSuggestedPhrase = phrase

            ' "<period>" is removed and the two station tokens become spaces, so only speakable
            ' words reach the grammar.
            phrase = phrase.Replace("<period>", "").Replace(gP2AComStation, " ").Replace(gP2AStationID, " ")

            If Not String.IsNullOrEmpty(phrase) AndAlso
                    Not RecognitionInterrupted Then
                If Me.RecoEng.AudioState = AudioState.Stopped Then

                    ' Set before EmulateRecognize because the recognized or rejected handler that
                    ' the emulation triggers reads this flag.
                    SuggestNextInstant = True
                    ' IgnoreCase lets the typed text match grammar items whatever its
                    ' capitalization.
                    Dim x As RecognitionResult = Me.RecoEng.EmulateRecognize(phrase, CompareOptions.IgnoreCase)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns the queued phrases of one call into a controller response. It returns when the radio
    ''' is missing or inoperative, the queue is empty or no Controller exists. After the response,
    ''' copilot options may tune the assigned frequency and set the transponder.
    ''' </summary>
    Public Sub HandleRecognizedSpeech(Optional SpeechEmulated As Boolean = False)

        If gRadioStack Is Nothing OrElse Not gRadioStack.IsOperative Then Exit Sub

        If SpeechItems.Count = 0 Then Exit Sub
        If ATCController Is Nothing Then Exit Sub

        If gPlaySpeechTone Then Call PlaySpeechRecognizedTone()

        ' The aircraft position at this call is kept as the last contact point.
        gATC.LastContactPosition = gAcft.Position

        Dim siCombined As New SpeechInteraction

        ' Merging rule: the first non-empty call sign wins, interaction types are added only when
        ' not already present, every subject is appended, and each phrase's text is appended with
        ' a leading space and a trailing semicolon. Starting from empty text, the phrases "request
        ' taxi" and "with information bravo" give " request taxi; with information bravo;".
        For Each si As SpeechInteraction In SpeechItems

            If String.IsNullOrEmpty(siCombined.CallSign) Then
                siCombined.CallSign = si.CallSign
            End If

            siCombined.InteractionTypes.AddRange(si.InteractionTypes.Except(siCombined.InteractionTypes))

            siCombined.FullText = siCombined.FullText & " " & si.FullText & ";"
            siCombined.Subjects.AddRange(si.Subjects)

        Next

        siCombined.Subjects.ForEach(Sub(subj As PhraseSubject)
                                        Dim trimName = Function(p As PhraseSubject) p.Name.Trim
                                        Dim trimmedName As String = trimName(subj)
                                    End Sub)

        siCombined.Subjects.ForEach(Sub(subj As PhraseSubject)
                                        Dim trimValue = Function(p As PhraseSubject) p.Value.Trim
                                        Dim trimmedValue As String = trimValue(subj)
                                    End Sub)

        ' The controller answers from the merged interaction, not from the individual phrases.
        ATCController.RespondToPilot(siCombined)

        If gATC.AssignedFreq <> gRadioStack.ActiveComFrequency Then

            ' An arrival-frequency subject in the call blocks copilot tuning here, even when a
            ' facility keyword appears.
            If siCombined IsNot Nothing AndAlso siCombined.GetSubject(gArrFreq_Phrase) Is Nothing Then

                If StringContainsOneOf(siCombined.FullText, {gTWR_Phrase, gGND_Phrase, gUnicom_Phrase, gAPP_Notation,
                                                gCTR_Phrase, gFSS_Phrase, gDEL_Phrase, gCLR_Phrase,
                    gDepFreq_Phrase, gATIS_Phrase, gRMP_Phrase, gAppFreq_Phrase, gTchDn_Phrase}.ToList) Then
                    If gCopilotChangesFrequencies Then Call SetFrequencyAssignedByATC()
                End If
            End If
        End If

        ' The code is copied only when it differs, the copilot option is on and the call matches a
        ' copilot squawk phrase.
        If gAcft.SquawkCode <> gATCFlt.SquawkCode AndAlso gCopilotChangesXPDR Then
            If siCombined IsNot Nothing AndAlso StringContainsOneOf(siCombined.FullText.ToLower,
                                                     {gCPTXfrControlSquawkPhrase, gCPTSquawkThisCodePhrase}.ToList) Then

                'copilot changes XPDR setting
                gAcft.SquawkCode = gATCFlt.SquawkCode

            End If
        End If

        ' With the copilot option on, the mode is set to C after every handled call, whatever was
        ' said, unless StringContainsOneOf finds C or TA/RA in the current mode.
        If Not StringContainsOneOf(gAcft.SquawkMode, {"C", "TA/RA"}.ToList) AndAlso gCopilotChangesXPDR Then
            gAcft.SquawkMode = "C"
        End If

    End Sub

    ''' <summary>
    ''' Public re-entry guard; True only while SetResponderType runs.
    ''' </summary>
    Public Property SettingResponderType As Boolean
    ''' <summary>
    ''' Chooses the controller that answers on the active COM radio. Chatter and radio background
    ''' audio are stopped, the active controller is passed to SetATISInfoPhrase, and the speaking
    ''' handlers, readbacks and mute state follow from whether one is tuned. ATCControllerChanged is
    ''' raised from Finally with the current controller, Nothing when none is tuned, even after an
    ''' exception.
    ''' </summary>
    Public Sub SetResponderType()

        If Me.ATCController Is Nothing Then Return

        If SettingResponderType Then Exit Sub

        SettingResponderType = True
        Try

            Dim aCtlr As ATCController
            aCtlr = Nothing

            KillChatter()
            PauseRadioBackground()

            Dim ctlrType As ATCControllerType
            If gATC IsNot Nothing AndAlso gATC.AssignedATCController IsNot Nothing Then
                ctlrType = gATC.AssignedATCController.Type
            End If

            If gATC Is Nothing OrElse gATC.AssignedATCController Is Nothing Then

                Trace.WriteLine("SetResponderType().  No Controllers tuned in at " & Now.ToLongTimeString)

            Else

                Trace.WriteLine("SetResponderType().  Controller selected = " & gATC.AssignedATCController.Freq.ToString & ", " & gATC.AssignedATCController.ShortName & ", Type=" & [Enum].GetName(GetType(ATCControllerType), gATC.AssignedATCController.Type) & Now.ToLongTimeString)

            End If

            If gRadioStack.ActiveComController IsNot Nothing Then
                aCtlr = gRadioStack.ActiveComController
            End If

            SetATISInfoPhrase(aCtlr)

            If aCtlr Is Nothing Then

                ' With no controller, the pilot-speaking and say-it handlers are detached and
                ' audio is muted, so nothing answers on this frequency.
                RemoveHandler PilotSpeaking, AddressOf OnPilotSpeaking
                RemoveHandler PilotEndSpeaking, AddressOf OnPilotEndSpeaking

                RemoveHandler gSayItSpeaking, AddressOf OnPilotSpeaking
                RemoveHandler gSayItStopSpeaking, AddressOf OnPilotEndSpeaking

                ATCController.ATC = Nothing
                gATC.TunedController = Nothing

                ATCController.ClearReadbacks()

                MuteAudio()

                Trace.WriteLine("SetResponderType().  No ATC Tuned in at radio Frequency " & gRadioStack.ActiveComFrequency & " at " & Now.ToLongTimeString)

            Else

                ' Removing before adding keeps exactly one subscription however often the
                ' responder is set.
                RemoveHandler PilotEndSpeaking, AddressOf OnPilotEndSpeaking
                RemoveHandler PilotSpeaking, AddressOf OnPilotSpeaking

                AddHandler PilotSpeaking, AddressOf OnPilotSpeaking
                AddHandler PilotEndSpeaking, AddressOf OnPilotEndSpeaking

                RemoveHandler gSayItSpeaking, AddressOf OnPilotSpeaking
                RemoveHandler gSayItStopSpeaking, AddressOf OnPilotEndSpeaking

                AddHandler gSayItSpeaking, AddressOf OnPilotSpeaking
                AddHandler gSayItStopSpeaking, AddressOf OnPilotEndSpeaking

                ' A newly tuned controller starts with initial contact not yet complete and no
                ' pending readbacks.
                ATCController.InitialContactComplete = False
                gATC.TunedController = aCtlr

                ATCController.ClearReadbacks()

                ATCController.InitSpeechSynth()
                UnmuteAudio()

                Trace.WriteLine("SetResponderType().  Tuned into controller with radio Frequency " & aCtlr.Freq.ToString & ", " & aCtlr.ShortName & ", Type=" & [Enum].GetName(GetType(ATCControllerType), aCtlr.Type) & Now.ToLongTimeString)

            End If

        Catch ex As Exception
            Trace.WriteLine("Exception in SetResponderType.  Message: ")
            Trace.WriteLine(ex.ToString)

        Finally
            SettingResponderType = False
            RaiseEvent ATCControllerChanged(ATCController.ATC)
        End Try

    End Sub

    ''' <summary>
    ''' Makes ctlr the Controller's current controller and decides whether it serves the
    ''' destination; a ctlr of Nothing leaves the Controller unchanged. Tower, ground, ramp and
    ''' delivery count as destination controllers when their airport's ICAO code matches the plan's
    ''' destination or the flight is taxiing in or on its landing roll. Approach-type and ATIS
    ''' controllers count when the airport matches or the flight is in none of the listed
    ''' departure-phase states. Other types stay False.
    ''' </summary>
    Private Sub SetATISInfoPhrase(ctlr As ATCController)

        ' Any controller speech in progress is stopped and the ATIS phrase cleared before the new
        ' controller takes over.
        KillATCSpeak()
        ATISPhrase = ""

        If ctlr IsNot Nothing AndAlso Me.ATCController IsNot Nothing Then

            Me.ATCController.ATC = ctlr
            Me.ATCController.ATC.IsDestinationController = False

            Select Case ctlr.Type
                Case ATCControllerType.Tower, ATCControllerType.Ground, ATCControllerType.Ramp, ATCControllerType.ClearanceDelivery

                    If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DestinationAirport IsNot Nothing AndAlso ctlr.Apt IsNot Nothing AndAlso
                       ctlr.Apt.ICAO_Code = gATCFlightPlan.DestinationAirport.ICAO_Code Then
                        Me.ATCController.ATC.IsDestinationController = True
                    ElseIf gATCFlt.State.State = FlightState.TaxiIn OrElse gATCFlt.State.State = FlightState.LandingRoll Then
                        Me.ATCController.ATC.IsDestinationController = True
                    Else
                        Me.ATCController.ATC.IsDestinationController = False
                    End If

                Case ATCControllerType.Approach, ATCControllerType.Arrival, ATCControllerType.TerminalControlArea, ATCControllerType.FIN,
                     ATCControllerType.RadarDirector, ATCControllerType.TCHDN, ATCControllerType.ATIS

                    If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DestinationAirport IsNot Nothing AndAlso ctlr.Apt IsNot Nothing AndAlso
                       ctlr.Apt.ICAO_Code = gATCFlightPlan.DestinationAirport.ICAO_Code Then
                        Me.ATCController.ATC.IsDestinationController = True
                    ElseIf {FlightState.Initialized, FlightState.NumberOneForDeparture, FlightState.AtDepartureRunway, FlightState.AtTakeoffPoint,
                            FlightState.ClearedToLineUpAndWait, FlightState.DepartureVFRFlightFollowing, FlightState.FlightPlanDelivered,
                            FlightState.FlightPlanFiled, FlightState.FlightPlanReadbackCorrect, FlightState.TakeoffIFR, FlightState.TakeoffVFR,
                            FlightState.TaxiOut, FlightState.DepartureIFR, FlightState.DepartureVFR}.Contains(gATCFlt.State.State) Then
                        Me.ATCController.ATC.IsDestinationController = False
                    Else
                        Me.ATCController.ATC.IsDestinationController = True
                    End If

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Reacts to radio stack changes. While the stack is operative, a frequency change on the
    ''' active channel ends a copilot retune with a swap or squelch tone and re-selects the
    ''' responder when the tuned controller no longer matches; a channel change re-selects unless
    ''' the current controller already matches, power switches always re-select, and transponder
    ''' changes go to the Controller. While the stack is inoperative, power changes stop the
    ''' chatter.
    ''' </summary>
    Private Sub RadioStack_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)

        If gRadioStack Is Nothing Then Exit Sub

        If gRadioStack.IsOperative Then

            Select Case e.PropertyName
                ' NameOf yields only the bare member name, so this case matches a change
                ' notification for the property named Com1Freq.
                Case NameOf(gRadioStack.Com1Freq)

                    If gRadioStack.ActiveComChannel = 1 Then

                        If Me.mTransmitting Then

                            ' Both sides are compared through ShortFreq: a match with the assigned
                            ' frequency plays the swap tone when that tone is enabled, and any
                            ' other frequency plays the squelch tone.
                            If ShortFreq(gRadioStack.Com1Freq) = ShortFreq(gATC.AssignedFreq) AndAlso gPlayComRadioSwapTone Then

                                PlaySystemSound(gRadioSwapToneFileName)

                            ElseIf ShortFreq(gRadioStack.Com1Freq) <> ShortFreq(gATC.AssignedFreq) Then
                                PlaySystemSound(gAllSquelchRadioSwapToneFileName)
                            End If
                            Me.mTransmitting = False

                        End If  'End IF gTransmitting

                        ' The Controller's frequency is compared with the shortened active
                        ' frequency; any difference, or no controller at all, re-selects the
                        ' responder.
                        If Me.ATCController.ATC Is Nothing OrElse Me.ATCController.ATC.Freq <> ShortFreq(gRadioStack.ActiveComFrequency) Then

                            SetResponderType()

                        End If
                        ' Once the assigned controller is on the active frequency, gAssignFreqTime
                        ' is reset to Nothing; otherwise it is kept.
                        If gATC.AssignedATCController Is Nothing OrElse gATC.AssignedATCController.Freq <> ShortFreq(gRadioStack.ActiveComFrequency) Then

                        Else
                            gAssignFreqTime = Nothing
                        End If

                    End If  'Radio change applies to Active Radio

                Case NameOf(gRadioStack.Com2Freq)

                    If gRadioStack.ActiveComChannel = 2 Then

                        If Me.mTransmitting Then

                            If ShortFreq(gRadioStack.Com2Freq) = ShortFreq(gATC.AssignedFreq) AndAlso gPlayComRadioSwapTone Then

                                PlaySystemSound(gRadioSwapToneFileName)

                            ElseIf ShortFreq(gRadioStack.Com2Freq) <> ShortFreq(gATC.AssignedFreq) Then
                                PlaySystemSound(gAllSquelchRadioSwapToneFileName)
                            End If
                            mTransmitting = False

                        End If

                        If Me.ATCController.ATC Is Nothing OrElse Me.ATCController.ATC.Freq <> ShortFreq(gRadioStack.ActiveComFrequency) Then

                            SetResponderType()

                        End If
                        If gATC.AssignedATCController Is Nothing OrElse gATC.AssignedATCController.Freq <> ShortFreq(gRadioStack.ActiveComFrequency) Then

                        Else
                            gAssignFreqTime = Nothing
                        End If

                    End If  'Radio change applies to Active Radio

                Case NameOf(gRadioStack.ActiveComChannel)

                    ' A channel switch that lands on the current controller's frequency needs no
                    ' new selection.
                    If Me.ATCController.ATC IsNot Nothing AndAlso Me.ATCController.ATC.Freq = ShortFreq(gRadioStack.ActiveComFrequency) Then Exit Select

                    SetResponderType()

                Case NameOf(gRadioStack.MasterBatteryOn), NameOf(gRadioStack.MasterAvionicsOn)

                    SetResponderType()

                ' NameOf gives the bare names bIgnoreTransponderSetting and SquawkCode, so these
                ' cases match notifications with those property names even though the members are
                ' declared on other objects.
                Case NameOf(gSim.bIgnoreTransponderSetting), NameOf(gAcft.SquawkCode)
                    Me.ATCController.rOnTransponderSettingChanged()

            End Select

        End If

        ' Checked separately after the switch, so a change that makes the stack inoperative still
        ' stops the chatter.
        If Not gRadioStack.IsOperative Then

            Select Case e.PropertyName

                Case NameOf(gRadioStack.MasterBatteryOn), NameOf(gRadioStack.MasterAvionicsOn), NameOf(gRadioStack.IsOperative)
                    KillChatter()

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Clears every grammar from the engine, then rebuilds the ATCComms grammar around the default
    ''' route with a path width of 30.
    ''' </summary>
    Private Sub ReloadRecognizerGrammars(recoEngine As SpeechRecognitionEngine)

        recoEngine.UnloadAllGrammars()
        AddUserNames(Nothing, 30)

    End Sub

    ''' <summary>
    ''' Sets the departure, arrival and approach-transition rules in the document. For each, the
    ''' flight plan's active procedure takes precedence; without one, an ATC-assigned procedure is
    ''' used when the matching assignment option is on; otherwise the name stays empty and the rule
    ''' gets its placeholder. Errors are logged, and the document keeps whatever rules were set
    ''' before the failure.
    ''' </summary>
    Private Sub AddTransponderSettingsAndFlightLevels(ByRef gramDoc As SrgsDocument)

        Try
            Dim DepName As String = ""
            Dim TransName As String = ""
            If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.ActiveSIDPlan IsNot Nothing Then

                DepName = gATCFlightPlan.ActiveSIDPlan.SpokenName
                TransName = gATCFlightPlan.ActiveSIDPlan.EnrouteTransitionName
            Else
                If gATCAssignSIDs AndAlso gATC.AssignedSID IsNot Nothing Then
                    DepName = gATC.AssignedSID.Name
                    TransName = gATC.AssignedSID.EnrouteTransitionName
                End If
            End If
            SetDepartureName(gramDoc, DepName, TransName)

            Dim ArrName As String = ""
            ' TransName is reset before each section so one procedure's transition never carries
            ' over to the next.
            TransName = ""
            If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.ActiveSTARPlan IsNot Nothing Then
                ArrName = gATCFlightPlan.ActiveSTARPlan.SpokenName
                TransName = gATCFlightPlan.ActiveSTARPlan.EnrouteTransitionName

            Else
                If gATCAssignsSTARs AndAlso gATC.AssignedSTAR IsNot Nothing Then
                    ArrName = gATC.AssignedSTAR.Name
                    TransName = gATC.AssignedSTAR.EnrouteTransitionName
                End If
            End If
            SetArrivalName(gramDoc, ArrName, TransName)

            TransName = ""
            If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.ActiveApproachPlan IsNot Nothing Then
                TransName = gATCFlightPlan.ActiveApproachPlan.ApproachTransitionName

            Else
                If gATCAssignsApproaches AndAlso gATC.AssignedApproach IsNot Nothing Then
                    TransName = gATC.AssignedApproach.ApproachTransitionName
                End If
            End If

            SetAPPRTransName(gramDoc, TransName)

        Catch ex As Exception
            Trace.WriteLine("Exception in ATCListener.AddTransponderCodeandSTARs. Message: ")
            Trace.WriteLine(ex.ToString)

        End Try

    End Sub

End Class
