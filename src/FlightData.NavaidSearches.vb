' Runs shared lookups over the in-memory VORs, NDBs, NavFixes and Airports collections, plus one
' over DB_Dyno.TERP_Leg, matching by identifier, country code, Id, frequency, rectangle or
' distance from a point. Range searches keep items whose Location.Distance to the reference is at
' most RangeNM, and the sorting ones put the nearest first. Blank identifiers or positions yield
' Nothing in some methods, while list searches with no hits yield empty lists. The
' airport-by-identifier search resolves the identifier with GetAirport and hands the result to the
' Airport overload.
Option Explicit On

Imports System.Drawing
Imports System.Data.Entity.Core.Objects
Imports System.Data.Entity
Imports GMap.NET.WindowsForms
Imports GMap.NET

Partial Public Class FlightData

#Region "DB searches"

#Region "NAVAIDs"
    Public Shared Function GetVORsWithinRange(ByVal Pos As GeoPoint, ByVal RangeNM As Integer) As List(Of VOR)
        Dim vorList As New List(Of VOR)
        ' The filter runs once for Count and again, with distances recomputed, when sorting
        ' nearest first; no hits gives a new empty list.
        Dim result = From vor As VOR In VORs Where vor.Location.Distance(Pos) <= RangeNM Select vor
        If result.Count > 0 Then
            Return result.OrderBy(Function(vor) vor.Location.Distance(Pos)).ToList()
        Else
            Return vorList
        End If
    End Function

    Public Shared Function GetVORsInRectangle(ByVal RectF As RectangleF) As List(Of VOR)
        ' RectangleF.Contains takes the left and top edges but not the right and bottom edges, so
        ' a VOR exactly on the right or bottom edge is left out.
        Dim result = From vor As VOR In VORs Where RectF.Contains(vor.Location.ToPointF) Select vor
        Return result.ToList
    End Function
    Public Shared Function GetVORsWithFreq(ByVal freq As Single) As List(Of VOR)
        ' Single values are compared exactly, so freq must equal the stored Frequency bit for bit.
        Dim result = From vor As VOR In VORs Where vor.Frequency = freq Select vor
        Return result.ToList
    End Function
    Public Shared Function GetNDBsInRectangle(ByVal RectF As RectangleF) As List(Of NDB)
        Dim result = From ndb As NDB In NDBs Where RectF.Contains(ndb.Location.ToPointF) Select ndb
        Return result.ToList
    End Function


    Public Shared Function GetNDB(ByVal Identifier As String, Optional ByVal CntryCode As String = "") As NDB
        ' A Nothing or empty CntryCode matches the code in every country, and the first match in
        ' collection order is returned.
        If String.IsNullOrEmpty(CntryCode) Then
            Dim result = From ndb As NDB In NDBs Where ndb.CODE = Identifier Select ndb
            Return result.FirstOrDefault
        Else
            Dim result = From ndb As NDB In NDBs Where ndb.CNTRY_CODE = CntryCode AndAlso ndb.CODE = Identifier Select ndb
            Return result.FirstOrDefault
        End If

    End Function

    Public Shared Function GetNearbyNDB(ByVal Identifier As String, ByVal Pos As GeoPoint, ByVal RangeNM As Integer) As NDB
        ' Narrows to the range first and then takes the nearest NDB with the code. For example,
        ' with matches at 10 NM and 40 NM and RangeNM 30, the 10 NM one comes back; with RangeNM 5
        ' the result is Nothing.
        Dim result = From ndb As NDB In NDBs Where ndb.Location.Distance(Pos) <= RangeNM Select ndb
        Dim l = result.ToList
        Dim ndb_list = From xndbs In l Order By xndbs.Location.Distance(Pos) Where xndbs.CODE = Identifier
        Return ndb_list.Select(Function(ndb) ndb).FirstOrDefault

    End Function
    Public Shared Function GetNearbyNDBs(ByVal Identifier As String, ByVal Pos As GeoPoint, ByVal RangeNM As Integer) As List(Of NDB)
        Dim result = From ndb As NDB In NDBs Where ndb.Location.Distance(Pos) <= RangeNM Select ndb
        Dim l = result.ToList
        ' Same narrowing as GetNearbyNDB, but this returns every match nearest first, or an empty
        ' list.
        Return (From xndbs In l Order By xndbs.Location.Distance(Pos) Where xndbs.CODE = Identifier).Select(Function(ndb) ndb).ToList
    End Function

    Public Shared Function GetNDB(ByVal Id As Integer) As NDB
        Dim result = From ndb As NDB In NDBs Where ndb.Id = Id Select ndb
        Return result.FirstOrDefault
    End Function


    Public Shared Function GetTERP_Leg(ByVal Id As Integer) As TERP_Leg
        ' Reads straight from DB_Dyno and not from a cached collection; an unknown Id gives
        ' Nothing.
        Return (From tleg As TERP_Leg In DB_Dyno.TERP_Leg Where tleg.Id = Id).FirstOrDefault
    End Function

