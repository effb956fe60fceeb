Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.IO
Imports System.Speech
Imports System.Speech.Recognition
Imports System.Speech.Recognition.SrgsGrammar
Imports System.Speech.Synthesis
Imports System.Text
Imports System.Xml
Imports System.Xml.Linq

Partial Public Class frmGrammarHelper
    Inherits System.Windows.Forms.Form

    Private FinalResult As RecognizedAudio
    Private lstLastPracticeCommands As List(Of SpeechInteraction)

    Private Sub CreateNearAirportGrammar(RecoEng As SpeechRecognitionEngine)

        Try

            'Delete any old calls
            Dim OldGrammar As Grammar = (From g In RecoEng.Grammars Where g.Name = "NearAirports" Select g).
                                                                FirstOrDefault()

            If Not OldGrammar Is Nothing Then
                If RecoEng.Grammars.Contains(OldGrammar) Then
                    ' Recognition is stopped before the old grammar is unloaded, and nothing in
                    ' this method restarts it.
                    RecoEng.RecognizeAsyncStop()
                    RecoEng.UnloadGrammar(OldGrammar)
                End If
            End If

            Dim GrammarDoc As SrgsDocument = GrammarDocFromDB()

            If Not GrammarDoc Is Nothing Then

                ' Rule ids must be unique within the document, so the stored Callsign rule is
                ' removed before one is built from the current aircraft.
                If GrammarDoc.Rules.Contains("Callsign") Then
                    Dim result As Boolean = GrammarDoc.Rules.Remove("Callsign")
                End If

                Dim oneofcallsigns As SrgsOneOf
                ' Airline aircraft offer only the flight call signs. Other aircraft, and the case
                ' with no aircraft loaded, also offer the tail call signs.
                If Not gAcft Is Nothing Then
                    If gAcft.IsAirline = True Then
                        oneofcallsigns =
                            New SrgsOneOf(
                                New SrgsItem(getPhoneticCallSign(False)),
                                New SrgsItem(getPhoneticShortCallSign(False))
                                )
                    Else
                        oneofcallsigns =
                            New SrgsOneOf(
                                New SrgsItem(getPhoneticCallSign(False)),
                                New SrgsItem(getPhoneticShortCallSign(False)),
                                New SrgsItem(getPhoneticTailCallSign()),
                                New SrgsItem(getPhoneticShortTailCallSign())
                                )
                    End If
                Else
                    oneofcallsigns =
                         New SrgsOneOf(New SrgsItem(getPhoneticCallSign(False)),
                                     New SrgsItem(getPhoneticShortCallSign(False)),
                                     New SrgsItem(getPhoneticTailCallSign()),
                                     New SrgsItem(getPhoneticShortTailCallSign())
                                     )
                End If


                Dim FltNoRule As New SrgsRule("Callsign", oneofcallsigns)
                With FltNoRule
                    .Scope = SrgsRuleScope.Public
                End With
                GrammarDoc.Rules.Add(FltNoRule)

                If String.IsNullOrEmpty(txtDepartICAO.Text) = True Then
                    txtDepartICAO.Text = "KSRQ"
                End If
                Dim DepartApt As Airport = FlightData.GetAirport(txtDepartICAO.Text, True, True)

                ' The text box is reset as well, so it shows the airport that was used.
                If DepartApt Is Nothing Then 'Can't find the Departure airport in the database
                    'Get a default airport for this =
                    txtDepartICAO.Text = "KSRQ"
                    DepartApt = FlightData.GetAirport("KSRQ", False, True)
                End If

                If String.IsNullOrEmpty(txtArrivalICAO.Text) = True Then
                    txtArrivalICAO.Text = "KTPA"
                End If
                Dim ArrivalApt As Airport = FlightData.GetAirport(txtArrivalICAO.Text, True, True)

                If ArrivalApt Is Nothing Then 'Still Can't find the airport in the database
                    txtArrivalICAO.Text = "KTPA"
                    ArrivalApt = FlightData.GetAirport("KTPA", False, True)
                End If

                'Remove existing location rule so we can add/replace it
                If GrammarDoc.Rules.Contains("NearbyAirports") Then
                    Dim result As Boolean = GrammarDoc.Rules.Remove("NearbyAirports")
                End If

                ' If even a default lookup returns Nothing, a one-word rule still leaves the
                ' document with a NearbyAirports rule.
                If Not DepartApt Is Nothing AndAlso Not ArrivalApt Is Nothing Then
                    SaveNearbyAirportNames(DepartApt, ArrivalApt, 25, GrammarDoc)

                Else 'Default Location field
                    Dim locationrule As New SrgsRule("NearbyAirports")
                    Dim locationoneof As New SrgsOneOf
                    Dim locationitem As New SrgsItem("Houston")
                    locationoneof.Items.Add(locationitem)
                    locationrule.Add(locationoneof)
                    locationrule.Scope = SrgsRuleScope.Public
                    GrammarDoc.Rules.Add(locationrule)
                End If

                ' These fixed phrases are added only when the stored document lacks them, so a
                ' stored version of any of these rules is kept.
                If Not GrammarDoc.Rules.Contains("VoidMe") Then
                    'Add the Void Pattern for frmVoidLastData
                    Dim pattern As New SrgsItem("VOID LAST DATA ENTRY")
                    Dim Rule As New SrgsRule("VoidMe", pattern)
                    Rule.Scope = SrgsRuleScope.Public
                    GrammarDoc.Rules.Add(Rule)
                End If

                If Not GrammarDoc.Rules.Contains("AffirmativePhrases") Then
                    ' AFFIRMATIVE PHRASES or WORDS; the last word is kept under the AffirmativePhrases key.
                    Dim pattern As New SrgsItem("AFFIRMATIVE")
                    pattern.Add(PhrasesOrWords("AffirmativePhrases"))
                    Dim Rule As New SrgsRule("AffirmativePhrases", pattern)
                    Rule.Scope = SrgsRuleScope.Public
                    GrammarDoc.Rules.Add(Rule)
                End If

                If Not GrammarDoc.Rules.Contains("NegativePhrases") Then
                    ' NEGATIVE PHRASES or WORDS; the last word is kept under the NegativePhrases key.
                    Dim pattern As New SrgsItem("NEGATIVE")
                    pattern.Add(PhrasesOrWords("NegativePhrases"))
                    Dim Rule As New SrgsRule("NegativePhrases", pattern)
                    Rule.Scope = SrgsRuleScope.Public
                    GrammarDoc.Rules.Add(Rule)
                End If

                If Not GrammarDoc.Rules.Contains("Disclaimer") Then
                    Dim pattern As New SrgsItem("DISCLAIMER")
                    Dim Rule As New SrgsRule("Disclaimer", pattern)
                    Rule.Scope = SrgsRuleScope.Public
                    GrammarDoc.Rules.Add(Rule)
                End If

                ' The directory is joined by plain concatenation, so gGrammarDirectory must end
                ' with a path separator.
                Using GrammarWriter As XmlWriter = XmlWriter.Create(gGrammarDirectory & "NearAirport.xml")
                    GrammarDoc.WriteSrgs(GrammarWriter)
                End Using

                If File.Exists(gGrammarDirectory & "NearAirport.xml") = True Then
                    'Create a new Srgs docFilUnencryptes
                    Dim SML As New SrgsDocument(gGrammarDirectory & "NearAirport.xml")

                    'Compile it
                    Using cmps As New FileStream(gGrammarDirectory & "NearAirport.cfg", FileMode.Create)
                        SrgsGrammarCompiler.Compile(SML, cmps)
                    End Using
                End If

                'Delete the XML File
                File.Delete(gGrammarDirectory & "NearAirport.xml")

                'Load it
                Dim VSgrammar As New Grammar(gGrammarDirectory & "NearAirport.cfg")
                ' The name is what the lookup at the top of this method matches on, so the next
                ' rebuild can find this grammar and unload it.
                VSgrammar.Name = "NearAirports"
                Dim cfgPath As String = gGrammarDirectory & "NearAirport.cfg"
                Dim onLoaded As EventHandler(Of LoadGrammarCompletedEventArgs) = Nothing
                onLoaded = Sub(s As Object, args As LoadGrammarCompletedEventArgs)
                               If args.Grammar Is VSgrammar Then
                                   RemoveHandler RecoEng.LoadGrammarCompleted, onLoaded
                                   'Remove the Grammar File
                                   File.Delete(cfgPath)
                               End If
                           End Sub
                AddHandler RecoEng.LoadGrammarCompleted, onLoaded
                RecoEng.LoadGrammarAsync(VSgrammar)

            End If

        Catch ex As Exception
            ' Any failure is shown to the user. Recognition stays stopped if it was stopped above.
            Dim ret As MsgBoxResult = MsgBox(ex.ToString, MsgBoxStyle.MsgBoxSetForeground)
        End Try

    End Sub

    ''' <summary>PHRASES or WORDS, the word said kept under the given semantic key.</summary>
    Private Shared Function PhrasesOrWords(key As String) As SrgsOneOf
        Dim phrases As New SrgsItem("PHRASES")
        phrases.Add(New SrgsSemanticInterpretationTag("out." & key & "=""PHRASES"";"))
        Dim words As New SrgsItem("WORDS")
        words.Add(New SrgsSemanticInterpretationTag("out." & key & "=""WORDS"";"))
        Return New SrgsOneOf(phrases, words)
    End Function

    ''' <summary>
    ''' Generates a grammar rule by reviewing the airports available within the range of the passed airports.
    ''' </summary>
    Public Sub SaveNearbyAirportNames(Apt1 As Airport,
                                            Apt2 As Airport,
                                            RangeNM As Integer,
                                            ByRef GrammarDoc As SrgsDocument)

        Dim NearbyAirportWordGroups As List(Of String())
        Dim AllPhrases As List(Of String)
        If Not GrammarDoc Is Nothing Then
            Try
                'Load the Airports. The we get all the phrases for all of them. 

                Dim ApproachingAirports As List(Of Airport) = FlightData.GetAirportsWithinRange(Apt1.Position, RangeNM, False)
                ' Airports are gathered around both the departure and the arrival, so an airport
                ' in range of both appears twice in this list.
                ApproachingAirports.AddRange(FlightData.GetAirportsWithinRange(Apt2.Position, RangeNM, False))

                Dim Airports As IEnumerable(Of Airport) = ApproachingAirports.ToList.Distinct
                NearbyAirportWordGroups = Airports.Select(Function(a) a.GetAirportNamePhraseArray).Distinct.ToList

                'We have a list of the grammar phrases for each airports that we need to clean up.
                'Get rid of short names like 'Fort' etc
                For Each NearbyAirportWords As String() In NearbyAirportWordGroups.ToList
                    For Each word As String In NearbyAirportWords
                        ' These are generic place-name words. A group made of only one of them is
                        ' dropped, and in longer groups only that word is targeted.
                        If {"FORT",
                            "PORT",
                            "OLD",
                            "NEW",
                            "BEACH",
                            "CITY",
                            "BAY",
                            "SAND",
                            "ISLAND",
                            "COVE",
                            "LAND",
                            "COAST",
                            "SPRING",
                            "WATER",
                            "GROVE",
                            "LAKE",
                            "RIVER",
                            "CENTER",
                            "CEDAR",
                            "HILL",
                            "MEADOW",
                            "RANCH",
                            "BOY",
                            "BOYS",
                            "HELL",
                            "PALM",
                            "BALL",
                            "GRAHAM",
                            "MESA",
                            "GREEN",
                            "FARM",
                            "ROUGH",
                            "SMITH",
                            "REGIONAL",
                            "PEDRO",
                            "LOS",
                            "SARASOTA",
                            "MUNICIPAL"}.Contains(word.ToUpper) Then


                            ' The outer loop walks a copy of the group list, so removing a whole
                            ' group here does not disturb that enumeration.
                            If NearbyAirportWords.Count = 1 Then
                                'Remove the array from the list
                                Dim result As Boolean = NearbyAirportWordGroups.Remove(NearbyAirportWords)
                            Else
                                NearbyAirportWords(Array.IndexOf(NearbyAirportWords, word)) = String.Empty
                            End If

                        End If

                    Next
                Next

                'Ok, We've added a bunch of group names to the list.
                'Now I need to add single words to the list and then pare that down to just distinct words
                AllPhrases = New List(Of String)

                ' Remove returns False when the rule is absent, so this is safe after the caller's
                ' own removal.
                Dim DeleteResult As Boolean = GrammarDoc.Rules.Remove("NearbyAirports")
                Dim NearbyAirportsRule As New SrgsRule("NearbyAirports")
                ' Words from all airports are pooled as single items and this item repeats 1 to 4
                ' times, so any run of up to four pooled words matches, e.g. "TAMPA INTERNATIONAL"
                ' as two picks, including word orders no airport has.
                Dim AirportOrder As New SrgsItem(1, 4)
                Dim NearbyAirportOneOf As New SrgsOneOf

                For Each NearbyAirportWords As String() In NearbyAirportWordGroups
                    AllPhrases.AddRange(NearbyAirportWords)
                Next

                ' A word shared by several airports is offered once.
                Dim DistinctPhrases As List(Of String) = AllPhrases.Distinct.ToList

                For Each word As String In DistinctPhrases
                    If Not String.IsNullOrEmpty(word) Then
                        ' Upper case keeps these items in the same form as the other phrases in
                        ' the document.
                        Dim NearbyAirportItem As New SrgsItem(word.ToUpper)
                        NearbyAirportOneOf.Add(NearbyAirportItem)
                    End If
                Next

                AirportOrder.Add(NearbyAirportOneOf)
                NearbyAirportsRule.Add(AirportOrder)
                NearbyAirportsRule.Scope = SrgsRuleScope.Public
                GrammarDoc.Rules.Add(NearbyAirportsRule)

            Catch ex As Exception
                Dim ret As MsgBoxResult = MsgBox(ex.ToString, MsgBoxStyle.MsgBoxSetForeground)
            End Try

        End If
    End Sub

    Private WithEvents RecoEng As SpeechRecognitionEngine

    ''' <summary>
    ''' Button starts the listen-act cycle. We are getting voice input and sending what we recognise to the Client Straight away rather than associating it with a Sequence
    ''' </summary>
    Private Sub btnPTT_MouseDown(sender As Object, e As MouseEventArgs) Handles btnPTT.MouseDown

        ' The button caption doubles as the mode flag: push-to-talk only listens when not in
        ' practice mode.
        If BtnPractice.Text = "Practice Commands" Then
            'We hope...
            CheckPracticePhrases("")
            ' Results from the previous press are cleared so only this utterance is kept.
            lstLastPracticeCommands.Clear()
            FinalResult = Nothing
            Listen()
        Else
            CheckPracticePhrases("Stop Practicing to Push to Talk.")
        End If

    End Sub

    Private Sub btnPTT_MouseUp(sender As Object, e As MouseEventArgs) Handles btnPTT.MouseUp

        StopListening()

    End Sub

    Private Sub btnAddPhrase_Click(sender As Object, e As EventArgs) Handles btnAddPhrase.Click
        'Add our phrase

        If Not String.IsNullOrEmpty(lblSayThis.Text) Then
            ' A phrase already in the list is not added twice.
            If Not lbPersonalTrainingPhrases.Items.Contains(lblSayThis.Text) Then
                lbPersonalTrainingPhrases.Items.Add(lblSayThis.Text)
            End If
        End If
    End Sub

    Private Sub btnDeletePhrase_Click(sender As Object, e As EventArgs) Handles btnDeletePhrase.Click
        If lbPersonalTrainingPhrases.SelectedIndex > -1 Then
            lbPersonalTrainingPhrases.Items.RemoveAt(lbPersonalTrainingPhrases.SelectedIndex)
        End If
    End Sub

    Private Sub btnSaveTrainingPhrase_Click(sender As Object, e As EventArgs) Handles btnSaveTrainingPhrase.Click
        'Create a grammar
        Try
            Dim PersonalGrammar As StringBuilder = New StringBuilder

            Dim PersonalGrammarFilename As String = gGrammarDirectory & "PersonalTraining.txt"
            ' This truncates any previous file, so an empty list leaves an empty file. Any failure
            ' in this handler is shown to the user.
            File.Create(PersonalGrammarFilename).Close()

            'Loop through the list and write each phrase
            For Each phrase In lbPersonalTrainingPhrases.Items
                PersonalGrammar.AppendLine(phrase)
            Next

            File.WriteAllText(PersonalGrammarFilename, PersonalGrammar.ToString)

        Catch ex As Exception
            Dim ret As MsgBoxResult = MsgBox(ex.ToString, MsgBoxStyle.MsgBoxSetForeground)

        End Try
    End Sub

    Private Sub btnStartPersonalTraining_Click(sender As Object, e As EventArgs) Handles btnStartPersonalTraining.Click
        ' The caption is reset so push-to-talk works again once the trainer closes.
        BtnPractice.Text = "Practice Commands"

        'Dispose of the SpeakEasy
        If Not RecoEng Is Nothing Then
            RecoEng.Dispose()
            RecoEng = Nothing
        End If

        'We save the personal phrases at the time that we want to use them. It seems to load the grammar
        Try
            Dim SpeakEasySingleGrammar As Process = System.Diagnostics.Process.Start(gExecutablePath & "P2APracticeSingle.exe")

            ' Exited is raised only when this is set before the process ends.
            SpeakEasySingleGrammar.EnableRaisingEvents = True
            AddHandler SpeakEasySingleGrammar.Exited, AddressOf SingleTrainerClosed
        Catch ex As Exception
            Dim ret As DialogResult = MessageBox.Show("Error running P2APracticeSingle.exe:" & ex.ToString)


        End Try

    End Sub

    ''' <summary>
    ''' Runs on the thread that raises Process.Exited, not the UI thread, so list changes go through
    ''' UIAction. It reloads the list from the file the trainer leaves behind.
    ''' </summary>
    Private Sub SingleTrainerClosed(ByVal sender As System.Object,
                                   ByVal e As System.EventArgs)
        'The practice application has ended.
        UIAction(Of ListBox)(lbPersonalTrainingPhrases, Sub(lb) CType(lb, ListBox).Items.Clear())

        Dim filepath As String = gGrammarDirectory & "PersonalTraining.txt"

        If File.Exists(filepath) = True Then
            Dim filecontents As String() = File.ReadAllLines(filepath)

            ' Blank lines are skipped, so an empty file leaves the list empty.
            For index = 0 To filecontents.Length - 1

                ' A fresh variable on each pass gives every lambda its own phrase rather than the
                ' last one read.
                Dim thisPhrase As String = filecontents(index)
                If Not String.IsNullOrEmpty(thisPhrase) Then

                    UIAction(Of ListBox)(lbPersonalTrainingPhrases, Sub(lb) CType(lb, ListBox).Items.Add(thisPhrase))

                End If

            Next
        End If

    End Sub


End Class
