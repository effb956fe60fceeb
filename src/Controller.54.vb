' Moved from Controller.24.vb, which stays out of the build (it reads a holder of hidden constants,
' ResourceStringsEng): the field the other pieces of Controller set and read.
Partial Public Class Controller
    Public AirborneTrafficAlertsOn As Boolean
End Class
