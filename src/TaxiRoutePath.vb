''' <summary>
''' One step of a taxi route, turning from FromPath onto ToPath at TurnPt.
''' </summary>
Public Class TaxiRoutePath
    ''' <summary>
    ''' true if this crossing contains a hold
    ''' </summary>
    Public Property containsHold As Boolean
    Public Property FromPath As TaxiPath
    Public Property ToPath As TaxiPath
    ''' <summary>
    ''' location where the turn occurs
    ''' </summary>
    Public Property TurnPt As TaxiPoint

End Class
