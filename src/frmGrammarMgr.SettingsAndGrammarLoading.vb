Imports System.IO
Imports System.Speech.Recognition
Imports System.Speech.Recognition.SrgsGrammar

''' <summary>
''' Members of the grammar manager that its other pieces call: the file and folder settings, the
''' grammar names, the grammar loaders and the small display helpers.
''' </summary>
Partial Public Class frmGrammarMgr
    Inherits System.Windows.Forms.Form

#Region "Settings and names"

    ''' <summary>
    ''' Settings keys of the chosen grammar file and P2A bin folder (the same keys Load reads).
    ''' </summary>
    Private Const GRXML_File_Key As String = "GRXMLFile"
    Private Const P2A_Bin_Folder_Key As String = "P2ABinFolder"

    ''' <summary>
    ''' Settings keys of the recognizer timeouts (the keys frmConfig writes). The second argument of
    ''' GetValue is the default; it reads as 0 through Val, so the built-in timeouts apply.
    ''' </summary>
    Private Const gEndSilenceTimeoutKey As String = "EndSilenceTimeout"
    Private Const gEndSilenceTimeoutAmbiguousKey As String = "EndSilenceTimeoutAmbiguous"
    Private Const SectionSpeechRecoTimeouts As String = "SpeechRecoTimeouts"

    ''' <summary>
    ''' The pilot grammar: its name in the recognizer, its source file (the name btnSaveGrammar
    ''' reads) and the file it is compiled to.
    ''' </summary>
    Private Const gGrammarName As String = "Pilot2ATC"
    Private Const gGrammarSourceXML As String = "Pilot2ATC.grxml"
    Private Const gGrammarCompiled As String = "Pilot2ATC.cfg"
    ''' <summary>
    ''' Rule id of the arrival transition, beside the Arrive_Procedure rule.
    ''' </summary>
    Private Const gStrArriveTransition As String = "Arrive_Transition"
    Private Const gStrGrammarError As String = "Grammar error: "

    ''' <summary>
    ''' The settings store of this window.
    ''' </summary>
    Private ReadOnly Property m_AppRegKey As AppDataMgr
        Get
            Return oApp
        End Get
    End Property

    ''' <summary>
    ''' The grammar data (phrases) of this window.
    ''' </summary>
    Private ReadOnly Property m_GrmrDataMgr As GrmrDataMgr
        Get
            Return odataMgr
        End Get
    End Property

    ''' <summary>
    ''' The P2A bin folder, filled from the settings in Load.
    ''' </summary>
    Private Property m_P2ABinFolder As String
        Get
            Return releaseDataFolder
        End Get
        Set(value As String)
            releaseDataFolder = value
        End Set
    End Property

    ''' <summary>
    ''' The chosen grammar file and its folder, filled from the settings in Load.
    ''' </summary>
    Private Property m_GRXMLFileName As String
        Get
            Return defaultGrxmlfile
        End Get
        Set(value As String)
            defaultGrxmlfile = value
        End Set
    End Property

    Private Property m_GRXMLFolder As String
        Get
            Return grxmlfile
        End Get
        Set(value As String)
            grxmlfile = value
        End Set
    End Property

    ''' <summary>
    ''' The release data folder, filled from the settings in Load.
    ''' </summary>
    Private Property m_ReleaseDataFolder As String
        Get
            Return defaultReleaseDataFolder
        End Get
        Set(value As String)
            defaultReleaseDataFolder = value
        End Set
    End Property

    ''' <summary>
    ''' The controller interaction subjects listed by this window (filled in Load).
    ''' </summary>
    Private ReadOnly Property m_CtlrInteractionSubjects As List(Of modGlobalSpeech.ControllerInteractionSubject)
        Get
            Return cListeners
        End Get
    End Property

    ''' <summary>
    ''' The phrases whose allowed flight states are shown in chklstValidFltStates.
    ''' </summary>
    Private Property m_GrammarDataItems As List(Of GrammarData)
        Get
            Return mlGrammarData
        End Get
        Set(value As List(Of GrammarData))
            mlGrammarData = value
        End Set
    End Property

    ''' <summary>
    ''' True while SetFlightStateChecks sets the boxes, so ItemCheck changes no phrase.
    ''' </summary>
    Private m_grmrItmsChecked As Boolean

    ''' <summary>
    ''' The audio of the last recognition, for replay.
    ''' </summary>
    Private ReadOnly Property m_WaveChatSndStrm As RecognizedAudio
        Get
            Return _recoAudio
        End Get
    End Property

#End Region

#Region "Grammar loading"

    ''' <summary>
    ''' The grammar stored in the P2A database of the bin folder, or Nothing when it cannot be read.
    ''' </summary>
    Private Function GetBaseGrammar() As SrgsDocument
        Try
            Return GetGrammarFromDB()
        Catch ex As Exception
            Trace.WriteLine("frmGrammarMgr.GetBaseGrammar: " & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads the chosen grammar file (or Pilot2ATC.grxml in its folder) into the engine.
    ''' </summary>
    Private Sub LoadGrammarRules(Engine As SpeechRecognitionEngine)
        If Engine Is Nothing Then Exit Sub
        Dim fileName As String = m_GRXMLFileName
        If String.IsNullOrEmpty(fileName) OrElse Not File.Exists(fileName) Then
            fileName = Path.Combine(If(m_GRXMLFolder, ""), gGrammarSourceXML)
        End If
        If Not File.Exists(fileName) Then
            SetPracticeText("Grammar file not found: " & fileName)
            Exit Sub
        End If
        Try
            PilotGrammar = New Grammar(New SrgsDocument(fileName)) With {.Name = gGrammarName}
            Engine.UnloadAllGrammars()
            Engine.LoadGrammar(PilotGrammar)
        Catch ex As Exception
            MsgBox(gStrGrammarError & ex.ToString, CType(262144, MsgBoxStyle), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the grammar stored in the P2A database into the engine.
    ''' </summary>
    Private Sub LoadGrammarRulesFromDb(Engine As SpeechRecognitionEngine)
        If Engine Is Nothing Then Exit Sub
        Dim doc As SrgsDocument = GetBaseGrammar()
        If doc Is Nothing Then
            SetPracticeText("No grammar in the P2A database.")
            Exit Sub
        End If
        Try
            Engine.UnloadAllGrammars()
            Engine.LoadGrammar(New Grammar(doc) With {.Name = gGrammarName})
        Catch ex As Exception
            MsgBox(gStrGrammarError & ex.ToString, CType(262144, MsgBoxStyle), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a new practice run: what was recognized before is dropped and Msg is shown.
    ''' </summary>
    Private Sub ResetSpeechData(Msg As String)
        If SpeechBuffer IsNot Nothing Then SpeechBuffer.Clear()
        If PhraseList IsNot Nothing Then PhraseList.Clear()
        _recoAudio = Nothing
        SetPracticeText(Msg)
    End Sub

#End Region

#Region "Display helpers"

    Private Sub DisplayStatus(Msg As String)
        SetPracticeText(Msg)
    End Sub

    ''' <summary>
    ''' Puts the phrase list's selection on the current phrase.
    ''' </summary>
    Private Sub SelectGridRowByGrammarId(Phrases As List(Of GrammarData))
        If Phrases Is Nothing OrElse bsPhrases.Current Is Nothing Then Exit Sub
        Dim idx As Integer = Phrases.IndexOf(TryCast(bsPhrases.Current, GrammarData))
        If idx >= 0 AndAlso idx < lbPhrases.Items.Count Then lbPhrases.SelectedIndex = idx
    End Sub

    ''' <summary>
    ''' The call sign as the preview speech says it.
    ''' </summary>
    Private Function GetSpeechDisplayName() As String
        If gCallSign Is Nothing Then Return ""
        Return getPhoneticCallSign()
    End Function

    ''' <summary>
    ''' A stored phrase as the sentence Say It Test emulates: in brackets, with its call-sign mark
    ''' (****) said as the user's call sign.
    ''' </summary>
    Private Function DecodePhrase(Phrase As String) As String
        If String.IsNullOrEmpty(Phrase) Then Return ""
        Return "[" & Phrase.Replace("****", GetSpeechDisplayName()).Trim & "]"
    End Function

#End Region

#Region "Call sign variants"

    ''' <summary>
    ''' The four spoken forms of the user's call sign: full, normal, short and tail number.
    ''' </summary>
    Private Function GetPhoCallSignVariant1() As String
        Return getPhoneticFullCallSign()
    End Function

    Private Function GetPhoCallSignVariant2() As String
        Return getPhoneticCallSign()
    End Function

    Private Function GetPhoCallSignVariant3() As String
        Return getPhoneticShortCallSign()
    End Function

    Private Function GetPhoCallSignVariant4() As String
        Return getPhoneticTailCallSign()
    End Function

#End Region

End Class

''' <summary>
''' Settings names of the departure airport phrase the grammar manager builds: the airline, the
''' airport and whether the airline name is said again after the airport.
''' </summary>
Public NotInheritable Class SN
    Public Const DAP_AIRLINE As String = "DAP_AIRLINE"
    Public Const DAP_NAME As String = "DAP_NAME"
    Public Const RB_AIRLINE As String = "RB_AIRLINE"

    Private Sub New()
    End Sub
End Class
