' Extends Airport with runway facts that are cached once computed, runway and taxi-path lookups by
' name or distance, and gate-choosing helpers. Most gate pickers build a candidate list by type,
' airline or availability and then pick one entry at random. A gate counts as available when no
' entry in gTrafficGround has a GateName equal to that gate's Name. When no candidate exists, the
' pickers return Nothing.
Imports System.IO.Path
Imports System.Data.Entity
Imports Equin.ApplicationFramework
' ReSharper disable VirtualMemberCallInConstructor
' ReSharper disable LocalizableElement

Partial Public Class Airport

    Private _LongestRunwayLengthFt As Integer
    Public ReadOnly Property LongestRunwayLengthFt As Integer
        Get
            ' Zero doubles as the "not yet computed" marker. A runway whose length really is 0, or
            ' a missing longest runway, is looked up again on every read. Once a value is stored,
            ' later changes to Runways do not update it.
            If _LongestRunwayLengthFt = 0 Then
                If LongestRunway IsNot Nothing Then _LongestRunwayLengthFt = LongestRunway.LengthFt
            End If
            Return _LongestRunwayLengthFt
        End Get
    End Property

    Private _LongestRunwayHeading As Integer
    Public ReadOnly Property LongestRunwayHeading As Integer
        Get
            ' A heading of 0 is also treated as uncached, so it is looked up again on each read.
            If _LongestRunwayHeading = 0 Then
                If LongestRunway IsNot Nothing Then _LongestRunwayHeading = LongestRunway.Heading
            End If
            Return _LongestRunwayHeading
        End Get
    End Property

    Private _LongestRunway As Runway
    Public ReadOnly Property LongestRunway As Runway
        Get
            If _LongestRunway Is Nothing Then
                ' Picks the active runway with the greatest LengthFt. If there are no active
                ' runways the field stays Nothing, so the next read runs the query again.
                If Runways IsNot Nothing Then _LongestRunway = (From l In Runways Where l.Active Order By l.LengthFt Descending Select l).FirstOrDefault
            End If
            Return _LongestRunway
        End Get
    End Property

#Region "Functions"

    Function GetRunway(ByVal RunwayName As String) As Runway
        ' Returns early so that a null name never reaches the ToUpper comparison below.
        If String.IsNullOrEmpty(RunwayName) Then
            Return Nothing
        End If

        ' Names are compared upper-cased, so "09l" finds runway "09L"; procedures name runways with
        ' the "RW" prefix ("RW09L"), which finds it too.
        Dim tmp = (From r In Runways Where r.Name.ToUpper = RunwayName.ToUpper OrElse "RW" & r.Name.ToUpper = RunwayName.ToUpper Select r).FirstOrDefault()

        Return tmp

    End Function

    ''' <summary>
    ''' Find Nearest runway to a location
    ''' </summary>
    ''' <param name="Pos">the location to find nearest runway to</param>
    ''' <returns>Runway type.</returns>
    Public Function GetNearestRunway(ByVal Pos As GeoPoint) As Runway
        ' Inactive runways are skipped. Returns Nothing when there is no active runway.
        Return (From r In Runways Where r.Active Order By r.DistanceTo(Pos)).FirstOrDefault

    End Function

    Public Function GetNearbyRunways(ByVal Pos As GeoPoint) As List(Of Runway)
        ' Uses the same active-only filter as GetNearestRunway but keeps every match, nearest
        ' first.
        Return (From r In Runways Where r.Active Order By r.DistanceTo(Pos)).ToList
    End Function

    ''' <summary>
    ''' Returns the nearest runway (one end or other)
    ''' </summary>
    ''' <param name="Pos"></param>
    ''' <returns></returns>
    Public Function GetNearestRunwayEdge(ByVal Pos As GeoPoint) As Runway
        ' Unlike the methods above, this list includes inactive runways.
        Dim tList = (From r In Runways Order By r.DistanceTo(Pos)).ToList
        ' Only the first runway that has an OppositeRunway decides the result; runways without one
        ' are skipped. For example, if the nearest runway 09 is 200 away and its opposite 27 is
        ' 1800 away, 09 is returned. On equal distances the opposite end wins. Returns Nothing if
        ' no runway has an opposite.
        For Each l In tList
            If l.OppositeRunway IsNot Nothing Then
                If l.DistanceTo(Pos) < l.OppositeRunway.DistanceTo(Pos) Then
                    Return l
                End If
                Return l.OppositeRunway
            End If
        Next
        Return Nothing

    End Function

    Public Function GetNearestRunwayTaxiPath(ByVal Pos As GeoPoint) As TaxiPath
        ' Only runway-exit taxi paths are ranked, by the distance of their Position to Pos.
        Return (From tp In TaxiPaths Where tp.IsRunwayExit Select tp).ToList.
            OrderBy(Function(t) t.Position.DistanceTo(Pos)).FirstOrDefault
    End Function


    ''' <summary>
    ''' returns the airport lat lon property
    ''' </summary>
    ''' <returns></returns>
    Private _GmapPointLatLng As Object
    Public ReadOnly Property PositionLatLon As GMap.NET.PointLatLng
        Get
            ' The cache is typed Object so that Nothing can mean "not built yet". If Position is
            ' missing, the getter returns without caching, so a later read tries again.
            If _GmapPointLatLng Is Nothing Then
                If Me.Position Is Nothing Then Return Nothing
                _GmapPointLatLng = New GMap.NET.PointLatLng(Me.Position.Latitude, Me.Position.Longitude)
            End If
            Return _GmapPointLatLng
        End Get
    End Property



