Partial Class frmAutoPilot
    Inherits System.Windows.Forms.Form

    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents dispHeading As BtnRoundCorner
    Friend WithEvents dispCourse As BtnRoundCorner
    Friend WithEvents TableLayoutPanel7 As TableLayoutPanel
    Friend WithEvents btnCourseValueDn As BtnRoundCorner
    Friend WithEvents btnCourseSetToCurrent As BtnRoundCorner
    Friend WithEvents btnCourseValueUp As BtnRoundCorner
    Friend WithEvents dispIAS As BtnRoundCorner
    Friend WithEvents dispAltitude As BtnRoundCorner
    Friend WithEvents dispVS As BtnRoundCorner
    Friend WithEvents TableLayoutPanel6 As TableLayoutPanel
    Friend WithEvents btnHeadingSetToCurrent As BtnRoundCorner
    Friend WithEvents btnHeadingValueDn As BtnRoundCorner
    Friend WithEvents btnHeadingValueUp As BtnRoundCorner
    Friend WithEvents TableLayoutPanel8 As TableLayoutPanel
    Friend WithEvents btnIASSetToCurrent As BtnRoundCorner
    Friend WithEvents btnIASValueDn As BtnRoundCorner
    Friend WithEvents btnIASValueUp As BtnRoundCorner
    Friend WithEvents TableLayoutPanel9 As TableLayoutPanel
    Friend WithEvents btnAltitudeSetToCurrent As BtnRoundCorner
    Friend WithEvents btnAltitudeValueDn As BtnRoundCorner
    Friend WithEvents btnAltitudeValueUp As BtnRoundCorner
    Friend WithEvents TableLayoutPanel10 As TableLayoutPanel
    Friend WithEvents btnVSSetToCurrent As BtnRoundCorner
    Friend WithEvents btnVSValueDn As BtnRoundCorner
    Friend WithEvents btnVSValueUp As BtnRoundCorner
    Friend WithEvents TableLayoutPanel11 As TableLayoutPanel
    Friend WithEvents btnFltDir As BtnRoundCorner
    Friend WithEvents btnAutopilotEngaged As BtnRoundCorner
    Friend WithEvents btnHeadingEngaged As BtnRoundCorner
    Friend WithEvents btnIASEngaged As BtnRoundCorner
    Friend WithEvents btnNavEngaged As BtnRoundCorner
    Friend WithEvents btnApproachEngaged As BtnRoundCorner
    Friend WithEvents btnAltitudeEngaged As BtnRoundCorner
    Friend WithEvents btnVSEngaged As BtnRoundCorner
    Friend WithEvents bsRadioStack As BindingSource
    Friend WithEvents btnVNAV As BtnRoundCorner
End Class
