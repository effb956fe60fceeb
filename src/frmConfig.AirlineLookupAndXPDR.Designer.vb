Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnClearVoiceATCCtr1 As System.Windows.Forms.Button
    Friend WithEvents btnClearVoiceDeparture As System.Windows.Forms.Button
    Friend WithEvents btnClearVoiceDepTwr As System.Windows.Forms.Button
    Friend WithEvents btnClearVoiceDepartureGnd As System.Windows.Forms.Button
    Friend WithEvents btnClearClrDel As System.Windows.Forms.Button
    Friend WithEvents btnClearVoicePilot As System.Windows.Forms.Button
    Friend WithEvents btnClearVoiceATIS As System.Windows.Forms.Button
    Friend WithEvents gbAirlineLookup As System.Windows.Forms.GroupBox
    Friend WithEvents chklistAirlineSelect As System.Windows.Forms.CheckedListBox
    Friend WithEvents txtAirlineCode As System.Windows.Forms.TextBox
    Friend WithEvents Label90 As System.Windows.Forms.Label
    Friend WithEvents Label91 As System.Windows.Forms.Label
    Friend WithEvents txtMaxNearbyWeatherDistance As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox61 As System.Windows.Forms.GroupBox
    Friend WithEvents Label95 As System.Windows.Forms.Label
    Friend WithEvents Label94 As System.Windows.Forms.Label
    Friend WithEvents numMaxTailwind As System.Windows.Forms.NumericUpDown
    Friend WithEvents numMaxCrosswind As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox62 As System.Windows.Forms.GroupBox
    Friend WithEvents rbCST_Military As System.Windows.Forms.RadioButton
    Friend WithEvents rbCST_Airline As System.Windows.Forms.RadioButton
    Friend WithEvents rbCST_GA As System.Windows.Forms.RadioButton
    Friend WithEvents chkSilenceConnectTone As System.Windows.Forms.CheckBox
    Friend WithEvents chkPTTHotKeyEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents chkMiniHotKeyEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents Label50 As Label
    Friend WithEvents numFrequencyChangeTime As NumericUpDown
    Friend WithEvents GroupBox63 As GroupBox
    Friend WithEvents chkHideLicenseInfo As CheckBox
    Friend WithEvents GroupBox64 As GroupBox
    Friend WithEvents GroupBox65 As GroupBox
    Friend WithEvents LblXPDRHotKey As Label
    Friend WithEvents btnXPDRModeKeySet As Button
    Friend WithEvents chkXPDRModeKeyEnabled As CheckBox
    Friend WithEvents Label96 As Label
    Friend WithEvents btnXPDRModeKeyClr As Button
    Friend WithEvents GroupBox66 As GroupBox
    Friend WithEvents Label97 As Label
    Friend WithEvents lblXPDRJoystickDeviceName As Label
    Friend WithEvents lblXPDRButtonNumber As Label
    Friend WithEvents btnXPDRModeButtonSet As Button
    Friend WithEvents chkXPDRModeButtonEnabled As CheckBox
End Class
