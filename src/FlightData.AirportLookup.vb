' Looks up airports by ICAO code, name or range, reading either the shared Airports collection or
' the DB_Base and DB_Dyno contexts with Entity Framework eager loading.
' GetAirportWithRwysTaxiwysGates prefers the DB_Dyno record and, when it has no taxi paths,
' rebuilds them from the DB_Base record as new entities owned by the DB_Dyno airport. The
' collection lookups return the first match. The ICAO overload of GetAirport calls Init on the
' airport it returns, and GetAirportByName breaks ties between airports with the same name by
' distance to gAcft.
Option Strict Off
Imports System.Data.Entity
Imports GMap.NET
Imports GMap.NET.WindowsForms.Markers

Partial Public Class FlightData
    Public Shared Function GetAirportWithRwysTaxiwysGates(ICAOCode As String) As Airport
        ' The ICAO match here is exact and case-sensitive, unlike GetBaseAirport. Nothing is
        ' returned if neither context has the code.
        Dim Apt = DB_Dyno.Airports.Include(NameOf(Airport.Runways)).Include(NameOf(Airport.Gates)).Include(NameOf(Airport.TaxiPaths)).Include(NameOf(Airport.TaxiPoints)).Where(Function(P) P.ICAO_Code = ICAOCode).Select(Function(P) P).FirstOrDefault

        If Apt Is Nothing Then
            'El aeropuro no está cargado en a DB_Dyno pq estmaos en la DB_Base. Obtenemos el aeropuerto de DB_Base sin los datos de Rwys/Txws/Gates y Cargamos las rwys/Taxiwyas y gates a la DB_Base
            Apt = DB_Base.Airports.Include(NameOf(Airport.Runways)).Include(NameOf(Airport.Gates)).Include(NameOf(Airport.TaxiPaths)).Include(NameOf(Airport.TaxiPoints)).Where(Function(P) P.ICAO_Code = ICAOCode).Select(Function(P) P).FirstOrDefault

        Else
            'Estamos en la DB_Dyno. Cargamos el aeropuerto de la DB_Base sin los datos de Rwys/Txws/Gates
            Dim AptBase = DB_Base.Airports.Include(NameOf(Airport.Gates)).Include(NameOf(Airport.TaxiPaths)).Where(Function(P) P.ICAO_Code = ICAOCode).Select(Function(P) P).FirstOrDefault
            ' The copy only runs while the DB_Dyno airport has zero taxi paths. After a first copy
            ' the count is above zero, so later calls don't duplicate the paths.
            If AptBase IsNot Nothing AndAlso Apt.TaxiPaths.Count = 0 Then

                'Esto lo he hecho xq sino no va. No entiendo xq.
                'Si hago aqui Apt.TaxiPoints = AptBase.TaxiPoints, luego me devuelve una lista de referencia a AptBase, \
                'y cuando aqui hago que AptBase.TaxiPoints = New List(... Apt.TaxiPoints qeda = AptBase.TaxiPoints
                Dim TPList As New List(Of TaxiPoint)
                For Each TaxiPath In AptBase.TaxiPaths
                    Dim newTaxiPath = New TaxiPath With {
                        .Airport = Apt,
                        .Name = TaxiPath.Name,
                        .RwyName = TaxiPath.RwyName,
                        .SurfaceType = TaxiPath.SurfaceType,
                        .Type = TaxiPath.Type,
                        .WeightLimit = TaxiPath.WeightLimit,
                        .Width = TaxiPath.Width
                        }
                    For Each TP In TaxiPath.TaxiPoints
                        ' Points are deduplicated by Name across all paths, so a point shared by
                        ' several paths becomes a single new TaxiPoint. For example, paths A (P1,
                        ' P2) and B (P2, P3) give three points, with P2 linked into both new
                        ' paths. Each lookup is a linear scan of TPList.
                        Dim PtIndex = TPList.Where(Function(P) P.Name = TP.Name).Select(Function(P) P).FirstOrDefault
                        If PtIndex Is Nothing Then
                            PtIndex = New TaxiPoint With {
                            .Airport = Apt,
                            .Heading = TP.Heading,
                            .Name = TP.Name,
                            .ParkType = TP.ParkType,
                            .Position = TP.Position,
                            .PushbackType = TP.PushbackType,
                            .Radius = TP.Radius,
                            .Reverse = TP.Reverse,
                            .Type = TP.Type
                            }
                            TPList.Add(PtIndex)
                            ' The new point goes into TPList so later paths reuse it, and into
                            ' Apt.TaxiPoints so the airport owns it.
                            Apt.TaxiPoints.Add(PtIndex)
                        End If
                        newTaxiPath.TaxiPoints.Add(PtIndex)
                    Next
                    Apt.TaxiPaths.Add(newTaxiPath)
                Next
            End If
        End If

        Return Apt
    End Function
    Public Function GetAirportByName(name As String, Optional CntryCode As String = "") As Airport
        If String.IsNullOrEmpty(CntryCode) Then
            ' When several airports share a name, the one nearest the gAcft position wins. An
            ' empty or null country code means no country filter.
            Return Airports.Where(Function(A) A.Name = name).Select(Function(A) A).OrderBy(Function(A) Geo.GetDistanceNM(gAcft.Position, A.Position)).FirstOrDefault
        Else
            Return Airports.Where(Function(A) A.Name = name AndAlso A.CountryCode = CntryCode).Select(Function(A) A).OrderBy(Function(A) Geo.GetDistanceNM(gAcft.Position, A.Position)).FirstOrDefault
        End If
    End Function
    ''' <summary>
    ''' Unlike the other GetAirport overload, the result here is not passed to Init.
    ''' </summary>
    Public Shared Function GetAirport(ICAOCode As String, CntryCode As String) As Airport
        If String.IsNullOrEmpty(CntryCode) Then
            Return Airports.Where(Function(A) A.ICAO_Code = ICAOCode).Select(Function(A) A).FirstOrDefault
        Else

            Return Airports.Where(Function(A) A.ICAO_Code = ICAOCode AndAlso A.CountryCode = CntryCode).Select(Function(A) A).FirstOrDefault
        End If
    End Function
    Public Shared Function GetAirport(ICAOCode As String, Optional AddK As Boolean = False, Optional InitAptCtlrs As Boolean = True) As Airport
        If Not String.IsNullOrEmpty(ICAOCode) Then

            Dim index = Airports.Where(Function(A) A.ICAO_Code = ICAOCode).Select(Function(A) A).FirstOrDefault
            If index IsNot Nothing Then
                ' Init runs on every successful lookup, not only the first.
                index.Init(InitAptCtlrs)
                Return index
            Else
                If AddK Then
                    ' The K retry only applies to three-letter codes. For example, "JFK" with AddK
                    ' set retries as "KJFK", while a four-letter code gets no second try.
                    If ICAOCode.Length = 3 Then
                        index = Airports.Where(Function(A) A.ICAO_Code = "K" + ICAOCode).Select(Function(A) A).FirstOrDefault
                        If index IsNot Nothing Then
                            index.Init(InitAptCtlrs)
                            Return index
                        End If
                    End If
                End If

            End If

            Return Nothing
        Else
            Return Nothing
        End If
    End Function
    Public Shared Function GetBaseAirports() As List(Of Airport)
        Return DB_Base.Airports.Select(Function(A) A).ToList
    End Function
    Public Shared Function GetBaseAirport(ICAOCode As String) As Airport
        If Not String.IsNullOrEmpty(ICAOCode) Then
            ' Both sides are uppercased, so "lfpg" and "LFPG" match. Only Gates and TaxiPaths are
            ' eager-loaded here.
            Dim index = DB_Base.Airports.Include(NameOf(Airport.Gates)).Include(NameOf(Airport.TaxiPaths)).Where(Function(P) P.ICAO_Code.ToUpper = ICAOCode.ToUpper).Select(Function(P) P).FirstOrDefault
            If index IsNot Nothing Then
                index.Init(True)
                ' Flags the returned airport as coming from DB_Base rather than DB_Dyno.
                index.baseDBContext = True
                Return index
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function
    Public Shared Function GetDynoAirport(ICAOCode As String) As Airport
        If Not String.IsNullOrEmpty(ICAOCode) Then
            ' Only the argument is uppercased, so a stored code that isn't uppercase will not
            ' match.
            Dim index = DB_Dyno.Airports.Where(Function(A) A.ICAO_Code = ICAOCode.ToUpper).Select(Function(A) A).FirstOrDefault
            Return index
        Else
            Return Nothing
        End If
    End Function
    Public Shared Function GetAirportsWithinRange(Position As GeoPoint, MaxRangeNM As Integer, OrderByRange As Boolean) As List(Of Airport)
        'devuelve una lista de aeropuertos oredenadas por proximidad al punto en menoe a mayor a las MaxRangeNM millas náuticas
        Dim ApList As New List(Of Airport)
        If OrderByRange Then
            ' The distance is computed twice per airport, once to filter and once to sort. The
            ' nearest airport comes first.
            ApList = Airports.Where(Function(A) A.Position.DistanceTo(Position) <= MaxRangeNM).Select(Function(A) A).OrderBy(Function(A) A.Position.DistanceTo(Position)).ToList
        Else
            ' Without ordering, the result keeps the order of the Airports collection.
            ApList = (From P In Airports Where P.Position.DistanceTo(Position) <= MaxRangeNM Select P).ToList
        End If
        Return ApList
    End Function
End Class
