Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnXPDRModeButtonClr As System.Windows.Forms.Button
    Friend WithEvents Label100 As System.Windows.Forms.Label
    Friend WithEvents GroupBox67 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSpchAsstHotKey As System.Windows.Forms.Label
    Friend WithEvents btnSetSpeechAsstHotKey As System.Windows.Forms.Button
    Friend WithEvents chkSpchAsstHotKeyEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents Label98 As System.Windows.Forms.Label
    Friend WithEvents btnClearSpeechAsstHotKey As System.Windows.Forms.Button
    Friend WithEvents GroupBox68 As System.Windows.Forms.GroupBox
    Friend WithEvents chkConversationTextFileEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents btnConversationTextFilePath As System.Windows.Forms.Button
    Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents chkEliminateProgramClosingWarning As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox70 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSpeechOutputHotKey As System.Windows.Forms.Label
    Friend WithEvents btnSetSpeechOutputHotKey As System.Windows.Forms.Button
    Friend WithEvents chkSpeechOutputHotKeyEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents Label99 As System.Windows.Forms.Label
    Friend WithEvents btnSpeechOutputHotKeyClear As System.Windows.Forms.Button
    Friend WithEvents GroupBox71 As System.Windows.Forms.GroupBox
    Friend WithEvents lblTERPSPDFFileFolderPath As System.Windows.Forms.Label
    Friend WithEvents btnTERPSPDFFileFolderPath As System.Windows.Forms.Button
    Friend WithEvents chkMatchSIMRwy As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisableAutoDisconnect As System.Windows.Forms.CheckBox
    Friend WithEvents chkIgnoreAirwayAltitudeRestrictions As System.Windows.Forms.CheckBox
    Friend WithEvents chkInfoActsAsTower As System.Windows.Forms.CheckBox
    Friend WithEvents Label101 As System.Windows.Forms.Label
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents numMinChatterPause As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkForceSTARAssignment As System.Windows.Forms.CheckBox
    Friend WithEvents btnTestArrival As System.Windows.Forms.Button
    Friend WithEvents chkUseRandomVoices As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox72 As System.Windows.Forms.GroupBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents btnTestRandomVoice As System.Windows.Forms.Button
    Friend WithEvents cbRandomVoiceNames As System.Windows.Forms.ComboBox
    Friend WithEvents Label102 As System.Windows.Forms.Label
    Friend WithEvents btnDeleteRandomVoice As System.Windows.Forms.Button
    Friend WithEvents btnAddRandomVoice As System.Windows.Forms.Button
    Friend WithEvents btnEditRandomVoice As System.Windows.Forms.Button
    Friend WithEvents bsATCRandomVoices As System.Windows.Forms.BindingSource
    Friend WithEvents Label103 As System.Windows.Forms.Label
    Friend WithEvents Label104 As System.Windows.Forms.Label
    Friend WithEvents chkDisplayRandomVoiceAssignments As System.Windows.Forms.CheckBox
End Class
