' Declares the grammar manager form's designer controls and its private state, which includes
' speech grammars, recognized audio, airport and release-folder strings, bound lists and mode
' flags. The constructor lays out the controls through InitializeComponent, and Dispose releases
' the designer's component container before the base form cleans up.
Imports System.Speech
Imports System.Speech.Recognition
Imports Equin.ApplicationFramework

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmGrammarMgr
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in the class attach to these controls' events.
    ''' </summary>
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox12 As GroupBox
    Friend WithEvents chklstValidFltStates As CheckedListBox
    Friend WithEvents btnPracticeDB As Button
    Friend WithEvents btnCreateGRXMLfromDB As Button
    Friend WithEvents dlgSave As SaveFileDialog
    Friend WithEvents CheckBox9 As CheckBox
    Friend WithEvents CheckBox10 As CheckBox
    Friend WithEvents CheckBox11 As CheckBox
    Friend WithEvents Label2 As Label
    Friend WithEvents btnReplay As Button
    Friend WithEvents chkShowAllPhrases As CheckBox
    Friend WithEvents btnCheckAllControllers As Button
    Friend WithEvents GroupBox13 As GroupBox
    Friend WithEvents txtReleaseDataFolder As TextBox
    Friend WithEvents btnClearReleaseDataFolder As Button
    Friend WithEvents btnSetReleaseDataFolder As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents rbVersion3 As RadioButton
    Friend WithEvents rbVersion2 As RadioButton

    ''' <summary>
    ''' Field initializers run before the constructor body, so oApp, odataMgr, mlBoundVariables and
    ''' moInteractions already exist when InitializeComponent runs.
    ''' </summary>
    Private oApp As AppDataMgr = New AppDataMgr("")
    ''' <summary>
    ''' This has no initializer, so it stays Nothing until something assigns it, and so does
    ''' mlGrammarData.
    ''' </summary>
    Private mlBoundControllers As List(Of ControllerInteractionSubject)
    Private mbGrammarDirty As Boolean
    Private mlBoundVariables As List(Of GrammarVariable) = New List(Of GrammarVariable)
    Private msArrivalICAO As String
    Private msDepartureICAO As String
    Private msAirportDataRootFolder As String
    Private msReleaseDataPrefix As String
    Private odataMgr As GrmrDataMgr = New GrmrDataMgr
    Private moInteractions As List(Of SpeechInteraction) = New List(Of SpeechInteraction)
    ''' <summary>
    ''' Each of these System.Speech grammar fields starts as Nothing.
    ''' </summary>
    Private cmdgrmrWAV As Grammar
    Private normalGrmr As Grammar
    Private numberGrammar As Grammar
    Private concernsDescriptionGrammar As Grammar
    Private introductionGrammar As Grammar
    Private TimeGrammar As Grammar
    Private dictationGrammar As Grammar
    Private mbChatMode As Boolean
    Private mbPTTActive As Boolean
    Private mbLoading As Boolean
    Private mlGrammarData As List(Of GrammarData)
    Private mbSavedMode As Boolean
    ''' <summary>
    ''' This holds recognized audio and is Nothing until assigned.
    ''' </summary>
    Private moAudio As RecognizedAudio

    Public Sub New()
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only on an explicit Dispose (disposing True), and
            ' components stays Nothing when the container was never created.
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            ' Because this sits in the Finally block, the base form's cleanup still runs even if
            ' components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
