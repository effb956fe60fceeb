''' <summary>
''' Event data carrying the Button whose click raised the event.
''' </summary>
Public Class ButtonClickedEventArgs
    Inherits EventArgs
    Public Property Btn() As System.Windows.Forms.Button

    Public Sub New(ByVal Btn As Button)
        Me.Btn = Btn
    End Sub

End Class
