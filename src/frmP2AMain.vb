' Declares the main form's controls, binding sources and background worker, plus private state
' that its other code works with: references to child forms, speech recognition and grammar
' objects, mouse position, original size, splitter distance and counters. WithEvents fields let
' handlers in the form's other code attach to these controls through Handles clauses. Fields with
' initializers are created during construction, before InitializeComponent runs. Dispose releases
' the designer component container and then defers to the base Form.
Imports System.ComponentModel
Imports System.Speech
Imports System.Speech.Synthesis

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmP2AMain
  Inherits System.Windows.Forms.Form

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  ''' <summary>
  ''' WithEvents means assigning a new instance to one of these fields moves every Handles-bound
  ''' event handler onto that instance and detaches it from the old one.
  ''' </summary>
  Friend WithEvents btnClearSpeechText As System.Windows.Forms.Button
  Friend WithEvents bsAcft As System.Windows.Forms.BindingSource
  Friend WithEvents bsRadioStack As System.Windows.Forms.BindingSource
  Friend WithEvents bsSimStatus As System.Windows.Forms.BindingSource
  Friend WithEvents bkgndLoadForm As ComponentModel.BackgroundWorker
    Friend WithEvents bsGPS As System.Windows.Forms.BindingSource
    Friend WithEvents bsATCFlt As System.Windows.Forms.BindingSource
    Friend WithEvents btnFPLImporter As System.Windows.Forms.Button
    Friend WithEvents btnSayIt As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents gbSpeechAssistant As System.Windows.Forms.GroupBox
    Friend WithEvents cbPhraseTypes As System.Windows.Forms.ComboBox
    Friend WithEvents bsPhrases As System.Windows.Forms.BindingSource
    Friend WithEvents splitSpeechAssistant As System.Windows.Forms.SplitContainer
    Friend WithEvents txtConversation As System.Windows.Forms.RichTextBox
    Friend WithEvents btnSayItHelp As System.Windows.Forms.Button
    Friend WithEvents splitBottom As System.Windows.Forms.SplitContainer
    Friend WithEvents lblAssignedFreqTitle As System.Windows.Forms.Label
    Friend WithEvents lblAssignedFreq As System.Windows.Forms.Label
    Friend WithEvents lblAssgnSTAR As System.Windows.Forms.Label
    Friend WithEvents lblAssgnSTARTitle As System.Windows.Forms.Label
    Friend WithEvents lblAssgnAPPRTitle As System.Windows.Forms.Label
    Friend WithEvents lblAssgnAPPR As System.Windows.Forms.Label
    Friend WithEvents btnPause As System.Windows.Forms.Button
    Friend WithEvents btnDBMnt As System.Windows.Forms.Button
    Friend WithEvents lbPhrases As System.Windows.Forms.ListBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnSayItShowPlus As System.Windows.Forms.Button
    Friend WithEvents btnSayItShow As System.Windows.Forms.Button
    Friend WithEvents btnCtlrMnt As System.Windows.Forms.Button
    Friend WithEvents cbPhraseNames As System.Windows.Forms.ComboBox
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnRecentPhrases As System.Windows.Forms.Button
    Friend WithEvents dispTimeToTOD As Btn2LineDisplay
    Friend WithEvents Btn2LineDisplay6 As Btn2LineDisplay
    Friend WithEvents btnBatteryPwr As System.Windows.Forms.Button
    Friend WithEvents btnAutoPilot As System.Windows.Forms.Button
    Friend WithEvents trackBarBrightness As System.Windows.Forms.TrackBar
    Friend WithEvents btnPlayChatter As System.Windows.Forms.Button

    ''' <summary>
    ''' Both flags start False and stay that way until the form's other code sets them.
    ''' </summary>
    Private m_FormIsLoaded As Boolean
    Private m_IsClosing As Boolean
    Private m_frmTERPs As frmTERPs
    ''' <summary>
    ''' Unlike the other child-form fields, this control and the two frequency forms below are built
    ''' as soon as the form is constructed, so they are never Nothing afterwards unless reassigned.
    ''' </summary>
    Private m_ucFltPln As ucFltPln = New ucFltPln()
    Private m_frmAutoPilot As frmAutoPilot
    Private m_frmXPNDR As frmXPNDR
    Private m_frmDirectTo As frmDirectTo
    Private m_frmAptInfo As frmAptInfo
    Private m_frmConfig As frmConfig
    Private m_frmComFreq As frmComFreq = New frmComFreq()
    Private m_frmNavFreq As frmNavFreq = New frmNavFreq()
    Private m_RecognitionEngine As System.Speech.Recognition.SpeechRecognitionEngine
    ''' <summary>
    ''' A WindowsFormsSynchronizationContext posts or sends delegates onto the UI thread that owns
    ''' the form's controls.
    ''' </summary>
    Private m_SyncContext As Windows.Forms.WindowsFormsSynchronizationContext
    Private m_Counter As Integer
    Private m_LastPosition As GeoPoint
    Private m_StringList As List(Of String) = New List(Of String)()
    Private m_ActiveUserControl As System.Windows.Forms.UserControl
    Private m_frmSpeechAssistant As frmSpeechAssistant
    Private m_objA As Object
    Private m_objB As Object
    ''' <summary>
    ''' Typed as Object, so it holds a boxed Integer 120, and any arithmetic or comparison with it
    ''' goes through late binding.
    ''' </summary>
    Private m_objInterval As Object = 120
    Private m_objD As Object
    Private m_MouseDownPoint As System.Drawing.Point
    Private m_FormLocation As System.Drawing.Point
    Private m_OriginalWidth As Integer
    Private m_OriginalHeight As Integer
    Private m_SplitterDistance As Integer
    ''' <summary>
    ''' Starts True, unlike the other Boolean flags, which default to False.
    ''' </summary>
    Private m_FirstTime As Boolean = True
    Private m_frmTaxiwayGateMnt As frmTaxiwayGateMnt
    Private m_frmFPLPaste As frmFPLPaste
    Private m_InteractionSubjects As List(Of modGlobalSpeech.ControllerInteractionSubject)
    Private m_ControllerType As ATCControllerType
    Private m_GrmrDataMgr As GrmrDataMgr = New GrmrDataMgr()
    Private m_SpeechInteractionType As SpeechInteractionType = SpeechInteractionType.None
    Private m_PhraseText As String
    Private m_PhraseSelected As Boolean
    Private m_ToolTip As System.Windows.Forms.ToolTip = New System.Windows.Forms.ToolTip()
    Private m_frmGrammarHelper As frmGrammarHelper
    Private m_AltitudeDisplay As modP2ADataGlobal.AltitudeDisplay
    Private m_SpeedDisplay As modP2ADataGlobal.SpeedDisplay
    ''' <summary>
    ''' Explicitly zero, which is the same as the Integer default.
    ''' </summary>
    Private m_BrightnessCount As Integer = 0

    ''' <summary>
    ''' Field initializers such as m_GrmrDataMgr and m_ToolTip run before this body, so they already
    ''' exist when InitializeComponent executes.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

  ''' <summary>
  ''' The debugger steps over this method instead of stopping inside it.
  ''' </summary>
  <System.Diagnostics.DebuggerNonUserCode()>
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      ' disposing is False when called from the finalizer; managed objects such as the container
      ' must not be touched then.
      If disposing Then
        ' components stays Nothing when the designer added no container-owned components, so this
        ' check avoids a NullReferenceException.
        If Not (components Is Nothing) Then
          components.Dispose()
        End If
      End If
    Finally
      ' In the Finally block so the base Form still releases its window handle and controls even
      ' if disposing the container throws.
      MyBase.Dispose(disposing)
    End Try
  End Sub

End Class
