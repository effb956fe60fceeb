''' <summary>
''' dlgNumPad input types of the main window's altimeter setting: Altimeter for inches of mercury
''' (29.92; the caller puts the point in after two digits), Altimeter29 for millibars (1013.25).
''' Neither matches one of AddByte's cases, so digits are appended freely.
''' </summary>
Public NotInheritable Class NumericPadInputType
    Public Const Altimeter As String = "ALTIMETER"
    Public Const Altimeter29 As String = "ALTIMETER29"
End Class
