''' <summary>
''' Event data holding a frequency's previous and new values and the FreqType kind that changed.
''' </summary>
Public Class FreqChangedEventArgs
    Inherits EventArgs
    Public Sub New(OldFrq As Single, NewFrq As Single, Type As FreqType)
        OldFreq = OldFrq
        NewFreq = NewFrq
        Me.Type = Type
    End Sub
    Public Property OldFreq As Single
    Public Property NewFreq As Single
    Public Property Type As FreqType
End Class
