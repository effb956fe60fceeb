' Members that call routines, or read names,
' that are declared nowhere and whose meaning the code does not give; this piece stays out
' of the build.
Imports System.ComponentModel
Imports System.Speech
Imports System.Speech.Recognition
Imports System.Speech.Recognition.SrgsGrammar
Imports System.Speech.Synthesis
Imports System.Text

Partial Public Class frmGrammarMgr

    ''' <summary>
    ''' Replaces any existing Military_Types rule with a public rule that matches one of three
    ''' items, built from the strings gStrAirliners, gStrMilitaryFighters and gStrPrivatePlanes
    ''' return. The old rule is removed first because a document's rules are keyed by id, and adding
    ''' a second rule with the same id throws.
    ''' </summary>
    Private Sub AddAmbiguousNamesList(ByRef GramDoc As SrgsDocument)
        If GramDoc.Rules.Contains("Military_Types") Then
            Dim Elem = GramDoc.Rules.Remove("Military_Types")
        End If
        Dim Airliners As New SrgsOneOf({New SrgsItem(gStrAirliners()), New SrgsItem(gStrMilitaryFighters()), New SrgsItem(gStrPrivatePlanes())})
        Dim CVTypes As New SrgsRule("Military_Types", Airliners)
        ' Public scope lets the rule be referenced from outside this document, not only by rules
        ' inside it.
        CVTypes.Scope = SrgsRuleScope.Public
        GramDoc.Rules.Add(CVTypes)
    End Sub

    ''' <summary>
    ''' Rebuilds the pilot grammar from the database copy and adds the Military_Types and
    ''' Flight_Levels rules and the procedure names. It then writes the grammar as SRGS XML,
    ''' compiles that to the .cfg file, loads it and deletes both files. The departure comes from
    ''' the SID's Name, with "Maintain Runway Heading" when no SID is active.
    ''' </summary>
    Private Sub SetDeparturenameBACKUP(RecoEng As SpeechRecognitionEngine)
        RecoEng.UnloadAllGrammars()

        Try
            Dim Grammar = RecoEng.Grammars.Where(Function(e) e.Name = gGrammarName).Select(Function(g) g).FirstOrDefault
            If Grammar IsNot Nothing Then
                If RecoEng.Grammars.Contains(Grammar) Then
                    ' The running recognition is cancelled before its grammar is unloaded.
                    RecoEng.RecognizeAsyncCancel()
                    RecoEng.UnloadGrammar(Grammar)
                End If
            End If

            Dim GramDoc As SrgsDocument = GetBaseGrammar()
            ' GetBaseGrammar returns Nothing on any read error, and the engine then keeps no
            ' grammar, because every grammar was unloaded at the top.
            If GramDoc Is Nothing Then Exit Sub

            If GramDoc.Rules.Contains("Military_Types") Then
                GramDoc.Rules.Remove("Military_Types")
            End If
            Dim Airliners As New SrgsOneOf({New SrgsItem(gStrAirliners()), New SrgsItem(gStrMilitaryFighters()), New SrgsItem(gStrPrivatePlanes())})
            Dim CVTypes As New SrgsRule("Military_Types", Airliners)
            CVTypes.Scope = SrgsRuleScope.Public
            GramDoc.Rules.Add(CVTypes)

            If GramDoc.Rules.Contains("Flight_Levels") Then
                Dim Elem = GramDoc.Rules.Remove("Flight_Levels")
            End If
            ' Flight_Levels is rebuilt on every call as a public one-of rule of three clearance
            ' verbs. A multi-word entry such as "Climb And Maintain" matches as a single item.
            Dim GivenFLTCHGs As New List(Of String) From {
                "Maintain",
                "Climb And Maintain",
                "Descend And Maintain"
            }
            Dim FlLevels As New SrgsRule("Flight_Levels")
            Dim FLOneOf = New SrgsOneOf()
            For Each A As String In GivenFLTCHGs
                Dim GivenFltchgItem As New SrgsItem(A)
                FLOneOf.Add(GivenFltchgItem)
            Next
            FlLevels.Add(FLOneOf)
            FlLevels.Scope = SrgsRuleScope.Public
            GramDoc.Rules.Add(FlLevels)

            'Departure Name
            If GramDoc.Rules.Contains("Depart_Procedure") = False Then

                ' The departure name is set only when the database grammar has no Depart_Procedure
                ' rule. With no flight plan or no active SID, the pair "Maintain Runway Heading" /
                ' "Vectors" is passed instead.
                Dim DepName As String
                Dim TrName As String
                If gATCFlightPlan IsNot Nothing Then
                    If gATCFlightPlan.ActiveSIDPlan IsNot Nothing Then
                        DepName = gATCFlightPlan.ActiveSIDPlan.Name
                        TrName = gATCFlightPlan.ActiveSIDPlan.EnrouteTransitionName
                    Else
                        DepName = "Maintain Runway Heading"
                        TrName = "Vectors"
                    End If
                Else
                    DepName = "Maintain Runway Heading"
                    TrName = "Vectors"
                End If

                SetDepartureName(GramDoc, DepName, TrName, False, False)
            End If

            'Arrival Name
            If GramDoc.Rules.Contains("Arrive_Procedure") = False Then

                ' The arrival mirrors the departure: the STAR's SpokenName and transition, or
                ' "Arrival" / "Vectors" when no STAR is active.
                Dim DepName As String
                Dim TrName As String
                If gATCFlightPlan IsNot Nothing Then
                    If gATCFlightPlan.ActiveSTARPlan IsNot Nothing Then
                        DepName = gATCFlightPlan.ActiveSTARPlan.SpokenName
                        TrName = gATCFlightPlan.ActiveSTARPlan.EnrouteTransitionName
                    Else
                        DepName = "Arrival"
                        TrName = "Vectors"
                    End If
                Else
                    DepName = "Arrival"
                    TrName = "Vectors"
                End If

                SetArrivalName(GramDoc, DepName, TrName, False, False)
            End If

            ' WriteSrgs fills the XmlWriter and Close flushes it to disk. The file is then read
            ' back into a new SrgsDocument, which the compiler turns into the binary .cfg.
            Dim Xmlfile = XmlWriter.Create(gGrammarPath & gGrammarSourceXML)
            GramDoc.WriteSrgs(Xmlfile)
            Xmlfile.Close()

            If File.Exists(gGrammarPath & gGrammarSourceXML) Then
                Dim Fin As New SrgsDocument(gGrammarPath & gGrammarSourceXML)
                Dim Fster As New FileStream(gGrammarPath & gGrammarCompiled, FileMode.Create)
                SrgsGrammarCompiler.Compile(Fin, Fster)
                Fster.Close()
            End If

            ' The XML source is no longer needed once compiled. LoadGrammar is synchronous, so the
            ' .cfg has been read by the time it is deleted below.
            File.Delete(gGrammarPath & gGrammarSourceXML)

            'and load the compiled file.
            Dim FileGram = New Grammar(gGrammarPath & gGrammarCompiled) With {
                .Name = gGrammarName
            }
            RecoEng.LoadGrammar(FileGram)

            File.Delete(gGrammarPath & gGrammarCompiled)

        Catch ee As Exception
            Dim Resp = MsgBox(ee.ToString, CType(262144, MsgBoxStyle), Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the same grammar as SetDeparturenameBACKUP, with three differences. It compiles the
    ''' document in memory straight to the .cfg in gGrammarDirectory, with no XML file. It adds no
    ''' Flight_Levels rule. It takes the departure from the SID's SpokenName, falling back to
    ''' "Departure".
    ''' </summary>
    Private Sub SetProcedureNames(RecoEng As SpeechRecognitionEngine)
        RecoEng.UnloadAllGrammars()

        Try
            Dim Grammar = RecoEng.Grammars.Where(Function(e) e.Name = gGrammarName).Select(Function(g) g).FirstOrDefault
            If Grammar IsNot Nothing Then
                If RecoEng.Grammars.Contains(Grammar) Then
                    RecoEng.RecognizeAsyncCancel()
                    RecoEng.UnloadGrammar(Grammar)
                End If
            End If

            Dim GramDoc As SrgsDocument = GetBaseGrammar()
            If GramDoc Is Nothing Then Exit Sub

            ' Military_Types comes from the shared helper rather than being built inline.
            AddAmbiguousNamesList(GramDoc)

            'Departure Name
            If GramDoc.Rules.Contains("Depart_Procedure") = False Then

                ' With no flight plan or no active SID, the departure pair becomes "Departure" /
                ' "Vectors". It is set only when no Depart_Procedure rule exists yet.
                Dim DepName As String
                Dim TrName As String
                If gATCFlightPlan IsNot Nothing Then
                    If gATCFlightPlan.ActiveSIDPlan IsNot Nothing Then
                        DepName = gATCFlightPlan.ActiveSIDPlan.SpokenName
                        TrName = gATCFlightPlan.ActiveSIDPlan.EnrouteTransitionName
                    Else
                        DepName = "Departure"
                        TrName = "Vectors"
                    End If
                Else
                    DepName = "Departure"
                    TrName = "Vectors"
                End If

                SetDepartureName(GramDoc, DepName, TrName, False, False)
            End If

            'Arrival Name
            If GramDoc.Rules.Contains("Arrive_Procedure") = False Then

                ' The arrival is set only when no Arrive_Procedure rule exists, using the STAR's
                ' spoken name and transition or "Arrival" / "Vectors". Both calls pass False for
                ' their two flags.
                Dim DepName As String
                Dim TrName As String
                If gATCFlightPlan IsNot Nothing Then
                    If gATCFlightPlan.ActiveSTARPlan IsNot Nothing Then
                        DepName = gATCFlightPlan.ActiveSTARPlan.SpokenName
                        TrName = gATCFlightPlan.ActiveSTARPlan.EnrouteTransitionName
                    Else
                        DepName = "Arrival"
                        TrName = "Vectors"
                    End If
                Else
                    DepName = "Arrival"
                    TrName = "Vectors"
                End If

                SetArrivalName(GramDoc, DepName, TrName, False, False)
            End If

            ' FileMode.Create overwrites any .cfg left by an earlier call, so repeated calls never
            ' fail on an existing file.
            Dim Fster As New FileStream(gGrammarDirectory & gGrammarCompiled, FileMode.Create)
            SrgsGrammarCompiler.Compile(GramDoc, Fster)
            Fster.Close()

            'and load the compiled file.
            Dim FileGram = New Grammar(gGrammarDirectory & gGrammarCompiled) With {
                    .Name = gGrammarName
                    }
            RecoEng.LoadGrammar(FileGram)

            File.Delete(gGrammarDirectory & gGrammarCompiled)
        Catch ee As Exception
            Dim Resp = MsgBox(ee.ToString, CType(262144, MsgBoxStyle), Nothing)
        End Try

    End Sub

End Class