#End Region

#Region "NAVFIXES"
    Public Shared Function GetNearestNavFix(ByVal Ident As String, ByVal Pos As GeoPoint) As NavFix
        If String.IsNullOrEmpty(Ident) OrElse Pos Is Nothing OrElse Pos.IsEmpty Then Return Nothing
        Dim result = From nfix As NavFix In NavFixes Where nfix.FIX_IDENT = Ident
        Dim navfixlist As List(Of NavFix) = result.ToList

        ' A single match is returned at any distance, because this method sets no range limit.
        If navfixlist.Count = 1 Then
            Return navfixlist(0)
        ElseIf navfixlist.Count = 0 Then
            Return Nothing
        End If

        ' Only reached with two or more same-named fixes; the closest one to Pos wins.
        Dim shortest = From p As NavFix In navfixlist Order By Pos.Distance(p) Select p
        Return shortest.FirstOrDefault

    End Function

#End Region

#Region "Airports"
    Public Shared Function GetNearbyAirports(ByVal Apt As Airport, ByVal RangeNM As Integer) As List(Of Airport)
        If Apt Is Nothing Then Return Nothing
        ' Results keep collection order and are not sorted by distance, unlike the GeoPoint
        ' overload.
        Dim result = From p As Airport In Airports Where p.Location.Distance(Apt.Location) <= RangeNM Select p
        Return result.ToList
    End Function

    Public Shared Function GetNearbyAirports(ByVal Pos As GeoPoint, ByVal RangeNM As Integer) As List(Of Airport)

        ' The ToList snapshot is filtered and then sorted ascending by distance from Pos.
        Dim result = From p As Airport In Airports.ToList Where p.Location.Distance(Pos) <= RangeNM Select p
        Dim apList = From ap In result Order By ap.Location.Distance(Pos)
        Return apList.ToList

    End Function
    Public Shared Function GetNearbyAirports(ByVal Identifier As String, ByVal RangeNM As Integer) As List(Of Airport)
        If String.IsNullOrEmpty(Identifier) Then Return Nothing
        ' If GetAirport finds nothing, the Airport overload gets Nothing and also returns Nothing.
        Return GetNearbyAirports(GetAirport(Identifier, False, True), RangeNM)
    End Function
#End Region

#Region "ALL NavFixes"
    ''' <summary>
    ''' Returns all the navfixes with the provided identifier within range of a provided reference point
    ''' </summary>
    ''' <param name="Identifier">The fix identifier</param>
    ''' <param name="Pos">The position of reference</param>
    ''' <param name="RangeNM">Radial search area</param>
    Public Shared Function GetNearbyNavFixes(ByVal Identifier As String, ByVal Pos As GeoPoint, ByVal RangeNM As Integer) As List(Of NavFix)
        Dim result As List(Of NavFix)
        If String.IsNullOrEmpty(Identifier) OrElse Pos Is Nothing OrElse Pos.IsEmpty Then Return Nothing
        ' Matches keep collection order; they are not sorted by distance.
        result = (From p As NavFix In NavFixes Where p.FIX_IDENT = Identifier AndAlso p.Location.Distance(Pos) <= RangeNM Select p).ToList
        Return result
    End Function

    Public Shared Function GetNavFix(ByVal Apt As Airport)
        ' Apt must not be Nothing. The match needs a fix whose Location equals the airport's.
        Return (From a As NavFix In NavFixes Where a.Location = Apt.Location Select a).FirstOrDefault
    End Function

    Public Shared Function GetNavFix(ByVal Pos As GeoPoint)
        Return (From a As NavFix In NavFixes Where a.Location = Pos Select a).FirstOrDefault
    End Function

    Public Shared Function GetNavFix(ByVal Identifier As String, Optional ByVal CntryCode As String = "")
        ' As in GetNDB, a blank CntryCode ignores country and returns the first fix with the
        ' identifier.
        If String.IsNullOrEmpty(CntryCode) Then
            Return (From a As NavFix In NavFixes Where a.FIX_IDENT = Identifier Select a).FirstOrDefault
        Else
            Return (From a As NavFix In NavFixes Where a.FIX_IDENT = Identifier AndAlso a.CntryCD = CntryCode Select a).FirstOrDefault
        End If
    End Function

    Public Shared Function GetNavFix(ByVal Id As Integer)
        Return (From a As NavFix In NavFixes Where a.Id = Id Select a).FirstOrDefault
    End Function

#End Region

#End Region

End Class
