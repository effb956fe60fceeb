Partial Public Class Controller
End Class
