Imports System.Globalization
Imports System.Xml.Serialization

''' <summary>
''' Run-time members of TaxiPoint (not stored, so the database model is unchanged).
''' </summary>
Partial Public Class TaxiPoint

    ''' <summary>
    ''' The hold designations of the point, such as "09-LH 27-RH " (read by Airport.GetHoldPts).
    ''' Kept in memory only.
    ''' </summary>
    <XmlIgnore()>
    Public Property Runways As String

    ''' <summary>
    ''' The longitude, as the X coordinate of the point.
    ''' </summary>
    <XmlIgnore()>
    Public ReadOnly Property X As Double
        Get
            If Position Is Nothing OrElse Position.Longitude Is Nothing Then Return 0
            Return Position.Longitude
        End Get
    End Property

    ''' <summary>
    ''' The latitude, as the Y coordinate of the point.
    ''' </summary>
    <XmlIgnore()>
    Public ReadOnly Property Y As Double
        Get
            If Position Is Nothing OrElse Position.Latitude Is Nothing Then Return 0
            Return Position.Latitude
        End Get
    End Property

    ''' <summary>
    ''' Builds a parking point from a scenery XML line split at each closing quote and space, as
    ''' in { "&lt;TaxiwayParking index=""3", "lat=""47.45", "lon=""-122.30", "heading=""90", "radius=""18",
    ''' "type=""GATE_MEDIUM", "name=""GATE", "number=""12" ... }. Unknown keys are ignored.
    ''' </summary>
    Public Shared Function ConvertStringArrayToTaxiPoint(parts As String(), apt As Airport) As TaxiPoint
        Dim tp As New TaxiPoint With {.Airport = apt, .Type = TaxiPointType.Parking, .Reverse = False}
        If apt IsNot Nothing Then tp.Airport_Id = apt.Id
        Dim name As String = ""
        Dim number As String = ""
        For Each part As String In parts
            Dim eq As Integer = part.IndexOf("="c)
            If eq < 0 Then Continue For
            Dim key As String = part.Substring(0, eq).Trim
            ' The first piece still carries the element name ("<TaxiwayParking index").
            If key.Contains(" ") Then key = key.Substring(key.LastIndexOf(" "c) + 1)
            Dim value As String = part.Substring(eq + 1).Trim.TrimEnd("/"c, ">"c).Trim.Trim(""""c)
            Dim num As Double
            Dim isNum As Boolean = Double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, num)
            Select Case key.ToLower
                Case "index"
                    If isNum Then tp.TempID = CInt(num)
                Case "lat"
                    If isNum Then tp.Position.Latitude = num
                Case "lon"
                    If isNum Then tp.Position.Longitude = num
                Case "heading"
                    If isNum Then tp.Heading = CSng(num)
                Case "radius"
                    If isNum Then tp.Radius = CSng(num)
                Case "name"
                    name = value
                Case "number"
                    number = value
                Case "pushback"
                    Select Case value.ToUpper
                        Case "LEFT" : tp.PushbackType = Global.P2A2021.PushbackType.Left
                        Case "RIGHT" : tp.PushbackType = Global.P2A2021.PushbackType.Right
                        Case "BOTH" : tp.PushbackType = Global.P2A2021.PushbackType.Both
                        Case Else : tp.PushbackType = Global.P2A2021.PushbackType.None
                    End Select
                Case "type"
                    tp.ParkType = ParkingTypeFromSceneryName(value)
            End Select
        Next
        tp.Name = (name & " " & number).Trim
        Return tp
    End Function

    ''' <summary>
    ''' Scenery parking type names (GATE_SMALL, RAMP_GA_LARGE, RAMP_MIL_COMBAT, DOCK_GA …) match the
    ''' ParkingAreaType names apart from letter case.
    ''' </summary>
    Private Shared Function ParkingTypeFromSceneryName(value As String) As ParkingAreaType?
        If String.IsNullOrEmpty(value) Then Return Nothing
        Dim v As String = value.Trim.ToUpper
        Dim result As ParkingAreaType
        If [Enum].TryParse(v, True, result) Then Return result
        Return ParkingAreaType.Unknown
    End Function

End Class
