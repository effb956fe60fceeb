Partial Public Class frmAutoPilot

    ' True while a display is bound to the radio stack (showing its full value); the first step
    ' press unbinds it and clears the flag, the button's MouseUp commits and binds it again.
    Private gbolHeadingDisplayIsWholeNumber As Boolean = True
    Private gbolAltitudeDisplayIsWholeNumber As Boolean = True
    Private gbolIASDisplayIsWholeNumber As Boolean = True
    Private gbolVSDisplayIsWholeNumber As Boolean = True
    Private gbolCourseDisplayIsWholeNumber As Boolean = True

End Class
