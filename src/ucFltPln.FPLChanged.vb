' Reacts to a change of the flight plan currently selected in bsFltPln by reconciling its SID,
' STAR and approach choices with the global ATC and forced-runway flags. It then sets up departure
' and arrival operations, taking a VFR path or an awaited IFR path. Next it validates the plan and
' rebinds it and its route to the UI. It places the route cursor and the GPS next waypoint
' according to whether the aircraft is on the ground, and notifies the GPS. Finally it warns when
' any active procedure has an at-or-above constraint higher than the cruise altitude.
Option Strict On

Imports GMap.NET.WindowsForms.ToolTips
Imports GMap.NET.WindowsForms.Markers

Partial Public Class ucFltPln
    Inherits UserControl

#Region "Event Handlers"
    Private Async Sub FltPlan_FPLChanged()
        If bsFltPln.Current IsNot Nothing Then
            Try
                Dim fltPln As FltPlan = CType(bsFltPln.Current, FltPlan)
                ' If either airport is missing, procedure setup is skipped, but validation and
                ' rebinding below still run.
                If Not (fltPln Is Nothing OrElse fltPln.DestinationAirport Is Nothing OrElse fltPln.DepartureAirport Is Nothing) Then
                    Cursor = Cursors.WaitCursor
                    ' When the pilot is forced to select runways, every existing procedure
                    ' selection is left untouched.
                    If Not gForcePilotRunwaySelect Then
                        'If we are not forcing a rwy assignment... but assigning SIDs...   deselect active SID
                        If Not gForceDepRwy AndAlso gATCAssignSIDs Then
                            fltPln.ActiveSIDPlan = Nothing
                        End If


                        ' With no forced arrival runway, the approach is cleared when ATC assigns
                        ' approaches. The STAR is cleared when ATC assigns STARs or the plan is
                        ' VFR.
                        If Not gForceArrRwy Then
                            If gATCAssignsApproaches Then
                                fltPln.ActiveApproachPlan = Nothing
                            End If
                            If gATCAssignsSTARs OrElse fltPln.Type = FlightPlanType.VFR Then
                                fltPln.SetActiveSTARPlan(Nothing)
                            End If
                        Else
                            ' With a forced arrival runway, a STAR whose runway differs from the
                            ' approach's runway is re-matched to the approach runway. If ATC does
                            ' not assign STARs, the STAR is dropped instead.
                            If Not fltPln.ActiveApproachPlan Is Nothing Then
                                If Not fltPln.ActiveSTARPlan Is Nothing Then
                                    If fltPln.ActiveSTARPlan.RunwayName <> fltPln.ActiveApproachPlan.RunwayName Then
                                        If gATCAssignsSTARs Then
                                            Dim prevSTARPlan = fltPln.ActiveSTARPlan
                                            fltPln.SetActiveSTARPlan(fltPln.DestinationAirport.GetSTARPlan(fltPln.ActiveSTARPlan.Name, fltPln.ActiveApproachPlan.RunwayName, fltPln.ActiveSTARPlan.EnrouteTransitionName))
                                            'alternatively do Not find a STAR with the same enroute transition
                                            If fltPln.ActiveSTARPlan Is Nothing Then
                                                ' Runs only when no STAR with the same name and
                                                ' transition exists for the approach runway.
                                                fltPln.SetActiveSTARPlan(fltPln.DestinationAirport.GetEquivalentSTARPlan(fltPln.ActiveApproachPlan.RunwayName, prevSTARPlan.Name, prevSTARPlan.EnrouteTransitionName, fltPln))
                                            End If
                                        Else
                                            fltPln.SetActiveSTARPlan(Nothing)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' VFR plans ignore the SID/STAR/approach settings and get a traffic-pattern
                    ' approach instead.
                    If fltPln.Type = FlightPlanType.VFR Then
                        'Set up VFR departure ops at the dep airport
                        fltPln.DepartureAirport.SetUpVFRDepartureOperations("", False)

                        'Set up VFR arrival ops for the dest airport
                        fltPln.DestinationAirport.SetUpVFRArrivalOperations(fltPln.DepartureAirport.Position, "")

                        'Update the dest VFR pattern's first wpt's PrevWpt property to be the last route wpt
                        If fltPln.ActiveRouteWpts.Count > 0 Then
                            'set the destination VFR pattern base leg's prev wpt to be the last wpt of the intermediate route
                            If fltPln.DestinationAirport.ActiveVFRPattern IsNot Nothing Then
                                ' Chains the pattern's entry waypoint to the last intermediate
                                ' route waypoint, so the leg into the pattern starts there.
                                fltPln.DestinationAirport.ActiveVFRPattern.ActiveWaypoints.First.PreviousWaypoint = fltPln.ActiveRouteWpts.Last
                            End If
                            Dim prevPos As GeoPoint = fltPln.ActiveRouteWpts.Last.Position
                        Else
                            'The route is from the dep airport to the dest airport
                            'Set the destination VFR pattern base leg's prev wpt to be the dest route
                            If fltPln.DestinationAirport.ActiveVFRPattern IsNot Nothing Then
                                ' With no intermediate waypoints, the pattern entry is chained to
                                ' the first route entry instead.
                                fltPln.DestinationAirport.ActiveVFRPattern.ActiveWaypoints.First.PreviousWaypoint = fltPln.Route.First
                            End If
                            Dim prevPos As GeoPoint = fltPln.DepartureAirport.Position
                        End If

                        'Disregard all other settings and automatically assign the VFR pattern

                        Dim vfrPattern As TrafficPattern = fltPln.DestinationAirport.ActiveVFRPattern
                        ' Replaces any approach with one built from the destination's active VFR
                        ' pattern.
                        fltPln.ActiveApproachPlan = New ApproachPlan(vfrPattern)
                    Else
                        'VFRs are already handled above
                        fltPln.DepartureAirport.SetUpForIFRDeparture(fltPln, gATCAssignSIDs, Nothing, False)
                        ' Departure setup runs before arrival setup; awaiting the arrival setup
                        ' means validation and binding see its result.
                        Dim foo As Boolean = Await SetUpArrivalAirportAsync(fltPln.DestinationAirport, fltPln, True, True, "", True, "")
                    End If
                End If

                fltPln.Validate(True, 0, False)
                If fltPln.IsValidated Then btnFPLValidate.ForeColor = Color.Lime
                ' bsRoute is bound through bsFltPln with DataMember "Route", so the route list
                ' follows the current plan.
                bsFltPln.DataSource = fltPln
                UIBindingSourceAction(bsFltPln, Sub(bs As BindingSource) bs.ResetBindings(False))
                bsRoute.DataSource = bsFltPln
                bsRoute.DataMember = "Route"

                UIBindingSourceAction(bsRoute, Sub(bs As BindingSource) bs.ResetBindings(False))

                ' On the ground or with no aircraft, the second route entry becomes the selected
                ' row and the GPS next waypoint. Airborne, the GPS keeps its next waypoint and the
                ' list is moved to it.
                bsRoute.Position = 0
                If gAcft Is Nothing OrElse gAcft.OnGround Then
                    bsRoute.Position = 1
                    gGPS.NextWaypoint = CType(bsRoute.Current, FPWpt)
                Else
                    bsRoute.Position = bsRoute.IndexOf(gGPS.NextWaypoint)
                End If
                ' Called after the route position is settled, so the GPS receives the plan
                ' together with its updated next waypoint.
                gOnGPSFlightPlanChanged(fltPln)
                If Not fltPln.ActiveSTARPlan Is Nothing Then
                    If fltPln.ActiveSTARPlan.AtOrAboveAltitudeConstraints.Count > 0 Then
                        ' Example: STAR constraints {5000, 8000} and cruise 7000 give a maximum of
                        ' 8000, which is above 7000, so the user is warned. The dialog only offers
                        ' OK, so the response changes nothing.
                        Dim cruiseCeiling As Integer = fltPln.ActiveSTARPlan.AtOrAboveAltitudeConstraints.Max
                        If cruiseCeiling > fltPln.CruiseAltitude Then
                            Dim response As DialogResult = MessageBox.Show(Me, "STAR has" & cruiseCeiling & "ft.; request adjusting the cruise altitude?", "Request adjusting cruise altitude", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        End If
                    End If
                End If
                ' Same check for the approach's at-or-above constraints.
                If Not fltPln.ActiveApproachPlan Is Nothing Then
                    If fltPln.ActiveApproachPlan.AtOrAboveAltitudeConstraints.Count > 0 Then
                        Dim cruiseCeiling As Integer = fltPln.ActiveApproachPlan.AtOrAboveAltitudeConstraints.Max
                        If cruiseCeiling > fltPln.CruiseAltitude Then
                            Dim response As DialogResult = MessageBox.Show(Me, "Approach has" & cruiseCeiling & "ft.; request adjusting the cruise altitude?", "Request adjusting cruise altitude", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        End If
                    End If
                End If
                ' Same check for the SID's at-or-above constraints.
                If Not fltPln.ActiveSIDPlan Is Nothing Then
                    If fltPln.ActiveSIDPlan.AtOrAboveAltitudeConstraints.Count > 0 Then
                        Dim cruiseCeiling As Integer = fltPln.ActiveSIDPlan.AtOrAboveAltitudeConstraints.Max
                        If cruiseCeiling > fltPln.CruiseAltitude Then
                            Dim response As DialogResult = MessageBox.Show(Me, "SID has " & cruiseCeiling & "ft.; request adjusting the cruise altitude?", "Request adjusting cruise altitude", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        End If
                    End If
                End If

            Catch exx As Exception
                ' Any failure in setup, validation or binding is shown here, and the plan keeps
                ' whatever changes were already made.
                MessageBox.Show(Me, exx.Message, "Flight plan update", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Finally
                ' Restores the cursor on success or error, after the awaited arrival setup has
                ' finished.
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region

End Class
