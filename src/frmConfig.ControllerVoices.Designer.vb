Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents numSpeedDestGround As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox54 As System.Windows.Forms.GroupBox
    Friend WithEvents btnTstApproach As System.Windows.Forms.Button
    Friend WithEvents cbApproachVoice As System.Windows.Forms.ComboBox
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents numSpeedApproach As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox53 As System.Windows.Forms.GroupBox
    Friend WithEvents cbATCCenter4Voice As System.Windows.Forms.ComboBox
    Friend WithEvents btnTstATCCtr4 As System.Windows.Forms.Button
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents numSpeedATCCtr4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox52 As System.Windows.Forms.GroupBox
    Friend WithEvents cbATCCenter3Voice As System.Windows.Forms.ComboBox
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents btnTstATCCtr3 As System.Windows.Forms.Button
    Friend WithEvents numSpeedATCCtr3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox51 As System.Windows.Forms.GroupBox
    Friend WithEvents cbATCCenter2Voice As System.Windows.Forms.ComboBox
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents numSpeedATCCtr2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnTstATCCtr2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox50 As System.Windows.Forms.GroupBox
    Friend WithEvents cbATCCenter1Voice As System.Windows.Forms.ComboBox
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents numSpeedATCCtr1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnTstATCCtr1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox49 As System.Windows.Forms.GroupBox
    Friend WithEvents numSpeedDeparture As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnTstDeparture As System.Windows.Forms.Button
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents cbDepartureVoice As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox48 As System.Windows.Forms.GroupBox
    Friend WithEvents cbTowerVoice As System.Windows.Forms.ComboBox
    Friend WithEvents btnTstTower As System.Windows.Forms.Button
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents numSpeedTower As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox47 As System.Windows.Forms.GroupBox
    Friend WithEvents cbGroundVoice As System.Windows.Forms.ComboBox
    Friend WithEvents numSpeedGround As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents btnTstGround As System.Windows.Forms.Button
    Friend WithEvents GroupBox46 As System.Windows.Forms.GroupBox
    Friend WithEvents cbClearanceDeliveryVoices As System.Windows.Forms.ComboBox
End Class