#End Region

#Region "Collections"

    Public ReadOnly Property GateListView() As BindingListView(Of Gate)
        Get
            Dim tList As List(Of Gate)
            ' When BaseApt is set, its gates are listed instead of this airport's own Gates. A new
            ' view is built on every read, so edits to the view are not kept across reads.
            If BaseApt IsNot Nothing Then
                tList = (From g In BaseApt.Gates Order By g.Name).ToList
            Else
                tList = (From g In Gates Order By g.Name).ToList
            End If

            Return New BindingListView(Of Gate)(tList)
        End Get
    End Property

    Public ReadOnly Property AssignedAirlines As List(Of Airline)
        Get
            Dim tList As New List(Of Airline)
            ' Flattens the airline lists of all gates. Distinct then removes repeats using
            ' Airline's equality.
            Dim tArr = From g In GateList Select GateAirlines = g.AssignedAirlines
            For Each l In tArr
                tList.AddRange(l)
            Next
            Return tList.Distinct.ToList
        End Get
    End Property

    Public ReadOnly Property AssignedAirlineCodes As List(Of String)
        Get
            Dim tList As New List(Of String)
            ' String codes are de-duplicated by exact, case-sensitive comparison.
            Dim tArr = From g In GateList Select g.AssignedAirlinesCodes
            For Each l In tArr
                tList.AddRange(l)
            Next
            Return tList.Distinct.ToList
        End Get
    End Property


    Public ReadOnly Property GateOfType(ByVal GateType As String) As Gate
        Get
            Dim tStr As String = GateType
            Dim tGate As Gate = Nothing

            ' Chooses uniformly among all gates of the type, whether or not they are occupied.
            Dim tList = GatesOfType(tStr)
            If tList IsNot Nothing Then
                If tList.Count > 0 Then
                    Dim r As New Random()
                    Dim tIndex As Integer = r.Next(0, tList.Count)
                    tGate = tList(tIndex)
                End If
            End If

            Return tGate

        End Get
    End Property

    Public ReadOnly Property AvailableAirlineGateOfType(ByVal AirlineCode As String, ByVal GateType As String) As Gate
        Get
            Dim tGate As Gate = Nothing
            ' Filters out occupied gates before the random pick, unlike AirlineGateOfType below.
            Dim tList = AvailableAirlineGatesOfType(AirlineCode, GateType)
            If tList IsNot Nothing Then
                If tList.Count > 0 Then
                    Dim r As New Random()
                    Dim tIndex As Integer = r.Next(0, tList.Count)
                    tGate = tList(tIndex)
                End If
            End If
            Return tGate
        End Get
    End Property

    Public ReadOnly Property AirlineGateOfType(ByVal AirlineCode As String, ByVal GateType As String) As Gate
        Get
            Dim tGate As Gate = Nothing
            ' Draws from all of the airline's gates of the type, including occupied ones.
            Dim tList = AirlineGatesOfType(AirlineCode, GateType)
            If tList IsNot Nothing Then
                If tList.Count > 0 Then
                    Dim r As New Random()
                    Dim tIndex As Integer = r.Next(0, tList.Count)
                    tGate = tList(tIndex)
                End If
            End If
            Return tGate
        End Get
    End Property

    Public Function FindGate(GateName As String) As Gate
        ' The match is exact and case-sensitive; the first gate with that name wins.
        Return (From g In GateList Where g.Name = GateName Select g).FirstOrDefault
    End Function


    Public Function AvailableGates() As List(Of Gate)
        ' The Exists check runs once per gate, so the cost grows with gates times ground traffic.
        ' When there is no ground traffic, every gate counts as available.
        If gTrafficGround.Count > 0 Then Return GateList.Where(Function(g) Not gTrafficGround.Exists(Function(l) l.GateName IsNot Nothing AndAlso l.GateName = g.Name)).Select(Function(rt) rt).ToList

        Return GateList


    End Function

    Public ReadOnly Property AvailableGateOfType(ByVal GateType As String) As Gate
        Get
            Dim tGate As Gate = Nothing
            Dim tList = AvailableGatesOfType(GateType)
            If tList IsNot Nothing Then
                If tList.Count > 0 Then
                    ' Narrows the choice to the 15 gates with the lowest Priority before the
                    ' random pick. For example, with 40 free gates, one of the 15 lowest-priority
                    ' ones is chosen.
                    tList = (From l In tList Order By l.Priority).Select(Function(g) g).Take(15).ToList
                    Dim r As New Random()
                    Dim tIndex As Integer = r.Next(0, tList.Count)
                    tGate = tList(tIndex)
                End If
            End If

            Return tGate

        End Get
    End Property

    Public Function AvailableGatesOfType(TypeStr As String) As List(Of Gate)
        ' Applies the same occupancy filter as AvailableGates, but to gates of one type.
        If gTrafficGround.Count > 0 Then Return GatesOfType(TypeStr).Where(Function(g) Not gTrafficGround.Exists(Function(l) l.GateName IsNot Nothing AndAlso l.GateName = g.Name)).Select(Function(rt) rt).ToList

        Return GatesOfType(TypeStr)


    End Function

