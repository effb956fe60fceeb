''' <summary>
''' The settings keys under which the call sign is kept: the same keys frmConfig's Save Call Sign
''' button writes (btnSaveCallSign_Click), so that CallSign.Load reads back what was saved.
''' </summary>
Public NotInheritable Class CallSignSettingKey
    Public Const CallSignType As String = "ATCCALLSIGN"
    Public Const IsHeavy As String = "ATCHEAVY"
    Public Const Call_Sign As String = "ATCCOMPANY"
    Public Const FlightTailNumber As String = "ATCNUMBER"
    Public Const AirlineCode As String = "AIRLINECODE"
End Class
