' Checks the grammar stored in the database and the forms that edit it. The first test loads the
' pilot grammar read back from the database into a speech engine and checks it with emulated
' recognition. The second pulls one rule out of a grammar built by the helper form, using
' reflection, and recognises it on its own. The manager tests drive the form through its buttons
' and lists, with a 200 ms timer closing message boxes and answering the Open dialog so modal
' windows do not stall the test. Stored rows are then checked straight through a SqlConnection.
Imports System.Speech.Recognition
Imports P2A2021

Public Class GrammarDatabaseTests

    ' The recognizer's pilot grammar comes from the grammar database (DriverStuff.Grammar), which is
    ' created from the shipped Data\PilotGrammar.grxml; a phrase it defines is recognised with its meaning.
    <Fact>
    Public Sub PilotGrammarReadFromTheDatabaseRecognisesAClearanceRequest()
        gGrammarDirectory = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Grammar")
        Dim doc = GrammarDocFromDB()

        ' EmulateRecognize runs recognition on text without audio and returns Nothing when no
        ' grammar rule matches, so the NotNull check is what proves the phrase is in the grammar.
        Using engine As New SpeechRecognitionEngine
            engine.LoadGrammar(New Grammar(doc))
            Dim result = engine.EmulateRecognize("November One Two Three Alpha Bravo request IFR clearance")
            Assert.NotNull(result)
            ' Both keys are semantic values set by the grammar's tags: the request kind, and the
            ' clearance kind in lower case.
            Assert.Equal("Request", result.Semantics("type").Value)
            Assert.Equal("ifr", result.Semantics("ifr_clearance").Value)
        End Using
    End Sub

    ' The grammar helper's practice grammar has an AffirmativePhrases rule: "affirmative" and then
    ' "phrases" or "words", the word said kept under the AffirmativePhrases key.
    <Fact>
    Public Sub PracticeGrammarHearsAffirmativePhrasesWithItsKey()
        RunWithin(60,
            Sub()
                ' Navigation data must load first; Init reports failure by returning False.
                Assert.True(FlightData.Init())
                ' Here the directory path ends with a separator, and CreateDirectory does nothing
                ' when the folder already exists.
                gGrammarDirectory = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Grammar") & IO.Path.DirectorySeparatorChar
                IO.Directory.CreateDirectory(gGrammarDirectory)
                gCallSign = New CallSign
                gCallSign.Load()
                Using helper As New frmGrammarHelper, engine As New SpeechRecognitionEngine, practice As New SpeechRecognitionEngine
                    ' CreateNearAirportGrammar is private, so it is found by name with the
                    ' instance and non-public flags, and the engine is passed as its only
                    ' argument.
                    helper.GetType.GetMethod("CreateNearAirportGrammar", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(helper, {engine})
                    ' The grammar is not yet loaded when the call returns, so messages are pumped
                    ' until the engine holds one grammar and it reports Loaded; reading
                    ' Grammars(0) earlier could fail or find an empty grammar.
                    While engine.Grammars.Count = 0 OrElse Not engine.Grammars(0).Loaded
                        Application.DoEvents()
                    End While
                    ' The rule alone, as the recogniser would hear it were it the grammar's root.
                    Dim rules = DirectCast(GetType(Grammar).GetField("Document", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(engine.Grammars(0)), SrgsGrammar.SrgsDocument).Rules
                    Dim alone As New SrgsGrammar.SrgsDocument
                    ' The rule object is taken by key from the built grammar's document, so its
                    ' phrases and semantics are exactly as the helper produced them.
                    alone.Rules.Add(rules("AffirmativePhrases"))
                    practice.LoadGrammar(New Grammar(alone))
                    Dim result = practice.EmulateRecognize("affirmative words")
                    Assert.NotNull(result)
                    ' The spoken "words" comes back as "WORDS", so the rule stores the chosen word
                    ' in upper case.
                    Assert.Equal("WORDS", result.Semantics("AffirmativePhrases").Value)
                End Using
            End Sub)
    End Sub

    ' DB Maint's grammar manager lists the phrases stored for the chosen controller, type and name,
    ' the chosen one decoded as the sentence said (the user's call sign for ****); a phrase added
    ' and saved is listed when the manager is opened again.
    <Fact>
    Public Sub GrammarManagerListsTheStoredPhrasesAndOneAddedOnReopening()
        RunWithin(60,
            Sub()
                Using main As New frmP2AMain
                    main.Show()
                    Application.DoEvents()
                    ' Each call clicks DB Maint and takes the newest manager form, then picks
                    ' controller, phrase type and phrase name in that order.
                    Dim openSayAgain = Function()
                                           main.btnDBMnt.PerformClick()
                                           Dim f = Application.OpenForms.OfType(Of frmGrammarMgr).Last
                                           f.cbControllerNames.SelectedItem = ATCControllerType.ClearanceDelivery
                                           f.cbPhraseTypes.SelectedItem = SpeechInteractionType.Request
                                           f.cbPhraseNames.SelectedItem = "say_again"
                                           Return f
                                       End Function
                    ' Reduces the list box entries, which are GrammarData items, to their phrase
                    ' text so the lists can be compared as strings.
                    Dim listed = Function(f As frmGrammarMgr) f.lbPhrases.Items.Cast(Of GrammarData).Select(Function(g) g.Phrase).ToList
                    Dim mgr = openSayAgain()
                    ' Before anything is added, exactly one phrase is stored for this selection.
                    Assert.Equal({"**** say again"}, listed(mgr))
                    ' The decoded text is wrapped in brackets, with the phonetic call sign in the
                    ' placeholder's place.
                    Assert.Equal("[" & getPhoneticCallSign() & " say again]", mgr.txtDecodedPhrase.Text)

                    mgr.btnAddPhrase.PerformClick()
                    mgr.txtSelectedPhrase.Text = "**** say again please"
                    ' OnValidating is protected, so Raise calls it directly to run the box's
                    ' validation, as leaving the box would, before the save.
                    Raise(mgr.txtSelectedPhrase, "OnValidating", New ComponentModel.CancelEventArgs)
                    mgr.btnSaveAddedPhrase.PerformClick()
                    ' Closing and reopening makes the list come from storage again rather than
                    ' from the form that did the adding.
                    mgr.Close()
                    mgr = openSayAgain()
                    Try
                        Assert.Equal({"**** say again", "**** say again please"}, listed(mgr))
                    Finally
                        ' Cleanup selects the last entry and deletes it only when more than one is
                        ' listed, so the original phrase is never removed. Saving again returns
                        ' the store to its single phrase for later tests.
                        mgr.lbPhrases.SelectedIndex = mgr.lbPhrases.Items.Count - 1
                        If listed(mgr).Count > 1 Then mgr.btnDeletePhrase.PerformClick()
                        mgr.btnSaveAddedPhrase.PerformClick()
                        mgr.Close()
                    End Try
                End Using
            End Sub)
    End Sub

    ' Saving a phrase whose name is already listed updates that phrase rather than listing it again.
    <Fact>
    Public Sub SavingAListedPhraseKeepsItOnce()
        RunWithin(60,
            Sub()
                Using f As New frmGrammarMgr
                    f.Show()
                    f.cbControllerNames.SelectedItem = ATCControllerType.ClearanceDelivery
                    f.cbPhraseTypes.SelectedItem = SpeechInteractionType.Request
                    f.cbPhraseNames.SelectedItem = "say_again"
                    ' Reads the private m_GrmrDataMgr property and keeps a reference to its item
                    ' collection so the count can be compared after the save.
                    Dim items = DirectCast(f.GetType.GetProperty("m_GrmrDataMgr", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f), GrmrDataMgr).GrmrDataItems
                    Dim before = items.Count
                    ' SavePhraseData is called like an event handler, with the form as sender,
                    ' while the already listed "say_again" is selected.
                    f.GetType.GetMethod("SavePhraseData", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {f, EventArgs.Empty})
                    Assert.Equal(before, items.Count)
                End Using
            End Sub)
    End Sub

    ' Saving the grammar to the database while the grammar folder holds no Pilot2ATC.grxml is
    ' refused with a message, and the grammar stored there stays.
    <Fact>
    Public Sub GrammarSaveWithoutTheGrammarFileKeepsTheStoredGrammar()
        RunWithin(60,
            Sub()
                ' The timer ticks on the UI thread even while the modal message box runs its own
                ' loop. Closing through BeginInvoke happens after the tick handler returns.
                Using f As New frmGrammarMgr, t As New Timer With {.Interval = 200}
                    f.Show()
                    AddHandler t.Tick, Sub()
                                           Dim box = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(b) b.GetType.Name.Contains("MessageBox"))
                                           If box IsNot Nothing Then box.BeginInvoke(New Action(Sub() box.Close()))
                                       End Sub
                    t.Start()
                    f.btnSaveGrammar.PerformClick()
                    ' The database is opened separately from the form to prove the one stored
                    ' grammar row is still there after the refused save.
                    Using cn As New SqlClient.SqlConnection(f.CreateLocalDBGrmrConnStr("\Pilot2ATC.mdf")), cmd = cn.CreateCommand
                        cn.Open()
                        cmd.CommandText = "SELECT COUNT(*) FROM GrammarData"
                        Assert.Equal(1, CInt(cmd.ExecuteScalar()))
                    End Using
                End Using
            End Sub)
    End Sub

    ' Saving the grammar to the database from a Pilot2ATC.grxml that is not a grammar is refused
    ' with the read error alone, and the grammar stored there stays as it was.
    <Fact>
    Public Sub GrammarSaveFromAnUnreadableGrammarFileKeepsTheStoredGrammar()
        RunWithin(60,
            Sub()
                Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "Pilot2ATC.grxml")
                ' The text "<grammar" is XML cut short, so reading it as a grammar fails.
                IO.File.WriteAllText(file, "<grammar")
                ' Titles of the boxes seen; each title is closed only once, since a box can still
                ' be open on the next tick.
                Dim boxes As New List(Of String)
                Using f As New frmGrammarMgr, t As New Timer With {.Interval = 200}
                    f.Show()
                    AddHandler t.Tick, Sub()
                                           ' ToList takes a snapshot because closing forms changes
                                           ' OpenForms during the loop.
                                           For Each dlg In Application.OpenForms.Cast(Of Form).Where(Function(d) d.Visible AndAlso (d.Text = "Open" OrElse d.GetType.Name.Contains("MessageBox"))).ToList
                                               ' A local copy gives each queued lambda its own
                                               ' form, not the loop variable.
                                               Dim d = dlg
                                               If d.Text = "Open" Then
                                                   ' The Open dialog is answered with the temporary
                                                   ' file; every other matching box is recorded and
                                                   ' closed.
                                                   d.BeginInvoke(New Action(Sub() ChooseFile(d, file)))
                                               ElseIf Not boxes.Contains(d.Text) Then
                                                   boxes.Add(d.Text)
                                                   d.BeginInvoke(New Action(Sub() d.Close()))
                                               End If
                                           Next
                                       End Sub
                    t.Start()
                    Using cn As New SqlClient.SqlConnection(f.CreateLocalDBGrmrConnStr("\Pilot2ATC.mdf")), cmd = cn.CreateCommand
                        cn.Open()
                        cmd.CommandText = "SELECT Grammar FROM GrammarData"
                        ' The stored grammar text is read before the save attempt; the same
                        ' command is run again afterwards to compare.
                        Dim stored = CStr(cmd.ExecuteScalar())
                        Try
                            f.btnGRXMLFileBrwse.PerformClick()
                            f.btnSaveGrammar.PerformClick()
                        Finally
                            ' Clearing the file location and deleting the file run even if a click
                            ' throws, so later tests do not start with this file chosen.
                            f.btnClearGRXMLFileLocation.PerformClick()
                            IO.File.Delete(file)
                        End Try
                        ' Exactly one box appears, the read error, and no other message follows
                        ' it.
                        Assert.Equal({"File Read Error"}, boxes)
                        Assert.Equal(stored, CStr(cmd.ExecuteScalar()))
                    End Using
                End Using
            End Sub)
    End Sub
End Class
