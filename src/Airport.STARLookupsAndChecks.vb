' The airport's STAR look-ups and checks. The two members that read a holder of hidden constants
' (A.ATCInstructionsText) are in Airport.AvailableApproaches.vb, which stays out of the build.
Imports P2A2021.extensions

Partial Public Class Airport

#Region "Functions"

    Public ReadOnly Property STARTransitionNames(ByVal STARName As String, ByVal RwyName As String) As List(Of String)

        Get

            ''FIRST: GET THE TRANSITIONS THAT FINISH WITH THE DESIRED RUNWAY 
            Dim Names As List(Of String) = STARs.Where(Function(S) S.Name = STARName AndAlso S.Transitions.Last.Name = RwyName).Select(Function(s) s.Transitions.First.Name).Distinct.ToList
            ' With RwyName "RW27L" this takes the last character "L", so STARs named STARName
            ' whose last transition is named just "L" are also collected. RwyName must be
            ' non-empty, or Substring throws. Each STAR in the list must have at least one
            ' transition for First and Last.
            Dim Names2 As List(Of String) = STARs.Where(Function(sss) sss.Name = STARName AndAlso sss.Transitions.Last.Name = RwyName.Substring(RwyName.Length - 1, 1)).Select(Function(s) s.Transitions.First.Name).Distinct.ToList
            Names.AddRange(Names2)

            ' The fallback ignores STARName: it collects the first transition of every STAR whose
            ' last transition names this runway.
            If Names.Count = 0 Then 'NO MATCHINGS FOUND

                'LET'S TRY TO FIND A STAR THAT FINISHES IN THIS RWY REGARDLESS THE NAME..
                Names = STARs.Where(Function(S) S.Transitions.Last.Name = RwyName).Select(Function(s) s.Transitions.First.Name).Distinct.ToList
            End If

            ' Distinct is applied again because the exact-runway list and the last-character list
            ' can hold the same transition name.
            Return Names.Distinct.ToList

        End Get

    End Property

    ''' <summary>
    ''' Each read builds a new STARPlan from this airport, and nothing is cached. With no As clause
    ''' the property's type is Object.
    ''' </summary>
    Public ReadOnly Property STARPlan(ByVal RwyName As String, ByVal STARName As String, ByVal TransitionName As String)

        Get

            Return New STARPlan(Me, RwyName, STARName, TransitionName)

        End Get

    End Property


    ''' <summary>
    ''' Approach kinds pick the runway field: IGS, VOR, NDB, RNAV and GPS match Runway_Name, while
    ''' ILS, LDA, localizer kinds and SDF match ILS_RWY_Name.
    ''' </summary>
    Public ReadOnly Property AvailableFinalApproaches(ByVal Rwy As Runway, ByVal Type As ApproachType) As List(Of FINALApproach)

        Get
            Dim Res As New List(Of FINALApproach)

            Select Case Type

                Case ApproachType.IGS

                    Res = FINALApproaches.Where(Function(RPW) RPW.Runway_Name = Rwy.Name).Select(Function(f) CType(f, FINALApproach)).ToList

                Case ApproachType.ILS

                    Res = FINALApproaches.Where(Function(RPW) RPW.ILS_RWY_Name = Rwy.Name).Select(Function(f) CType(f, FINALApproach)).ToList

                Case ApproachType.LDA

                    Res = FINALApproaches.Where(Function(RPW) RPW.ILS_RWY_Name = Rwy.Name).Select(Function(f) CType(f, FINALApproach)).ToList

                Case ApproachType.Localizer_Backcourse, ApproachType.LocalizerOnly, ApproachType.SDF

                    Res = FINALApproaches.Where(Function(RPW) RPW.ILS_RWY_Name = Rwy.Name).Select(Function(f) CType(f, FINALApproach)).ToList

                Case ApproachType.VOR, ApproachType.VORTAC, ApproachType.VOR_DME

                    Res = FINALApproaches.Where(Function(r) r.Runway_Name = Rwy.Name).Select(Function(f) CType(f, FINALApproach)).ToList

                Case ApproachType.NDB, ApproachType.NDB_DME

                    Res = FINALApproaches.Where(Function(RPW) RPW.Runway_Name = Rwy.Name).Select(Function(f) CType(f, FINALApproach)).ToList

                Case ApproachType.RNAV, ApproachType.GPS

                    Res = FINALApproaches.Where(Function(RPW) RPW.Runway_Name = Rwy.Name).Select(Function(f) CType(f, FINALApproach)).ToList

                ' Any other type leaves Res as the empty list made above, so callers get an empty
                ' list rather than Nothing.
                Case Else


            End Select

            Return Res

        End Get

    End Property


#End Region 'Functions

#Region "Checks"

    ''' <summary>
    ''' Counts a controller only when it belongs to this airport and its frequency lies from 118 up
    ''' to, but not including, 137.
    ''' </summary>
    Private ReadOnly Property IsAssignedCom(ByVal C As ATCController) As Boolean

        Get
            If C.Airport IsNot Nothing AndAlso C.Airport.ICAO_Code = ICAO_Code AndAlso C.Frequency >= 118 AndAlso C.Frequency < 137 Then Return True
            Return False
        End Get

    End Property

    Private ReadOnly Property IsLanding(ByVal I As APPRTransition) As Boolean

        Get
            ' Needs RecommendedSTARPlan set, with at least one active waypoint, and the transition
            ' needs at least one TERP leg; otherwise First throws.
            Return I.TERP_Legs.First.Identifier = RecommendedSTARPlan.ActiveWaypoints.First.Identifier 'La primera seccion del entry point de arribo va a venir enlazada con el arr. enroute procedure
        End Get

    End Property

    Private ReadOnly Property IsLanding(ByVal I As Runway) As Boolean

        Get
            'OBSOLETE
            Return LandingRunways.Any(Function(RWY) RWY.Name = I.Name)
        End Get

    End Property

    Private ReadOnly Property IsTakeOff(ByVal I As Runway) As Boolean

        Get
            'OBSOLETE
            Return TakeoffRunways.Any(Function(RWY) RWY.Name = I.Name)
        End Get

    End Property

    ''' <summary>
    ''' Matches by runway name only; UserSelectedArrRwy must be set.
    ''' </summary>
    Private ReadOnly Property IsActiveLandingRwy(ByVal I As Runway) As Boolean

        Get
            Return I.Name = UserSelectedArrRwy.Name
        End Get

    End Property

    ''' <summary>
    ''' Ties an ILS to this airport through its Airport_ICAO field, matched exactly, case-sensitive.
    ''' </summary>
    Private ReadOnly Property IsAirportILS(ByVal I As ILSSum) As Boolean

        Get
            Return I.Airport_ICAO = ICAO_Code
        End Get

    End Property

    ''' <summary>
    ''' Unlike IsAssignedCom, this accepts a controller of this airport on any frequency. A
    ''' controller with no airport never matches.
    ''' </summary>
    Private ReadOnly Property IsAirportController(ByVal C As ATCController) As Boolean

        Get
            Return C.Airport IsNot Nothing AndAlso C.Airport.ICAO_Code = ICAO_Code
        End Get

    End Property

    Private ReadOnly Property IsLocalController(ByVal C As ATCController) As Boolean

        Get
            Return C.Airport IsNot Nothing AndAlso C.Airport.ICAO_Code = ICAO_Code
        End Get

    End Property

    Private ReadOnly Property IsLocalILS(ByVal I As ILSSum) As Boolean

        Get
            Return I.Airport_ICAO = ICAO_Code
        End Get

    End Property

#End Region 'Checks

End Class
