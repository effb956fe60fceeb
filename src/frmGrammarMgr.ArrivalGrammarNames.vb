' Rewrites the arrival and departure rules of the speech grammar and reloads it, and applies the
' recognizer's silence timeouts from stored settings. SetArrivalName edits an SrgsDocument, can
' save it as the source XML, and can then compile that file and swap the compiled grammar into
' RecoEng. The single-name overloads read the source XML from gGrammarPath first and pass it on.
' The engine's grammar is found again by the name gGrammarName.
Imports System.IO
Imports System.Speech.Recognition
Imports System.Speech.Recognition.SrgsGrammar
Imports System.Xml

Partial Public Class frmGrammarMgr
    Inherits Form

    Private gGrammarPath As String
    Private RecoEngCustomized As Boolean

    ''' <summary>
    ''' Applies timeouts only while the engine is stopped. Val turns a missing or non-numeric
    ''' setting into 0, which selects the fixed default, e.g. 0 gives a 200 ms end silence. The
    ''' initial timeout uses whatever gInitialSilenceTimeout already holds.
    ''' </summary>
    Public Sub LoadRecoEngineSettings()
        If RecoEng Is Nothing Then Exit Sub
        If RecoEng.AudioState <> AudioState.Stopped Then
            Exit Sub
        End If

        gEndSilenceTimeout = Val(gAppDataMgr.GetValue(gEndSilenceTimeoutKey, SectionSpeechRecoTimeouts))
        gEndSIlenceTimeoutAmbiguous = Val(gAppDataMgr.GetValue(gEndSilenceTimeoutAmbiguousKey, SectionSpeechRecoTimeouts))

        If gEndSilenceTimeout > 0 Then
            RecoEng.EndSilenceTimeout = New TimeSpan(0, 0, 0, 0, gEndSilenceTimeout)
        Else
            RecoEng.EndSilenceTimeout = New TimeSpan(0, 0, 0, 0, 200)
        End If

        If gEndSIlenceTimeoutAmbiguous > 0 Then
            RecoEng.EndSilenceTimeoutAmbiguous = New TimeSpan(0, 0, 0, 0, gEndSIlenceTimeoutAmbiguous)
        Else
            RecoEng.EndSilenceTimeoutAmbiguous = New TimeSpan(0, 0, 0, 0, 150)
        End If

        If gInitialSilenceTimeout > 0 Then
            RecoEng.InitialSilenceTimeout = New TimeSpan(0, 0, 0, 0, gInitialSilenceTimeout)
        Else
            RecoEng.InitialSilenceTimeout = New TimeSpan(0, 0, 0, 0, 500)
        End If

        RecoEngCustomized = True
    End Sub




    ''' <summary>
    ''' Reads the current source XML from gGrammarPath &amp; gGrammarSourceXML and hands it to the
    ''' document overload.
    ''' </summary>
    Public Sub SetArrivalName(ArrName As String, TransName As String, SaveGrammarDoc As Boolean, LoadGrammar As Boolean)
        Dim GramPath As String = gGrammarPath & gGrammarSourceXML
        Dim GramDoc As New SrgsDocument(GramPath)
        SetArrivalName(GramDoc, ArrName, TransName, SaveGrammarDoc, LoadGrammar)
    End Sub

    Public Sub SetArrivalName(GramDoc As SrgsDocument, ArrName As String, TransName As String, SaveGrammarDoc As Boolean, LoadGrammar As Boolean)
        If RecoEng Is Nothing Then Return

        ' Finds the grammar loaded by an earlier call through the name given to it below.
        Dim Grammar = RecoEng.Grammars.Where(Function(e) e.Name = gGrammarName).Select(Function(g) g).FirstOrDefault
        If Grammar IsNot Nothing Then
            If RecoEng.Grammars.Contains(Grammar) Then
                ' Cancels any asynchronous recognition before unloading. Recognition is not
                ' restarted here.
                RecoEng.RecognizeAsyncCancel()
                RecoEng.UnloadGrammar(Grammar)
            End If
        End If

        ' An empty or null name leaves the existing rule as it is.
        If Not String.IsNullOrEmpty(ArrName) Then
            ' Rule ids are keys in the collection, so the old rule is removed before its
            ' replacement is added.
            If GramDoc.Rules.Contains("Arrive_Procedure") Then
                GramDoc.Rules.Remove("Arrive_Procedure")
            End If
            Dim DepProcItem As New SrgsItem(ArrName)
            Dim DepProcRule As New SrgsRule("Arrive_Procedure", DepProcItem)
            DepProcRule.Scope = SrgsRuleScope.Public
            GramDoc.Rules.Add(DepProcRule)
        End If

        If Not String.IsNullOrEmpty(TransName) Then
            If GramDoc.Rules.Contains(gStrArriveTransition) Then
                Dim Elem = GramDoc.Rules.Remove(gStrArriveTransition)
            End If
            Dim DepProcTrans As New SrgsItem(TransName)
            Dim DepProcTransRule As New SrgsRule(gStrArriveTransition, DepProcTrans)
            DepProcTransRule.Scope = SrgsRuleScope.Public
            GramDoc.Rules.Add(DepProcTransRule)
        End If

        If SaveGrammarDoc Then
            Try
                Using Xmlfile = XmlWriter.Create(gGrammarPath & gGrammarSourceXML)
                    GramDoc.WriteSrgs(Xmlfile)
                End Using
            Catch ee As Exception
                MsgBox(gStrGrammarError & ee.ToString, CType(262144, MsgBoxStyle), Nothing)
            End Try
        End If

        ' Compiles the file on disk, not GramDoc, so edits reach the engine only if SaveGrammarDoc
        ' also wrote them.
        If LoadGrammar Then
            ' If the source file is missing, the previously compiled file is still loaded.
            If File.Exists(gGrammarPath & gGrammarSourceXML) Then
                Try
                    Dim Fin As New SrgsDocument(gGrammarPath & gGrammarSourceXML)
                    ' FileMode.Create overwrites any earlier compiled grammar.
                    Using Fster As New FileStream(gGrammarPath & gGrammarCompiled, FileMode.Create)
                        SrgsGrammarCompiler.Compile(Fin, Fster)
                    End Using
                Catch ee As Exception
                    MsgBox(gStrGrammarError & ee.ToString, CType(262144, MsgBoxStyle), Nothing)
                End Try
            End If

            Try
                ' The name lets the next call find and unload this grammar.
                Dim FileGram = New Grammar(gGrammarPath & gGrammarCompiled) With {
                    .Name = gGrammarName
            }
                ' Loads synchronously, as the full rebuilds do.
                RecoEng.LoadGrammar(FileGram)
            Catch ee As Exception
                MsgBox(gStrGrammarError & ee.ToString, CType(262144, MsgBoxStyle), Nothing)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Same flow as SetArrivalName, applied to the departure name and its transition.
    ''' </summary>
    Public Sub SetDepartureName(DepName As String, TransName As String, SaveGrammarDoc As Boolean, LoadGrammar As Boolean)
        Dim GramPath As String = gGrammarPath & gGrammarSourceXML
        Dim GramDoc As New SrgsDocument(GramPath)
        SetDepartureName(GramDoc, DepName, TransName, SaveGrammarDoc, LoadGrammar)
    End Sub

End Class
