' Picks which runways an airport uses for landing and for takeoff from the current weather, and
' keeps the picks in two private lists. SetActiveRunways rebuilds both lists only when the weather
' observation changes, the weather source changes, the caller forces it, or no landing runway is
' held yet. When the two picks point more than 10 degrees apart, it tries to use one runway for
' both, provided its crosswind and tailwind stay under the aircraft limits. At the departure
' airport it checks the takeoff pick for this first. The protected helpers filter a runway list
' down to runways parallel to a given runway, or to runways flagged as parallel.
Imports System.Data.Entity
Imports System.Data.Entity.Spatial
Imports System.Data.Entity.Core.Objects

Partial Public Class Airport

#Region "Attributes"
    Private mLandingRunways As New List(Of Runway)
    Private mTakeoffRunways As New List(Of Runway)
    ''' <summary>
    ''' Observation time of the weather used for the last rebuild; a different time triggers a new
    ''' pick.
    ''' </summary>
    Private mLastUpdate As DateTime
#End Region

#Region "Public Properties"
#End Region
    ''' <summary>
    ''' Sets the given runways as active ones to use based on the given wind velocity
    ''' </summary>
    Public Sub SetActiveRunways(Optional Force As Boolean = False)
        ' Without usable weather, runways are picked for calm wind (speed 0, direction 0), and
        ' only when ArrivalRunways or DepartureRunways is empty; the method then returns without
        ' the parallel check.
        If CurrentWeather Is Nothing OrElse CurrentWeather.FullString = "METAR Not Available" Then
            If ArrivalRunways Is Nothing OrElse ArrivalRunways.Count = 0 Then mLandingRunways.AddRange(FindLargestRunways(0, 0))
            If DepartureRunways Is Nothing OrElse DepartureRunways.Count = 0 Then mTakeoffRunways.AddRange(GetNewActiveTakeOffRunways(0, 0))
            Return
        End If
        ' A landing count of zero also forces a rebuild, so the first call with weather always
        ' fills the lists.
        If mLastUpdate <> CurrentWeather.ObservationTime OrElse Force OrElse XPWeather.CurrentWeatherSource <> modWXGlobals.gCurWxSource OrElse mLandingRunways.Count = 0 Then
            mLandingRunways.Clear()
            mTakeoffRunways.Clear()
            mLastUpdate = CurrentWeather.ObservationTime
            mLandingRunways.AddRange(FindLargestRunways(CurrentWindSpeed, CurrentWindDirection))
            mTakeoffRunways.AddRange(GetNewActiveTakeOffRunways(CurrentWindSpeed, CurrentWindDirection))
        End If
        If mLandingRunways.Count > 0 AndAlso mTakeoffRunways.Count > 0 Then
            ' A runway with no Heading falls back to its number times ten, so runway 27 counts as
            ' 270; with landing 270 and takeoff 090 the turn exceeds 10 degrees and a shared
            ' runway is sought.
            If Math.Abs(Geo.GetTurnToCourseDegrees(CInt(mLandingRunways.First.Heading.GetValueOrDefault(mLandingRunways.First.RunwayNumber * 10)), CInt(mTakeoffRunways.First.Heading.GetValueOrDefault(mTakeoffRunways.First.RunwayNumber * 10)))) > 10 Then 'Runways are not parallel, let's see if one of them can be used for both
                Dim Departing As Boolean
                If Not modP2ADataGlobal.gATCFlightPlan Is Nothing AndAlso Not String.IsNullOrEmpty(modP2ADataGlobal.gATCFlightPlan.DepartureAirportICAOCode) Then
                    Departing = ICAO_Code = modP2ADataGlobal.gATCFlightPlan.DepartureAirportICAOCode
                ElseIf Not modP2ADataGlobal.gGPSFlightPlan Is Nothing AndAlso Not String.IsNullOrEmpty(modP2ADataGlobal.gGPSFlightPlan.DepartureAirportICAOCode) Then
                    Departing = ICAO_Code = modP2ADataGlobal.gGPSFlightPlan.DepartureAirportICAOCode
                Else
                    ' With no departure code in either flight plan, departing cannot be told from
                    ' arriving, so both lists stay as computed.
                    Exit Sub
                End If
                If Departing Then 'We are departing, so we should use the takeoff runway
                    ' Both limits are strict: a factor equal to the aircraft maximum rejects the
                    ' runway.
                    If mTakeoffRunways.First.CrosswindFactor < modP2ADataGlobal.gAcftMaxCrosswind AndAlso mTakeoffRunways.First.TailwindFactor < modP2ADataGlobal.gAcftMaxTailwind Then
                        ' Both fields now hold the same runways, each in its own list.
                        mLandingRunways = New List(Of Runway)(mTakeoffRunways)
                        Exit Sub
                    End If
                End If
                ' Reached when arriving, or when departing but the takeoff pick exceeds a limit;
                ' if the landing pick also fails, the two lists keep their differing runways.
                If mLandingRunways.First.CrosswindFactor < modP2ADataGlobal.gAcftMaxCrosswind AndAlso mLandingRunways.First.TailwindFactor < modP2ADataGlobal.gAcftMaxTailwind Then 'We can fly with the current runway
                    mTakeoffRunways = New List(Of Runway)(mLandingRunways)
                    Exit Sub
                End If
            End If
        Else
            ' ArrivalRunways and DepartureRunways are the lists computed above.
            If ArrivalRunways.Count = 0 Then MessageBox.Show("We need an arrival runway to use but none could be found. Please go select one at destination", "No Arrival Runways Found", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            If DepartureRunways.Count = 0 Then MessageBox.Show("We need a departure runway to use but none could be found. Please go select one at departure", "No Departure Runways Found", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    'Try to locate parallel runways that could possibly be used
    Protected Function GetParallelRunways(Runways As List(Of Runway), Rwy As Runway) As List(Of Runway)
        ' Results come back in descending heading order, with runways that have no Heading sorted
        ' last.
        Return Runways.OrderByDescending(Function(e) e.Heading).Where(Function(r) r.IsParallel(Rwy)).ToList
    End Function

    Protected Function GetParallelLandingRunways(Rwy As Runway) As List(Of Runway)
        ' The fallback heading is written onto the passed runway itself, so the caller's object
        ' keeps it afterwards.
        If Not Rwy.Heading.HasValue Then Rwy.Heading = Rwy.RunwayNumber * 10
        Return LandingRunways.OrderByDescending(Function(e) e.Heading).Where(Function(r) r.IsParallel(Rwy)).ToList
    End Function
    Protected Function GetParallelLandingRunways() As List(Of Runway)
        ' Returns the landing runways flagged as parallel, with the heaviest Weight first.
        Return LandingRunways.OrderByDescending(Function(e) e.Weight).Where(Function(r) r.IsParallel).ToList
    End Function
    Protected Function GetParallelTakeoffRunways(Rwy As Runway) As List(Of Runway)
        Return TakeoffRunways.OrderByDescending(Function(e) e.Heading).Where(Function(r) r.IsParallel(Rwy)).ToList
    End Function
    Protected Function GetParallelTakeoffRunways() As List(Of Runway)
        Return TakeoffRunways.OrderByDescending(Function(e) e.Weight).Where(Function(r) r.IsParallel).ToList
    End Function
End Class
