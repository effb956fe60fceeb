Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents numDepVol As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents numTwrVol As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents numGndVol As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents numClrDelVol As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents numPilotVol As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents numATISVol As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents chkDestinationOnlyTaxiReadbacks As System.Windows.Forms.CheckBox
    Friend WithEvents chkRandomizeSIDSTARs As System.Windows.Forms.CheckBox
    Friend WithEvents btnSetMinKey As System.Windows.Forms.Button
    Friend WithEvents chkMinimizeToTaskBar As System.Windows.Forms.CheckBox
    Friend WithEvents tabBtns As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox59 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox60 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSetMinJoystick As System.Windows.Forms.Button
    Friend WithEvents lblMinJoyBtnNum As System.Windows.Forms.Label
    Friend WithEvents lblMinJoyName As System.Windows.Forms.Label
    Friend WithEvents Label92 As System.Windows.Forms.Label
    Friend WithEvents Label93 As System.Windows.Forms.Label
    Friend WithEvents chkMiniBtnToTaskbar As System.Windows.Forms.CheckBox
    Friend WithEvents btnClearMiniJoystick As System.Windows.Forms.Button
    Friend WithEvents btnClearPTTJoystick As System.Windows.Forms.Button
    Friend WithEvents chkMiniJoystickBtnEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents chkPTTJoystickBtnEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents chkIgnoreAIRACGateInfo As System.Windows.Forms.CheckBox
    Friend WithEvents chkIgnoreBatterySwitch As System.Windows.Forms.CheckBox
    Friend WithEvents chkIgnoreBearingBasedAltitudes As System.Windows.Forms.CheckBox
    Friend WithEvents btnClearVoiceFSS As System.Windows.Forms.Button
    Friend WithEvents btnClearVoiceUnicom As System.Windows.Forms.Button
    Friend WithEvents btnClearVoiceDestTwr As System.Windows.Forms.Button
    Friend WithEvents btnClearVoiceDestGnd As System.Windows.Forms.Button
    Friend WithEvents btnClearVoiceApproach As System.Windows.Forms.Button
    Friend WithEvents btnClearVoiceATCCtr4 As System.Windows.Forms.Button
    Friend WithEvents btnClearVoiceATCCtr3 As System.Windows.Forms.Button
    Friend WithEvents btnClearVoiceATCCtr2 As System.Windows.Forms.Button
End Class
