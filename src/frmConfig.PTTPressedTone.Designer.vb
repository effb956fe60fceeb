Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnSetPlayChatterHotKey As System.Windows.Forms.Button
    Friend WithEvents chkPlayChatterHotKeyEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents Label107 As System.Windows.Forms.Label
    Friend WithEvents btnClearPlayChatterHotKey As System.Windows.Forms.Button
    Friend WithEvents GroupBox78 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents numPTTPressedToneVolume As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnPTTPressedToneTest As System.Windows.Forms.Button
    Friend WithEvents comboPTTPressedTone As System.Windows.Forms.ComboBox
    Friend WithEvents Label114 As System.Windows.Forms.Label
    Friend WithEvents chkPTTPressedTone As System.Windows.Forms.CheckBox
    Friend WithEvents Label116 As System.Windows.Forms.Label
    Friend WithEvents numChatterVolume As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnSetAllRandomVolumes As System.Windows.Forms.Button
    Friend WithEvents Label117 As System.Windows.Forms.Label
    Friend WithEvents numAllRandomVolumes As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox79 As System.Windows.Forms.GroupBox
    Friend WithEvents chkPronounceWhinds As System.Windows.Forms.CheckBox
    Friend WithEvents numWxRefreshTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkOnlyDisplayAIRACDataAirports As System.Windows.Forms.CheckBox
    Friend WithEvents numMinLandingRwyLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents numMinTakeoffRwyLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label118 As System.Windows.Forms.Label
    Friend WithEvents Label119 As System.Windows.Forms.Label
    Friend WithEvents Label120 As System.Windows.Forms.Label
    Friend WithEvents numGoAroundDistance As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label121 As System.Windows.Forms.Label
    Friend WithEvents txtClimbDescentWarningInterval As System.Windows.Forms.TextBox
    Friend WithEvents Label122 As System.Windows.Forms.Label
    Friend WithEvents lblConversationTextFilePath As System.Windows.Forms.Label
    Friend WithEvents chkConversationFileNewOnStartup As System.Windows.Forms.CheckBox
    Friend WithEvents chkIgnoreSIDAltitudeRestrictions As System.Windows.Forms.CheckBox
    Friend WithEvents chkCopilotChangesXPDR As System.Windows.Forms.CheckBox
    Friend WithEvents numExtendedFinalDist As System.Windows.Forms.NumericUpDown
    Friend WithEvents numVectorLegDist As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label123 As System.Windows.Forms.Label
    Friend WithEvents numOnFinalSeparationSecs As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkFSSActsAsTower As System.Windows.Forms.CheckBox
    Friend WithEvents chkStartOnMainScreen As System.Windows.Forms.CheckBox
    Friend WithEvents chkEasyClearanceReadback As System.Windows.Forms.CheckBox
    Friend WithEvents chkATCAssignsSquawkCodes As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
End Class
