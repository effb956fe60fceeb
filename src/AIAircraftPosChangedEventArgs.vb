' Holds one simAIAcft, which the constructor assigns to the publicly settable AIAcft property.
Imports System.Drawing.Drawing2D
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports P2ACore

Public Class AIAircraftPosChangedEventArgs

    Public Sub New(Acft As simAIAcft)
        AIAcft = Acft
    End Sub

    Public Property AIAcft As simAIAcft

End Class
