' The field the other pieces of Controller set and read.
Partial Public Class Controller
    Public AirborneTrafficAlertsOn As Boolean
End Class
