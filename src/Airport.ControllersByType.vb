' Exposes an airport's ILS entries, runways and radio controllers grouped by role. Most controller
' properties first call Init(True) when TaxiPoints is empty. They then filter the shared
' Controllers list by one role flag into a new list, and return an empty list when Controllers is
' Nothing. Each frequency property takes the Freq of the first controller in its matching list, or
' 0 when there is none. The tower, approach and departure lists fall back to a related role when
' no controller holds the main one. ILS entries and the nearest center controller are computed on
' first read and cached in fields.
Imports P2A2021.Aircraft

Partial Public Class Airport
    ''' <summary>
    ''' Stays Nothing until at least one matching ILS summary is found.
    ''' </summary>
    Private _ILSs As List(Of ILS)

    Public ReadOnly Property ILSs As List(Of ILS)
        Get
            If _ILSs Is Nothing Then
                ' Keeps the FlightData.ILSs summaries whose AptICAO is contained in AerodromeCode.
                Dim l = (From r As ILSSum In FlightData.ILSs.Where(Function(x) AerodromeCode.Contains(x.AptICAO)) Select r).ToList

                ' With no matches _ILSs is left Nothing, so callers get Nothing rather than an
                ' empty list, and every later read runs the search again.
                If l.Count > 0 Then
                    _ILSs = New List(Of ILS)

                    For Each ilsSum In l
                        _ILSs.Add(ilsSum.ILS)
                    Next

                End If

            End If

            Return _ILSs
        End Get
    End Property

    Public ReadOnly Property AllRunways() As List(Of Runway)
        Get

            ' ToList builds a new list on each call, so adding or removing items in the result
            ' does not change Runways.
            Return Runways.ToList

        End Get
    End Property

    Public ReadOnly Property AllControllers As List(Of ATCController)
        Get
            ' Unlike the role properties below, this returns the Controllers list itself without
            ' calling Init. It can therefore be Nothing, and edits to the result change the
            ' airport's own list.
            Return Controllers
        End Get
    End Property

    Public ReadOnly Property ATISControllers() As List(Of ATCController)
        Get

            ' An empty TaxiPoints list is the cue to run Init(True) before Controllers is read;
            ' the same check opens every role property in this file.
            If TaxiPoints.Count = 0 Then
                Init(True)
            End If

            If Controllers Is Nothing Then
                Return New List(Of ATCController)
            Else
                ' The query builds a new list on every read and keeps the order of Controllers.
                Return (From c As ATCController In Controllers Where c.IsATIS Select c).ToList
            End If

        End Get
    End Property

    Public ReadOnly Property ATISFrequency() As Single
        Get

            If TaxiPoints.Count = 0 Then
                Init(True)
            End If

            ' Each use of ATISControllers reruns its filter, so this getter filters twice. The
            ' first match in Controllers order supplies the frequency, and 0 signals that there is
            ' no ATIS.
            If ATISControllers.Count > 0 Then
                Return ATISControllers(0).Freq
            Else
                Return 0
            End If

        End Get
    End Property

    Public ReadOnly Property CTAFControllers() As List(Of ATCController)
        Get
            If TaxiPoints.Count = 0 Then
                Init(True)
            End If

            If Controllers Is Nothing Then
                Return New List(Of ATCController)
            Else
                Return (From c As ATCController In Controllers Where c.IsCTAF Select c).ToList
            End If

        End Get
    End Property

    Public ReadOnly Property CTAFFrequency() As Single
        Get

            If TaxiPoints.Count = 0 Then
                Init(True)
            End If

            If CTAFControllers.Count > 0 Then
                Return CTAFControllers(0).Freq
            Else
                ' 0 is the no-frequency value here, the same as in the other frequency properties.
                Return 0
            End If

        End Get
    End Property

    Public ReadOnly Property InfoControllers() As List(Of ATCController)
        Get

            If TaxiPoints.Count = 0 Then
                Init(True)
            End If

            If Controllers Is Nothing Then
                Return New List(Of ATCController)
            Else
                Return (From c As ATCController In Controllers Where c.IsInfo Select c).ToList
            End If

        End Get
    End Property

    Public ReadOnly Property FSSControllers() As List(Of ATCController)
        Get

            If TaxiPoints.Count = 0 Then
                Init(True)
            End If

            If Controllers Is Nothing Then
                Return New List(Of ATCController)
            Else
                Return (From c As ATCController In Controllers Where c.IsFSS Select c).ToList
            End If

        End Get
    End Property

    Public ReadOnly Property FSSFrequency() As Single
        Get

            If TaxiPoints.Count = 0 Then
                Init(True)
            End If

            If FSSControllers.Count > 0 Then
                Return FSSControllers(0).Freq
            Else
                Return 0
            End If

        End Get
    End Property

    Public ReadOnly Property UnicomControllers() As List(Of ATCController)
        Get

            If TaxiPoints.Count = 0 Then
                Init(True)
            End If

            If Controllers Is Nothing Then
                Return New List(Of ATCController)
            Else
                ' The result is a fresh list, so changes to it leave Controllers untouched.
                Dim l = (From c As ATCController In Controllers Where c.IsUnicom Select c).ToList

                Return l
            End If

        End Get
    End Property

    Public ReadOnly Property UnicomFrequency() As Single
        Get

            If TaxiPoints.Count = 0 Then
                Init(True)
            End If

            If UnicomControllers.Count > 0 Then
                Return UnicomControllers(0).Freq
            Else
                Return 0
            End If

        End Get
    End Property

    Public ReadOnly Property MulticomControllers() As List(Of ATCController)
        Get

            If TaxiPoints.Count = 0 Then
                Init(True)
            End If

            If Controllers Is Nothing Then
                Return New List(Of ATCController)
            Else
                Return (From c As ATCController In Controllers Where c.IsMulticom Select c).ToList
            End If

        End Get
    End Property

    Public ReadOnly Property MulticomFrequency() As Single
        Get

            If TaxiPoints.Count = 0 Then
                Init(True)
            End If

            If MulticomControllers.Count > 0 Then
                Return MulticomControllers(0).Freq
            Else
                Return 0
            End If

        End Get
    End Property

    ''' <summary>
    ''' Cache for NearestCenterController, filled from Position on the first read and not refreshed
    ''' if Position changes later.
    ''' </summary>
    Dim nearestController As ATCController

    Public ReadOnly Property NearestCenterController As ATCController
        Get
            ' If GetARTCController returns Nothing, the field stays empty and the lookup runs
            ' again on the next read.
            If nearestController Is Nothing Then
                nearestController = GetARTCController(Position)
            End If

            Return nearestController
        End Get
    End Property

    Public ReadOnly Property TowerControllers() As List(Of ATCController)
        Get
            If TaxiPoints.Count = 0 Then
                Init(True)
            End If

            If Controllers Is Nothing Then
                Return New List(Of ATCController)
            Else
                Dim l = (From c As ATCController In Controllers Where c.IsTower Select c).ToList

                ' With no tower controller, CTAF controllers stand in. For example, an airport
                ' that lists only a CTAF returns that CTAF here, and TowerControllers is empty
                ' only when neither role exists.
                If l.Count = 0 Then
                    l = (From c As ATCController In Controllers Where c.IsCTAF Select c).ToList
                End If

                Return l
            End If
        End Get
    End Property

    Public ReadOnly Property ApproachControllers() As List(Of ATCController)
        Get

            If TaxiPoints.Count = 0 Then
                Init(True)
            End If

            If Controllers Is Nothing Then
                Return New List(Of ATCController)
            Else
                Dim l = (From c As ATCController In Controllers Where c.IsApproach Select c).ToList

                ' Approach and departure fall back on each other. An airport with only a departure
                ' controller returns it here, and DepartureControllers does the reverse.
                If l.Count = 0 Then
                    l = (From c As ATCController In Controllers Where c.IsDeparture Select c).ToList
                End If


                Return l
            End If

        End Get
    End Property

    Public ReadOnly Property RadarDirectors() As List(Of ATCController)
        Get

            If TaxiPoints.Count = 0 Then
                Init(True)
            End If

            If Controllers Is Nothing Then
                Return New List(Of ATCController)
            Else
                ' Holds only radar directors; RadarControllers widens this to arrival and
                ' departure controllers.
                Return (From c As ATCController In Controllers Where c.IsRadarDirector Select c).ToList
            End If

        End Get
    End Property

    Public ReadOnly Property RadarControllers() As List(Of ATCController)
        Get
            If TaxiPoints.Count = 0 Then
                Init(True)
            End If

            If Controllers Is Nothing Then
                Return New List(Of ATCController)
            Else
                ' Where tests each controller once, so a controller flagged for two of these roles
                ' still appears a single time.
                Return (From c As ATCController In Controllers Where c.IsArrival OrElse c.IsRadarDirector OrElse c.IsDeparture Select c).ToList
            End If
        End Get
    End Property

    Public ReadOnly Property DepartureControllers() As List(Of ATCController)
        Get

            If TaxiPoints.Count = 0 Then
                Init(True)
            End If

            If Controllers Is Nothing Then
                Return New List(Of ATCController)
            Else
                Dim l = (From c As ATCController In Controllers Where c.IsDeparture Select c).ToList

                ' Mirrors the fallback in ApproachControllers; when neither role exists the result
                ' is an empty list.
                If l.Count = 0 Then
                    l = (From c As ATCController In Controllers Where c.IsApproach Select c).ToList
                End If


                Return l
            End If

        End Get
    End Property


End Class
