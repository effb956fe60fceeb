Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnTowerAudioFile As Button
    Friend WithEvents btnDestTowerAudio As Button
    Friend WithEvents Label46 As Label
    Friend WithEvents txtFSSAudio As TextBox
    Friend WithEvents txtUnicomAudio As TextBox
    Friend WithEvents btnUnicomAudioFile As Button
    Friend WithEvents btnFSSAudioFile As Button
    Friend WithEvents btnClearClrDelivery As Button
    Friend WithEvents GroupBox22 As GroupBox
    Friend WithEvents GroupBox24 As GroupBox
    Friend WithEvents rbUseControllerFolders As RadioButton
    Friend WithEvents rbUseAirportChatterFolders As RadioButton
    Friend WithEvents rbUseCountryChatterFolders As RadioButton
    Friend WithEvents rbUseDesignatedChatterFiles As RadioButton
    Friend WithEvents chkPlayChatter As CheckBox
    Friend WithEvents numMaxChatterPause As NumericUpDown
    Friend WithEvents chkRandomizeChatterOrder As CheckBox
    Friend WithEvents btnRootATCChatterFolder As Button
    Friend WithEvents txtRootATCChatterFolder As TextBox
    Friend WithEvents btnClearRootFolder As Button
    Friend WithEvents Label8 As Label
    Friend WithEvents tabVoices As TabPage
    Friend WithEvents GroupBox12 As GroupBox
    Friend WithEvents btnRadioTest As Button
    Friend WithEvents GroupBox58 As GroupBox
    Friend WithEvents btnTstFSS As Button
    Friend WithEvents cbFSSVoices As ComboBox
    Friend WithEvents numSpeedFSS As NumericUpDown
    Friend WithEvents Label62 As Label
    Friend WithEvents GroupBox57 As GroupBox
    Friend WithEvents btnTstUnicom As Button
    Friend WithEvents cbUnicomVoices As ComboBox
    Friend WithEvents Label53 As Label
    Friend WithEvents numSpeedUnicom As NumericUpDown
    Friend WithEvents GroupBox56 As GroupBox
    Friend WithEvents cbDestTowerVoice As ComboBox
    Friend WithEvents Label78 As Label
    Friend WithEvents numSpeedDestTower As NumericUpDown
    Friend WithEvents btnTestDestTower As Button
    Friend WithEvents GroupBox55 As GroupBox
    Friend WithEvents cbDestGroundVoice As ComboBox
    Friend WithEvents Label29 As Label
    Friend WithEvents btnTestDestGround As Button
End Class
