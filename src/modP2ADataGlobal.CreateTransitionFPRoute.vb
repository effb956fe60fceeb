' Turns the legs of an approach transition into the flight-plan waypoint list that the caller
' draws or flies, by expanding arc and hold legs into arc point lists and copying each other leg
' as a single waypoint. Each leg's kind is chosen from its own type and the types of its
' neighbours, so one leg's handling depends on the leg before it and the leg after it. Navaid and
' arc-centre positions are looked up through FlightData by fix id. The hold legs read the first
' leg of the transition's final approach. They can also write a chosen turn direction back onto
' the transition's own leg objects.
Imports P2A2021
Imports System.Data.SqlClient
Imports P2ACore
Imports P2A2021.P2ADataContext

Partial Public Module modP2ADataGlobal
    ''' <summary>
    ''' Builds the flight-plan waypoints for every leg of the transition. All legs but the last are
    ''' handled in the loop. The last leg is handled after it, using the final approach where
    ''' needed. An empty leg list returns an empty route. A list with one leg gives that leg alone,
    ''' from the final block.
    ''' </summary>
    Public Function CreateTransitionFPRoute(ApprTran As APPRTransition) As List(Of FPWpt)
        ' The list is filled in leg order, so arc points and single waypoints stay in the order in
        ' which the legs are flown.
        Dim Fp As New List(Of FPWpt)
        If ApprTran.TERP_Legs.Count > 0 Then
            With ApprTran.TERP_Legs
                Dim AptMagVar = ApprTran.Airport.MagVar
                ' The bound stops one short of the last leg, so that ElementAtOrDefault(i + 1)
                ' always finds a real leg inside the loop.
                For i As Integer = 0 To .Count - 2
                    Select Case .ElementAtOrDefault(i).Type
                        Case WaypointType.AF_ArcToFix_DMEArc
                            Dim navObj = FlightData.GetNavFixByID(.ElementAtOrDefault(i).NavaidNavFix_Id) '//or if the Represented navaid type is the arc center then the Navaid_NavFix_ID is the arc center AND the arc start radial and end radials are with respect to the arc center navaid
                            Dim ctrTrueTrack = Geo.GetTrueCourseDegrees(navObj.Position, .ElementAtOrDefault(i).Position)
                            ' Adding 360 before Mod 360 keeps the sum in the range 0 to 359 for a
                            ' negative variation, e.g. course 5 with variation -10 gives (5 - 10 +
                            ' 360) Mod 360 = 355, and course 350 with variation 15 gives 725 Mod
                            ' 360 = 5.
                            Dim ArcTo = CreateDMEArcRoute(.ElementAtOrDefault(i), navObj.Position, NormalizedHeading((.ElementAtOrDefault(i).MagCourse + navObj.MagVar + 360) Mod 360), .ElementAtOrDefault(i).TurnDirection, (.ElementAtOrDefault(i).WPtBearing + navObj.MagVar + 360) Mod 360, .ElementAtOrDefault(i).WPDistance, 4, ApprTran.Airport.MagVar)
                            Fp.AddRange(ArcTo)
                        Case WaypointType.RF_RadiusToFix
                            Dim arcCenterObj = FlightData.GetNavFixByID(.ElementAtOrDefault(i).ArcCenterFix_Id)
                            ' The radius-to-fix arc runs from the previous leg's position to this
                            ' leg's position around the looked-up centre fix, so this case takes
                            ' the preceding leg as the arc start.
                            Fp.AddRange(CreateDMEArcRoute(.ElementAtOrDefault(i), arcCenterObj.Position, .ElementAtOrDefault(i - 1).Position, .ElementAtOrDefault(i).Position, .ElementAtOrDefault(i).Radius, .ElementAtOrDefault(i).TurnDirection, 4, ApprTran.Airport.MagVar, True))
                        Case WaypointType.VR_HoldVR
                            Dim magRadial = (.ElementAtOrDefault(i).MagCourse + AptMagVar + 360) Mod 360 'Needed, to convert from FAA database true bearing value to the magnetic value required to being tested and used
                            ' Inside the loop a next leg always exists, so the final approach's
                            ' first leg is used here only if the count check fails.
                            Dim exitPos = If(.Count > (i + 1), .ElementAtOrDefault(i + 1).Position, ApprTran.FINALApproach.TERP_Legs.First.Position)
                            Dim ExitR As GeoPoint
                            Dim ExitDist As Integer
                            ' When the exit point differs from the hold fix, the arc ends 80% of
                            ' the way from the fix toward it. When they coincide, the fix itself
                            ' is the end and a radius of 3 is used.
                            If Not exitPos.Matches(.ElementAtOrDefault(i).Position) Then
                                ExitR = Geo.GetIntermediatePoint(.ElementAtOrDefault(i).Position, exitPos, 0.8F)
                                ExitDist = ExitR(.ElementAtOrDefault(i).Position)
                            Else
                                ExitR = .ElementAtOrDefault(i).Position
                                ExitDist = 3
                            End If
                            ' The arc centre lies ExitDist away from the hold fix along the
                            ' magnetic radial, e.g. radial 88 with ExitDist 3 puts it 3 NM out on
                            ' 088.
                            Dim arcCenterPos = Geo.GetLatLonOfRadialDistanceNM(.ElementAtOrDefault(i).Position, magRadial, ExitDist)
                            Dim arcStPos = .ElementAtOrDefault(i).Position

                            ' A turn already marked Left or Right is kept. Any other value is
                            ' replaced on the leg object itself, so the input transition is
                            ' changed and a second call sees the stored direction.
                            Select Case .ElementAtOrDefault(i).TurnDirection
                                Case TurnDirection.Left, TurnDirection.Right
                                Case Else
                                    ' The turn is derived by comparing the radial with the
                                    ' magnetic course from the arc centre to the airport.
                                    .ElementAtOrDefault(i).TurnDirection = Geo.TurnToBearingTurnDirection(magRadial, Geo.GetMagneticCourseDegrees(arcCenterPos, ApprTran.Airport.Position, AptMagVar))
                            End Select
                            ' The arc starts at the hold fix, turns about the derived centre and
                            ' ends at ExitR, with ExitDist as its radius.
                            Fp.AddRange(CreateDMEArcRoute(.ElementAtOrDefault(i), arcStPos, arcCenterPos, ExitR, ExitDist, .ElementAtOrDefault(i).TurnDirection, 4, AptMagVar, True))
                        Case Else
                            ' A leg followed by an arc leg gets special handling below. Any other
                            ' leg becomes one plain waypoint here.
                            If Not {WaypointType.AF_ArcToFix_DMEArc, WaypointType.RF_RadiusToFix}.Contains(CType(.ElementAtOrDefault(i + 1).Type, WaypointType)) Then
                                Dim WptItem = New FPWpt(.ElementAtOrDefault(i)) With {
                                    .MagVar = AptMagVar
                                }
                                ' A stored magnetic course wins. Otherwise the track is the course
                                ' from the previous leg's position, and the first leg, having no
                                ' previous position, keeps the default track.
                                If .ElementAtOrDefault(i).MagCourse IsNot Nothing Then
                                    WptItem.Track = .ElementAtOrDefault(i).MagCourse
                                Else
                                    If i > 0 AndAlso .ElementAtOrDefault(i - 1).Position IsNot Nothing AndAlso .ElementAtOrDefault(i).Position IsNot Nothing Then WptItem.Track = Geo.GetMagneticCourseDegrees(.ElementAtOrDefault(i - 1).Position, .ElementAtOrDefault(i).Position, AptMagVar)
                                End If
                                ' The distance is measured from the previous leg. The first leg,
                                ' or one missing a position, gets 0.
                                If i > 0 AndAlso .ElementAtOrDefault(i - 1).Position IsNot Nothing AndAlso .ElementAtOrDefault(i).Position IsNot Nothing Then
                                    WptItem.TrackDistance = Geo.GetDistanceNM(.ElementAtOrDefault(i - 1).Position, .ElementAtOrDefault(i).Position)
                                Else
                                    WptItem.TrackDistance = 0
                                End If
                                Fp.Add(WptItem)
                            Else
                                ' A leg that both follows an arc and precedes an arc is itself
                                ' built as an arc of the same kind as the one before it, using
                                ' this leg's own centre fix or navaid.
                                If i > 0 AndAlso .ElementAtOrDefault(i - 1).Type = WaypointType.RF_RadiusToFix Then
                                    Dim arcCenterObj = FlightData.GetNavFixByID(.ElementAtOrDefault(i).ArcCenterFix_Id)
                                    Fp.AddRange(CreateDMEArcRoute(.ElementAtOrDefault(i), arcCenterObj.Position, .ElementAtOrDefault(i - 1).Position, .ElementAtOrDefault(i).Position, .ElementAtOrDefault(i).Radius, .ElementAtOrDefault(i).TurnDirection, 4, AptMagVar, True))
                                ElseIf i > 0 AndAlso .ElementAtOrDefault(i - 1).Type = WaypointType.AF_ArcToFix_DMEArc Then
                                    Dim navObj = FlightData.GetNavFixByID(.ElementAtOrDefault(i).NavaidNavFix_Id) '//or if the Represented navaid type is the arc center then the Navaid_NavFix_ID is the arc center AND the arc start radial and end radials are with respect to the arc center navaid
                                    Dim ctrTrack = Geo.GetMagneticCourseDegrees(navObj.Position, .ElementAtOrDefault(i).Position, AptMagVar)
                                    ' This is the same conversion as the arc-to-fix case above,
                                    ' but without NormalizedHeading on the start course.
                                    Dim ArcTo = CreateDMEArcRoute(.ElementAtOrDefault(i), navObj.Position, (.ElementAtOrDefault(i).MagCourse + navObj.MagVar + 360) Mod 360, .ElementAtOrDefault(i).TurnDirection, (.ElementAtOrDefault(i).WPtBearing + navObj.MagVar + 360) Mod 360, .ElementAtOrDefault(i).WPDistance, 4, AptMagVar)
                                    Fp.AddRange(ArcTo)
                                Else
                                    ' The same plain waypoint is built as in the branch above when
                                    ' the previous leg is neither kind of arc.
                                    Dim WptItem = New FPWpt(.ElementAtOrDefault(i)) With {.MagVar = AptMagVar}
                                    If .ElementAtOrDefault(i).MagCourse IsNot Nothing Then
                                        WptItem.Track = .ElementAtOrDefault(i).MagCourse
                                    Else
                                        If i > 0 AndAlso .ElementAtOrDefault(i - 1).Position IsNot Nothing AndAlso .ElementAtOrDefault(i).Position IsNot Nothing Then WptItem.Track = Geo.GetMagneticCourseDegrees(.ElementAtOrDefault(i - 1).Position, .ElementAtOrDefault(i).Position, AptMagVar)
                                    End If
                                    If i > 0 AndAlso .ElementAtOrDefault(i - 1).Position IsNot Nothing AndAlso .ElementAtOrDefault(i).Position IsNot Nothing Then
                                        WptItem.TrackDistance = Geo.GetDistanceNM(.ElementAtOrDefault(i - 1).Position, .ElementAtOrDefault(i).Position)
                                    Else
                                        WptItem.TrackDistance = 0
                                    End If
                                    Fp.Add(WptItem)
                                End If
                            End If

                    End Select
                Next
                ' The outer check already ensures at least one leg. For a one-leg list the loop
                ' does not run, and that leg is handled only here.
                If .Count > 0 Then
                    Select Case .Last.Type
                        Case WaypointType.AF_ArcToFix_DMEArc
                            Dim navObj = FlightData.GetNavFixByID(.Last.NavaidNavFix_Id) '//or if the Represented navaid type is the arc center then the Navaid_NavFix_ID is the arc center AND the arc start radial and end radials are with respect to the arc center navaid
                            Dim ctrTrueTrack = Geo.GetTrueCourseDegrees(navObj.Position, .Last.Position)
                            ' Unlike the loop's arc-to-fix case, the start course is passed
                            ' without NormalizedHeading.
                            Dim ArcTo = CreateDMEArcRoute(.Last, navObj.Position, (.Last.MagCourse + navObj.MagVar + 360) Mod 360, (.Last.TurnDirection), (.Last.WPtBearing + navObj.MagVar + 360) Mod 360, .Last.WPDistance, 4, AptMagVar)
                            Fp.AddRange(ArcTo)
                        Case WaypointType.RF_RadiusToFix
                            Dim arcCenterObj = FlightData.GetNavFixByID(.Last.ArcCenterFix_Id)
                            ' The start point is the second-to-last leg, i.e. the leg just before
                            ' the last.
                            Fp.AddRange(CreateDMEArcRoute(.Last, arcCenterObj.Position, .ElementAtOrDefault(.Count - 2).Position, .Last.Position, .Last.Radius, .Last.TurnDirection, 4, AptMagVar, True))

                        Case WaypointType.VR_HoldVR
                            Dim magRadial = (.Last.MagCourse + AptMagVar + 360) Mod 360 'Needed, to convert from FAA database true bearing value to the magnetic value required to being tested and used

                            ' The last hold always exits toward the first leg of the final
                            ' approach, since no further transition leg exists.
                            Dim exitPos = ApprTran.FINALApproach.TERP_Legs.First.Position
                            Dim ExitR As GeoPoint
                            Dim ExitDist As Integer
                            ' The 80% end point and the radius of 3 are chosen exactly as for a
                            ' hold inside the loop.
                            If Not exitPos.Matches(.Last.Position) Then
                                ExitR = Geo.GetIntermediatePoint(.Last.Position, exitPos, 0.8F)
                                ExitDist = ExitR(.Last.Position)
                            Else
                                ExitR = .Last.Position
                                ExitDist = 3
                            End If
                            Dim ArcCenT = Geo.GetLatLonOfRadialDistanceNM(.Last.Position, magRadial, ExitDist)
                            Dim arcStP = .Last.Position
                            Select Case .Last.TurnDirection
                                Case TurnDirection.Left, TurnDirection.Right
                                Case Else
                                    ' As in the loop, a missing Left/Right turn is computed and
                                    ' stored on the last leg itself.
                                    .Last.TurnDirection = Geo.TurnToBearingTurnDirection(magRadial, Geo.GetMagneticCourseDegrees(ArcCenT, ApprTran.Airport.Position, AptMagVar))
                            End Select
                            Fp.AddRange(CreateDMEArcRoute(.Last, arcStP, ArcCenT, ExitR, ExitDist, .Last.TurnDirection, 4, AptMagVar, True))

                        Case Else
                            ' Only the last leg is skipped when its position is null or empty.
                            ' Legs inside the loop are added without this check.
                            If .Last.Position IsNot Nothing AndAlso Not .Last.Position.IsEmpty Then
                                Dim WptItem = New FPWpt(.Last) With {.MagVar = AptMagVar}
                                If .Last.MagCourse IsNot Nothing Then
                                    WptItem.Track = .Last.MagCourse
                                Else
                                    ' The track falls back to the course from the second-to-last
                                    ' leg only when there are at least two legs.
                                    If .Count > 1 AndAlso .ElementAtOrDefault(.Count - 2).Position IsNot Nothing AndAlso .Last.Position IsNot Nothing Then WptItem.Track = Geo.GetMagneticCourseDegrees(.ElementAtOrDefault(.Count - 2).Position, .Last.Position, AptMagVar)
                                End If
                                ' The last leg's position is already known to be set here, so only
                                ' the previous leg's position is checked. A single leg gets
                                ' distance 0.
                                If .Count > 1 AndAlso .ElementAtOrDefault(.Count - 2).Position IsNot Nothing Then
                                    WptItem.TrackDistance = Geo.GetDistanceNM(.ElementAtOrDefault(.Count - 2).Position, .Last.Position)
                                Else
                                    WptItem.TrackDistance = 0
                                End If
                                Fp.Add(WptItem)
                            End If
                    End Select
                End If
            End With
        End If
        ' An empty leg list skips all the work above and returns the empty list created at the
        ' start.
        Return Fp
    End Function


End Module
