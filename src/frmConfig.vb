' Designer-generated partial form class that holds references to an AppSettings instance and three
' other forms, and declares two events that hand subscribers either a pair of Keys values or a
' Boolean.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmConfig
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnRefreshSpeechOutputDevices As Button

    Private _AppSettings As AppSettings
    Private _JoystickButtonSetForm As frmJoystickButtonSet
    Private _HotKeySetForm As frmHotKeySet
    Private _edtFreqForm As frmEditFreq

    ''' <summary>
    ''' Subscribers get the key code and its modifier keys as two separate Keys arguments, not one
    ''' combined value.
    ''' </summary>
    Public Delegate Sub MiniKeyCodeChangedEventHandler(ByVal MiniKeyCode As System.Windows.Forms.Keys, ByVal MiniKeyMod As System.Windows.Forms.Keys)
    Public Delegate Sub ShowAssignedFreqChangedEventHandler(ByVal ShowFreq As Boolean)
    Public Event MiniKeyCodeChanged As MiniKeyCodeChangedEventHandler
    Public Event ShowAssignedFreqChanged As ShowAssignedFreqChangedEventHandler

    Private _syncContext As WindowsFormsSynchronizationContext
    Private _joys As List(Of String)
    Private _LicenseStatusChanged As Boolean
End Class
