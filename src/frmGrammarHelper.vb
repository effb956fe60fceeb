' Declares the designer-managed half of a Windows Forms window: controls for choosing phrase types
' and phrases, printing them, practicing speech and recording personal training phrases, plus
' private state for speech synthesis, recognition grammars, an ATC listener and print paging. When
' the form is constructed, the field initializers run first, creating the grammar data manager and
' the listener. The constructor then sets a synchronization context before building the controls.
' Dispose releases the component container and then the base form.
Imports System.Drawing.Printing

Imports System.Speech
Imports System.Speech.Recognition

Imports NAudio.Wave

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmGrammarHelper
    Inherits System.Windows.Forms.Form

    Public Sub New()
        ' The synchronization context is created before InitializeComponent, so it already exists
        ' while the controls are being built.
        SynchContext = New Windows.Forms.WindowsFormsSynchronizationContext
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's cleanup run even if disposing the component
        ' container throws.
        Try
            ' Components are released only on an explicit Dispose call, not when disposing is
            ' False.
            If disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cbControllerNames As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents cbPhraseTypes As System.Windows.Forms.ComboBox
    Friend WithEvents btnPageSetup As System.Windows.Forms.Button
    Friend WithEvents btnPrintAllPhrases As System.Windows.Forms.Button
    Friend WithEvents btnPrintPhrase As System.Windows.Forms.Button
    Friend WithEvents gbPhrases As System.Windows.Forms.GroupBox
    Friend WithEvents cbPhraseNames As System.Windows.Forms.ComboBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnPTT As System.Windows.Forms.Button
    Friend WithEvents BtnPractice As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPracticeSpeech As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents bsPhrases As System.Windows.Forms.BindingSource
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents lbPhrases As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSayThis As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents txtDepartICAO As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSaveTrainingPhrase As System.Windows.Forms.Button
    Friend WithEvents btnDeletePhrase As System.Windows.Forms.Button
    Friend WithEvents btnAddPhrase As System.Windows.Forms.Button
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents txtArrivalICAO As System.Windows.Forms.TextBox
    Friend WithEvents btnListen As System.Windows.Forms.Button
    Friend WithEvents btnStartPersonalTraining As System.Windows.Forms.Button
    Friend WithEvents lbPersonalTrainingPhrases As System.Windows.Forms.ListBox
    Friend WithEvents btnReplayLastAudio As System.Windows.Forms.Button

#Region "local vars"
    Private mySpeechSynth As System.Speech.Synthesis.SpeechSynthesizer
    Private ghData As GrmrDataMgr = New GrmrDataMgr
    ''' <summary>
    ''' Reading Me.Handle during field initialization forces the form's window handle to be created
    ''' before the constructor body and InitializeComponent run.
    ''' </summary>
    Private myATCListener As ATCListener = New ATCListener(Me.Handle)
    ''' <summary>
    ''' Unlike the lists that have initializers, this list starts as Nothing and must be assigned
    ''' before any member is used.
    ''' </summary>
    Private ATCSubjectList As List(Of ControllerInteractionSubject)
    Private radioReady As Boolean
    Private gVariableList As List(Of GrammarVariable) = New List(Of GrammarVariable)
    Private Const cUserTraining As String = "UserTraining"
    Private mySynchContext As Windows.Forms.WindowsFormsSynchronizationContext

    Private PrintCntrl As RTBPrintControl
    Private PageCtr As Integer
    ''' <summary>
    ''' Stays Nothing until recognized audio is assigned, so a replay has nothing to play before
    ''' then.
    ''' </summary>
    Private ReplayAudio As System.Speech.Recognition.RecognizedAudio
    Private TrainingInteractions As Boolean
    ''' <summary>
    ''' Starts as an empty list rather than Nothing, as gVariableList does, so it can be added to at
    ''' once.
    ''' </summary>
    Private ATCListenCriteria As List(Of SpeechInteraction) = New List(Of SpeechInteraction)
    ''' <summary>
    ''' Seven recognition grammars are declared together, and each is Nothing until assigned.
    ''' </summary>
    Private Letters, Numbers, PhonAlph, NoAlts, Full, ICAOS, Comms As System.Speech.Recognition.Grammar
    ''' <summary>
    ''' Both flags start as False.
    ''' </summary>
    Private firstTime, currentlySpeaking As Boolean
#End Region

End Class
