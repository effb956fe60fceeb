' Builds the approach plans and flight-plan waypoint lists used to show vectors to the initial
' approach fix. PrepareApproachToDisplayVectorsToIAF picks a start point, either a STAR waypoint
' from which a turn toward the approach's first waypoint is modest or the current position. It
' passes that point and an altitude to an overload that returns the plan, then prepends synthetic
' FAF and current-position waypoints and recomputes leg tracks. CreateFPRoute and AddFPWaypoints
' each turn a list of TERP_Leg records into FPWpt objects, deriving identifiers and names from the
' leg type. AddFPWaypoints also copies speed and altitude constraints and tags each waypoint with
' its source leg.
Imports P2A2021.Geo
Imports System.Data.Entity
Imports Equin.ApplicationFramework

Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

Imports System.Reflection
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters.Binary
Imports P2A2021.Globals

Partial Public Module modP2ADataGlobal

    ''' <summary>
    ''' Returns Nothing when there is no STAR and no current position. It mutates its inputs: the
    ''' runway waypoint is removed from Appr, and STARPln gets recomputed tracks and a new
    ''' ApproachTransitionWaypoint.
    ''' </summary>
    Public Function PrepareApproachToDisplayVectorsToIAF(ByVal Appr As ApproachPlan, ByVal STARPln As STARPlan,
                                                         ByVal CurrentPosition As GeoPoint) As ApproachPlan
        Trace.WriteLine("start prepare FAptr " + Now.ToLongTimeString)
        'if originalApproach has RF legs change it to F - Close the gap
        Dim FAprp As ApproachPlan = Nothing
        Dim iAltitude As Integer = 0
        ' The altitude comes from the STAR's final waypoint when a STAR exists. Otherwise it is
        ' 1000 above the approach's first waypoint, e.g. 3000 gives 4000.
        If STARPln IsNot Nothing Then
            iAltitude = STARPln.ActiveWaypoints.Last.TargetAltitude
        Else
            iAltitude = Appr.ActiveWaypoints.First.TargetAltitude + 1000
        End If
        ' Create IAF wpt from a point along the STAR if a STAR is present
        Dim fBearingDifference As Single
        If STARPln IsNot Nothing Then
            ' Only the first runway waypoint is removed, and it is removed from the caller's Appr,
            ' not a copy.
            Dim AFR As FPWpt = Appr.ActiveWaypoints.Find(Function(i) i.Type = FPWaypointType.Runway)
            If AFR IsNot Nothing Then Appr.ActiveWaypoints.Remove(AFR)
            ' Cleared here and reassigned below once a transition waypoint has been chosen.
            STARPln.ApproachTransitionWaypoint = Nothing
            Dim IAF As FPWpt = Appr.ActiveWaypoints.Item(0)
            Dim iAngleToIAF As Integer = Appr.ActiveWaypoints.Item(1).Track
            Dim ApproachTransitionWpt As FPWpt = Nothing
            ' Walks back from the STAR's last waypoint and stops at the first one whose inbound
            ' track is within 60 degrees of the course from it to the IAF. For example, inbound
            ' 090 with a course to the IAF of 130 gives 40 and is chosen, while 170 gives 80 and
            ' the walk continues. The loop ends at index 1 because each track needs the previous
            ' waypoint.
            For i2 As Integer = STARPln.ActiveWaypoints.Count - 1 To 1 Step -1 'find wpt on Star from which a vector can be thrown
                ' Each examined STAR waypoint keeps this inbound magnetic track, so the STAR plan
                ' is updated even for waypoints that are not chosen.
                STARPln.ActiveWaypoints.Item(i2).Track = Geo.GetMagneticCourseDegrees(STARPln.ActiveWaypoints.Item(i2 - 1).Position,
                                                               STARPln.ActiveWaypoints.Item(i2).Position, Appr.Airport.MagVar.Value)  'gives a ref used below
                ApproachTransitionWpt = STARPln.ActiveWaypoints.Item(i2)
                Dim iTrackIAF As Integer = Geo.GetMagneticCourseDegrees(ApproachTransitionWpt.Position, IAF.Position, Appr.Airport.MagVar.Value)
                fBearingDifference = Geo.TurnToBearingDegrees(STARPln.ActiveWaypoints.Item(i2).Track, iTrackIAF)
                If Math.Abs(fBearingDifference) < 60 Then
                    Exit For
                End If
            Next
            ' A one-waypoint STAR never enters the loop, and a walk with no turn under 60 degrees
            ' ends on index 1. Both cases fall back to the STAR's last waypoint.
            If ApproachTransitionWpt Is Nothing OrElse Math.Abs(fBearingDifference) >= 60 Then
                ApproachTransitionWpt = STARPln.ActiveWaypoints.Last
            End If
            If ApproachTransitionWpt IsNot Nothing Then
                ' this inserts IAF at current position - and should not be here
                FAprp = PrepareApproachToDisplayVectorsToIAF(Appr, ApproachTransitionWpt.Position, iAltitude)
                STARPln.ApproachTransitionWaypoint = ApproachTransitionWpt
                Dim w1 As FPWpt = FAprp.ActiveWaypoints(0)

            End If
        Else
            If CurrentPosition IsNot Nothing Then
                FAprp = PrepareApproachToDisplayVectorsToIAF(Appr, CurrentPosition, iAltitude)
            End If
        End If

        ' No STAR and no current position leaves nothing to display.
        If FAprp Is Nothing Then Return Nothing

        ' ---------------------------------------------------------------------------------------------------------------------------------------
        ' WPTs on FPP Appr wpts can overlap with STAR or wpts on waypoint editor [e.g..when using fix first used to construct a vector
        ' ---------------------------------------------------------------------------------------------------------------------------------------
        If CurrentPosition IsNot Nothing Then
            Dim FAF0 As FPWpt = FAprp.ActiveWaypoints(0)
            ' A synthetic FAF is only added when the returned plan starts with the IAF
            ' placeholder. It copies that waypoint's altitude data so the vector leg keeps the
            ' same constraints.
            If FAF0.Identifier = gcIAF Then ' create new FP with no name - dyn Appr wpt 0 will always be Trk/Hdg line   
                Dim FAF As New FPWpt With {.Identifier = gcFAF, .Via = ViaType.Direct}
                FAF.Name = FAF.Identifier
                FAF.TargetAltitudeCalculated = False
                FAF.TargetAltitude = FAF0.TargetAltitude
                FAF.AltitudeConstraint = FAF0.AltitudeConstraint
                FAF.FirstAltitude = FAF0.FirstAltitude
                FAF.MagVar = Appr.Airport.MagVar.Value
                '2. move original FAF3 back to a point between pos and FAF0
                Dim dist As Single = CurrentPosition(FAF0.Position)
                If dist > gVectorLegDistance Then
                    dist -= gVectorLegDistance
                Else
                    dist /= 2
                End If
                ' The point is projected from the current position along the true course toward
                ' FAF0, so it lies on the straight line between them.
                FAF.Position = Geo.GetLatLonOfRadialDistanceNM(CurrentPosition, GetTrueCourseDegrees(CurrentPosition, FAF0.Position), dist)
                FAprp.ActiveWaypoints.Insert(0, FAF)
                FAF0 = FAF
            End If

            ' Create a wpt 'Current Pos' with no name at the current position as APPR wpt 0
            Dim CurrWpt As New FPWpt With {.Position = CurrentPosition, .Name = "Current Pos", .Identifier = gPPosWpt, .Via = ViaType.Direct,
                                           .Type = FPWaypointType.UserDefined, .OwnerType = FPWptOwnerType.Temporary, .MagVar = Appr.Airport.MagVar.Value}
            ' Inserted last at index 0, so the current position precedes the synthetic FAF.
            FAprp.InsertWptIntoActiveApproachRoute(0, CurrWpt)
        End If

        ' If not already done from STAR then set track and dist which are used in Nav Calc
        For i As Integer = 1 To FAprp.ActiveWaypoints.Count - 1
            ' Recomputes every inbound track from the previous waypoint. Index 0 has no
            ' predecessor and keeps its own track.
            FAprp.ActiveWaypoints.Item(i).Track = GetMagneticCourseDegrees(FAprp.ActiveWaypoints.Item(i - 1).Position,
                                                           FAprp.ActiveWaypoints.Item(i).Position, FAprp.Airport.MagVar.Value)
        Next

        Return FAprp

    End Function

    ''' <summary>
    ''' Converts legs in order into waypoints, labelling vector-type legs with
    ''' gcVectorWptIdentifierPrefix plus a course or altitude.
    ''' </summary>
    Public Function CreateFPRoute(ByVal Wpts As List(Of TERP_Leg), IncludeMissedAppr As Boolean,
                                  OwnerType As FPWptOwnerType, MagVar As Single) As List(Of FPWpt)
        ' used by GuidanceWindow; VectorDetailsWindow,InvestigateRouteWindow, InvestigateRouteWindowPBD
        ' NOTE IF FP.Wpt variable are added Terp_leg holding SaaMapWindow will need updating
        Dim FpWpts As New List(Of FPWpt)
        ' An empty leg list yields an empty route rather than Nothing.
        If Wpts.Count = 0 Then Return FpWpts
        Dim Wpt As FPWpt = Nothing
        For Each LegWpt In Wpts
            Wpt = New FPWpt(LegWpt) With {.OwnerType = OwnerType, .MagVar = MagVar}
            ' Heading legs get a blank identifier. Vector legs get the prefix plus the magnetic
            ' course or first altitude, and DME or course legs get navaid/distance. Any other type
            ' keeps the leg's own identifier.
            Select Case LegWpt.Type
                Case TERPLegType.Heading__To_Altitude, TERPLegType.Heading__To_Fix, TERPLegType.Heading__To_Manual_Termination
                    Wpt.Identifier = ""
                Case TERPLegType.If__Initial_Fix
                    Wpt.Identifier = "IF"
                Case TERPLegType.Heading__To_Next_Course, TERPLegType.Final_Approach_Fix_At_Range_From_Navaid,
                     TERPLegType.Final_Approach_Point_At_Altitude__From_Navaid, TERPLegType.Heading__To_Fix_And_Procedure_Turn
                    Wpt.Identifier = gcVectorWptIdentifierPrefix & LegWpt.MagCourse
                Case TERPLegType.Heading__To_Altitude_TerminationMP, TERPLegType.Course__To_Altitude, TERPLegType.Course_Reversal
                    Wpt.Identifier = gcVectorWptIdentifierPrefix & LegWpt.FirstAltitude
                Case TERPLegType.Course_to_fix, TERPLegType.Course__To_DME_Distance, TERPLegType.Fix__To_DME_Distance
                    Wpt.Identifier = LegWpt.NavaidIdentifier & "/" & LegWpt.DistanceNM
                Case TERPLegType.Waypoint
                    Wpt.Identifier = LegWpt.NavaidIdentifier
                Case Else
                    Wpt.Identifier = LegWpt.Identifier
            End Select
            FpWpts.Add(Wpt)
            ' if check is not added then a MAP from a NivPBD Appr tries to create an entire Miss Appr Route 
            If LegWpt.Identifier IsNot Nothing AndAlso LegWpt.Identifier.StartsWith(gcMissApprRoute) AndAlso Not IncludeMissedAppr Then
                Exit For
            End If

        Next

        Return FpWpts

    End Function


    ''' <summary>
    ''' Unlike CreateFPRoute, this keeps every leg, including missed-approach legs. Each waypoint is
    ''' stamped with the owner, via name and magnetic variation, and Tag holds the source leg.
    ''' </summary>
    Public Function AddFPWaypoints(ByVal Wpts As List(Of TERP_Leg), ByVal OwnerType As FPWptOwnerType,
                                   ByVal ViaName As String, MagVar As Single, ByVal Owner As Object) As List(Of FPWpt)
        ' used by GuidanceWindow; VectorDetailsWindow,InvestigateRouteWindow, InvestigateRouteWindowPBD
        Dim FpWpts As New List(Of FPWpt)
        For Each LegWpt In Wpts
            Dim Wpt As FPWpt = New FPWpt(LegWpt) With {.Owner = Owner, .OwnerType = OwnerType, .Via = ViaName, .Tag = LegWpt,
                                          .Position = LegWpt.Position, .Type = FPWaypointType.TERP_Leg, .MagVar = MagVar}
            ' Dont use GetFP_WptSpeedAndAltitudeConstraintText since using Legtype not ProcLegType
            If LegWpt.SpeedConstraint IsNot Nothing Then
                Wpt.SpeedConstraint = CType(LegWpt.SpeedConstraint, SpeedConstraint)
                Wpt.FirstSpeed = LegWpt.FirstSpeed
                Wpt.SecondSpeed = LegWpt.SecondSpeed
                Wpt.TargetSpeed = LegWpt.FirstSpeed
            ElseIf LegWpt.SecondSpeed IsNot Nothing Then
                Wpt.SecondSpeed = LegWpt.SecondSpeed
            End If
            ' A zero or missing altitude constraint leaves the waypoint's altitude fields
            ' untouched.
            If LegWpt.AltitudeConstraint IsNot Nothing AndAlso LegWpt.AltitudeConstraint > 0 Then
                Wpt.AltitudeConstraint = CType(LegWpt.AltitudeConstraint, AltitudeConstraint)
                Wpt.FirstAltitude = LegWpt.FirstAltitude
                Wpt.SecondAltitude = LegWpt.SecondAltitude
            End If

            ' The mapping differs from CreateFPRoute. Manual-termination legs are treated as an IF
            ' and flagged ManualTermination, and heading-to-fix legs become "FinalApprFix" named
            ' by bearing. Fix-to-DME legs fall through to the leg identifier.
            Select Case LegWpt.Type
                Case TERPLegType.Heading__To_Altitude
                    Wpt.Identifier = ""
                Case TERPLegType.If__Initial_Fix, TERPLegType.Heading__To_Manual_Termination
                    Wpt.Identifier = "IF"
                    Wpt.Name = gcIFFPWpt ' used in APPR Plan
                    Wpt.ManualTermination = True
                Case TERPLegType.Final_Approach_Fix_At_Range_From_Navaid, TERPLegType.Final_Approach_Point_At_Altitude__From_Navaid
                    Wpt.Identifier = "FinalApprFix"
                    Wpt.Name = gcHDGDirRadOut & LegWpt.MagCourse
                Case TERPLegType.Heading__To_Fix_And_Procedure_Turn, TERPLegType.Heading__To_Next_Course
                    Wpt.Identifier = "FinalApprFix"
                    Wpt.Name = gcDirectHeadingWpt & LegWpt.WPtBearing
                Case TERPLegType.Heading__To_Altitude_TerminationMP, TERPLegType.Course__To_Altitude, TERPLegType.Course_Reversal
                    ' When the leg has no magnetic course the identifier is blank, and the
                    ' altitude goes into the name.
                    Wpt.Identifier = CStr(IIf(LegWpt.MagCourse.HasValue, gcHDGDirRadOut & LegWpt.MagCourse, ""))
                    Wpt.Name = gcHDGDirAlt & LegWpt.FirstAltitude
                Case TERPLegType.Course_to_fix, TERPLegType.Course__To_DME_Distance
                    Wpt.Identifier = LegWpt.NavaidIdentifier & "/" & LegWpt.DistanceNM
                Case Else
                    Wpt.Identifier = LegWpt.Identifier
            End Select
            FpWpts.Add(Wpt)
        Next

        Return FpWpts
    End Function

End Module