#Disable Warning BC0004 ' Shared member or constant found.
    Public Function AvailableAirlineGates(ByVal AirlineCode As String) As List(Of Gate)
        ' Applies the same occupancy filter to the airline's gates.
        If gTrafficGround.Count > 0 Then Return AirlineGates(AirlineCode).Where(Function(g) Not gTrafficGround.Exists(Function(l) l.GateName IsNot Nothing AndAlso l.GateName = g.Name)).Select(Function(rt) rt).ToList

        Return AirlineGates(AirlineCode)

    End Function
#Enable Warning BC0004 ' Shared member or constant found.


#Disable Warning BC0004 ' Shared member or constant found.
    Public ReadOnly Property AvailableAirlineGate(ByVal AirlineCode As String) As Gate
        Get
            Dim tGate As Gate = Nothing

            ' Fallback order: first up to 15 free gates of the airline, taken in the order
            ' returned rather than by priority. If none, free medium gates that have no assigned
            ' airlines, lowest Priority first. If still none, any free medium gate. ToList never
            ' yields Nothing, so only the Count checks matter.
            Dim tList = AvailableAirlineGates(AirlineCode).Take(15).ToList
            If tList Is Nothing OrElse tList.Count = 0 Then
                tList = (From g In AvailableGatesOfType(GetGateType(GroundTypeCode.Medium)) Order By g.Priority Where g.AssignedAirlines.Count = 0 Select g).Take(15).ToList()
            End If
            If tList Is Nothing OrElse tList.Count = 0 Then
                tList = (From g In AvailableGatesOfType(GetGateType(GroundTypeCode.Medium)) Order By g.Priority Select g).Take(15).ToList()
            End If
            If tList IsNot Nothing Then
                If tList.Count > 0 Then
                    Dim r As New Random()
                    Dim tIndex As Integer = r.Next(0, tList.Count)
                    tGate = tList(tIndex)
                End If
            End If

            Return tGate
        End Get
    End Property
#Enable Warning BC0004 ' Shared member or constant found.


#End Region

End Class
