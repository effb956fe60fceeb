' Resolves a tuned radio frequency to the navaids or ATC controller that serve it near a given
' position. The navaid lookup gathers matching VORs, NDBs and ILS entries, merges them and sorts
' them by distance; the single-result helper then takes the nearest. Controller resolution first
' reuses the assigned controller if its frequency matches. Otherwise it takes candidates from
' GetControllers, keeps those whose own range reaches the position and falls back to ARTCC
' controllers. Ties are broken by the assigned controller's airport or by the GPS flight plan's
' airports. GetControllers can add a generated Flight Services controller to the shared
' FlightData.ATCControllers list.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Speech.Synthesis
Imports System.Xml.Serialization


Partial Public Class simRadioStack
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Each source query sits in its own Try block, so a failure leaves only that list empty while
    ''' the others still contribute. Only the ILS query applies Range; VORs and NDBs on the
    ''' frequency are kept at any distance.
    ''' </summary>
    Public Function GetNearestNavAidsWithFreq(freq As Single, Pos As GeoPoint, Range As Integer) As IEnumerable(Of Object)
        Dim oVors As New List(Of VOR)
        Dim oNdbs As New List(Of NDB)
        Dim oILSs As New List(Of ILS)
        Try
            oVors = (From c In FlightData.DB_Dyno.VORs Where c.Frequency = freq Select c).ToList _
                       .OrderBy(Function(c) c.Position.DistanceFromNM(Pos)) _
                       .Select(Function(c) c).ToList
        Catch ex As Exception
        End Try

        Try
            oNdbs = (From c In FlightData.DB_Dyno.NDBs Where c.Frequency = freq Select c).ToList _
                       .OrderBy(Function(c) c.Position.DistanceFromNM(Pos)) _
                       .Select(Function(c) c).ToList
        Catch ex As Exception

        End Try

        Try
            ' ILS entries are matched on their localizer frequency, and the list keeps the inner
            ' ILS object rather than the outer entry.
            oILSs = (From c In FlightData.ILSs Where c.Loc.Frequency = freq AndAlso c.Position.DistanceFromNM(Pos) < Range Select c).ToList _
                       .OrderBy(Function(c) c.Position.DistanceFromNM(Pos)) _
                       .Select(Function(c) c.ILS).ToList
        Catch ex As Exception

        End Try

        Dim navAids As New List(Of Object)
        navAids.AddRange(oVors)
        navAids.AddRange(oNdbs)
        navAids.AddRange(oILSs)

        ' The merged list holds mixed types, so it is sorted through late binding, and each item
        ' must expose Position with DistanceFromNM. An empty list is returned unsorted.
        If navAids.count > 0 Then
            Return navAids.OrderBy(Function(c) c.position.distancefromnm(pos)).ToList
        Else
            Return navAids
        End If
    End Function
    ''' <summary>
    ''' Returns Nothing when no navaid matches.
    ''' </summary>
    Public Function GetNearestNavAidWithFreq(freq As Single, Pos As GeoPoint, Range As Integer) As Object
        Dim oNav = GetNearestNavAidsWithFreq(freq, Pos, Range)
        Return oNav.FirstOrDefault
    End Function

    Private Function CalculateATCController(freq As Single, defaultPosition As GeoPoint, range As Integer) As ATCController
        ' A matching assigned controller is returned before any search, even if another controller
        ' on the same frequency is closer.
        If gATC IsNot Nothing AndAlso gATC.AssignedATCController IsNot Nothing AndAlso gATC.AssignedATCController.Freq = freq Then Return gATC.AssignedATCController

        Dim ATCCntrls = GetControllers(freq, defaultPosition, range)

        ' A controller is dropped when the position lies beyond that controller's own Range, not
        ' the range argument.
        ATCCntrls.RemoveAll(Function(c) c.Position.DistanceFromNM(defaultPosition) > c.Range)
        Dim iCnt = ATCCntrls.RemoveAll(Function(c) c.IsASAT)
        If ATCCntrls.Count = 0 Then
            ' If no local controller remains, up to three ARTCC controllers within
            ' gMaxATCFreqDistance on this frequency are used instead.
            Dim nrAtcs = GetARTCCControllersInRange(defaultPosition, CInt(gMaxATCFreqDistance), CDec(freq)).Take(3).ToList
            ATCCntrls.AddRange(nrAtcs)
        End If
        If ATCCntrls.Count = 0 Then
            Return Nothing
        ElseIf ATCCntrls.Count = 1 Then
            Return ATCCntrls.First
        ElseIf gATC IsNot Nothing Then
            If gATC.AssignedATCController IsNot Nothing AndAlso gATC.AssignedATCController.Freq = freq Then
                If gATC.AssignedATCController.Airport Is Nothing Then
                    If gAcft IsNot Nothing Then
                        Return (From c In ATCCntrls Order By c.Position.DistanceFromNM(defaultPosition) Where Not c.IsASAT).Select(Function(c) c).FirstOrDefault
                    Else
                        Return (From c In ATCCntrls Order By c.Position.DistanceFromNM(defaultPosition)).FirstOrDefault
                    End If
                Else
                    Return (From c In ATCCntrls Where c.Airport Is gATC.AssignedATCController.Airport).Select(Function(c) c).FirstOrDefault
                End If
            ElseIf gGPSFlightPlan IsNot Nothing AndAlso gAcft IsNot Nothing AndAlso gAcft.OnGround = False Then
                Dim res As ATCController = Nothing
                If gGPSFlightPlan.DepartureAirport IsNot Nothing Then res = ATCCntrls.Find(Function(c) c.Airport Is gGPSFlightPlan.DepartureAirport)
                If res Is Nothing Then
                    If gGPSFlightPlan.DestinationAirport IsNot Nothing Then res = ATCCntrls.Find(Function(c) c.Airport Is gGPSFlightPlan.DestinationAirport)
                End If
                If res IsNot Nothing Then
                    Return res
                Else
                    If ATCCntrls.Any(Function(c) c.IsASAT) Then
                        Return (From c In ATCCntrls Order By c.Position.DistanceFromNM(defaultPosition) Where Not c.IsASAT).FirstOrDefault
                    Else
                        Return (From c In ATCCntrls Order By c.Position.DistanceFromNM(defaultPosition)).Select(Function(c) c).FirstOrDefault
                    End If
                End If
            Else
                ' Without a flight plan, or when on the ground, the nearest candidate is chosen.
                If ATCCntrls.Any(Function(c) c.IsASAT) Then
                    Return (From c In ATCCntrls Order By c.Position.DistanceFromNM(defaultPosition) Where Not c.IsASAT).FirstOrDefault
                Else
                    Return (From c In ATCCntrls Order By c.Position.DistanceFromNM(defaultPosition)).Select(Function(c) c).FirstOrDefault
                End If

            End If
        Else
            Return Nothing
        End If
    End Function

    Private Function GetControllers(freq As Single, defaultPosition As GeoPoint, range As Integer) As List(Of ATCController)
        Try

            Dim fs As String = ShortFreq(freq)
            Dim iRange As Integer = If(range = 0, CInt(gMaxATCFreqDistance), range)
            ' Only exact frequency matches are taken. They are ordered nearest first and repeats
            ' are removed by Distinct, so a single match skips type resolution.
            Dim atcList = (From c In FlightData.ATCControllers Where c.Frequency = freq _
                                   Order By c.Position.DistanceFromNM(defaultPosition) _
                               ).Select(Function(c) c).Distinct.ToList
            If atcList.Count > 0 Then
                If atcList.Count = 1 Then
                    Return atcList
                Else
                    Return ResolveMultiControllersTypes(atcList)
                End If
            Else
                ' With no stored match, these listed frequencies produce a Flight Services
                ' controller placed at the query position. It is also added to the shared
                ' controller list.
                If {122.125F, 122.325F, 122.525F, 122.925F, 122.12F, 122.32F, 122.52F, 122.92F}.Contains(freq) Then
                    Dim fss = New ATCController With {.Frequency = ValidFreq(freq), .Position = defaultPosition, .Name = My.Resources.str777FlightServices, .Type = ATCControllerType.FSS}
                    FlightData.ATCControllers.Add(fss)
                    atcList.Add(fss)
                    Return atcList
                End If
                Return atcList
            End If
        Catch ex As Exception
            ' Any exception gives an empty list, which CalculateATCController treats as no local
            ' controller before it tries the ARTCC fallback.
            Return New List(Of ATCController)
        End Try
    End Function


End Class
