Imports Pilot2ATC.DataServices.Navdata
Imports P2AData
Imports System.Web.Script.Serialization

Partial Public Class FltPlan

#Region "Public Methods"

	''' <summary>
	''' Only single-line route text is parsed. If a second non-blank line follows, the route is
	''' rebuilt from the current plan unchanged and True is returned.
	''' </summary>
	Public Function ImportFlightAwareFltPlan(Text As String) As Boolean

		Dim Dep, Dest As String

		Try
			Dim rdr As New IO.StringReader(Text)
			Dim line As String = rdr.ReadLine
			' Entries are separated by two or more spaces, so a single space inside an entry stays
			' part of that entry.
			Dim wptarray As List(Of String) = line.Split(New String() {"  "}, System.StringSplitOptions.RemoveEmptyEntries).ToList
			line = rdr.ReadLine
			If Not String.IsNullOrEmpty(line?.Trim) Then
				BuildFPRoute(False)
				Return True
			End If
			wptarray = modP2ADataGlobal.StripEmptyItems(wptarray.ToList)

			DepartureAirportICAOCode = wptarray(0).ToUpper
			' An entry such as "KJFK/04L" gives the airport code before the slash and the runway
			' after it. With no slash, Dep stays Nothing and no runway is chosen.
			If DepartureAirportICAOCode.Contains("/") Then
				'	Changed the Departure Rwy to reflect the Flight Plan user selection

				Dep = DepartureAirportICAOCode.Substring(DepartureAirportICAOCode.IndexOf("/") + 1)
				DepartureAirportICAOCode = DepartureAirportICAOCode.Substring(0, DepartureAirportICAOCode.IndexOf("/"))
			End If

			DepartureAirport = FlightData.GetAirport(DepartureAirportICAOCode, True, True)
			If Not String.IsNullOrEmpty(Dep) Then

				DepartureAirport.UserSelectedDepRwy = DepartureAirport.GetRunway(Dep)
				DepartureAirport.ActiveDepartureRunway = DepartureAirport.UserSelectedDepRwy

			End If

			Dim dfix As New FPWpt(DepartureAirport)

			DestinationAirportICAOCode = wptarray.Last.ToUpper
			If DestinationAirportICAOCode.Contains("/") Then

				Dest = DestinationAirportICAOCode.Substring(DestinationAirportICAOCode.IndexOf("/") + 1)
				DestinationAirportICAOCode = DestinationAirportICAOCode.Substring(0, DestinationAirportICAOCode.IndexOf("/"))
			End If

			DestinationAirport = FlightData.GetAirport(DestinationAirportICAOCode, True, True)
			If Not String.IsNullOrEmpty(Dest) Then

				DestinationAirport.UserSelectedArrRwy = DestinationAirport.GetRunway(Dest)
				DestinationAirport.ActiveArrivalRunway = DestinationAirport.UserSelectedArrRwy

			End If

			Dim waypoint As FPWpt

			' At least two entries are needed here, or the index throws and the outer Catch
			' returns False. The second entry is dropped only when it names a SID at the departure
			' airport.
			Dim sid = FlightData.GetSID(wptarray(1), DepartureAirport)

			If sid IsNot Nothing Then wptarray.RemoveAt(1)

			' This reads the second-to-last entry after any SID removal, so the last entry is
			' always taken as the destination.
			Dim star = FlightData.GetSTAR(wptarray(wptarray.Count - 2), DestinationAirport)

			If star IsNot Nothing Then
				'	the LAST waypoint has to be an Airport so the second to last has to be the last Navigation
				'		Fix - sometimes the Airport procedure is added to the Navigation 'fix' section and
				'				confuses things so need to be certain beforting removing it			

				If FlightData.GetNearestNavFix(wptarray(wptarray.Count - 2).Trim.ToUpper, DestinationAirport.Position) Is Nothing Then
					wptarray.RemoveAt(wptarray.Count - 2)
				End If
			End If

			Dim Aw As Airway
			Dim sVia As String = Nothing
			' The bounds are read once, after the SID and STAR removals. The first and last
			' entries are the airports and are skipped.
			For ptr As Integer = 1 To wptarray.Count - 2

				Dim Pos As GeoPoint

				waypoint = Nothing

				' Each name is looked up nearest the last accepted waypoint, or the departure
				' airport at the start. This picks the right fix when several share an identifier.
				If ActiveRouteWpts.Count > 0 Then
					Pos = ActiveRouteWpts.Last.Position
				Else
					Pos = DepartureAirport.Position
				End If

				Dim NextWpt As NavFix = FlightData.GetNearestNavFix(wptarray(ptr), Pos)
				'		added to cope with Coded Lats and Longs in FlightAware			
				If NextWpt Is Nothing Then

					' A coded point must be longer than six characters and contain both a latitude
					' and a longitude letter.
					If wptarray(ptr).Length > 6 Then

						If (wptarray(ptr).Contains("N") OrElse wptarray(ptr).Contains("S")) AndAlso (wptarray(ptr).Contains("E") OrElse wptarray(ptr).Contains("W")) Then

							Dim pt As GeoPoint = GetNavGeoPointFromLatLong(wptarray(ptr))
							If pt IsNot Nothing Then

								NextWpt = FlightData.GetNavFix(pt)

								If NextWpt IsNot Nothing Then

									waypoint = New FPWpt(NextWpt)
									waypoint.Via = "DCT"

								Else

									' Identifiers longer than 12 characters are cut at the slash.
									' Shorter ones are kept whole as the name of the new point.
									Dim ID As String = wptarray(ptr)
									If ID.Length > 12 Then

										If ID.Contains("/") Then
											ID = ID.Substring(0, ID.IndexOf("/"))

										End If

									End If

									waypoint = New FPWpt
									With waypoint
										.Via = "DCT"

										.Identifier = ID
										.Position = pt

									End With

								End If

							End If

						ElseIf wptarray(ptr).Contains("/") Then
							NextWpt = FlightData.GetNearestNavFix(wptarray(ptr).Substring(0, wptarray(ptr).IndexOf("/")), Pos)

						End If

					End If

				End If

				If NextWpt IsNot Nothing AndAlso NextWpt.Position(Pos) < 600 Then
					'	This waypoint must be within 10 miles of the FD Waypoint (used to be 30 miles)

					If Pos(NextWpt.Position) < 500 OrElse ({"ARP", "CQP", "DST", "NCI"}.Contains(sVia) OrElse (Pos(NextWpt.Position) < 3000 AndAlso sVia IsNot Nothing)) Then waypoint = New FPWpt(NextWpt)

				ElseIf Not wptarray(ptr).Contains("/") Then
					'	just leave the 'via' until the next waypoint is found as will be one						

					If wptarray(ptr).Length < 6 Then sVia = wptarray(ptr)

				End If

				If waypoint IsNot Nothing Then
					' An unresolved short entry seen earlier becomes this waypoint's Via and is
					' cleared once used, so it applies to one leg only.
					If sVia IsNot Nothing Then
						waypoint.Via = sVia
						If waypoint.Via = "DRCT" Then
							waypoint.Via = "DCT"
						Else
							If ActiveRouteWpts.Count > 0 Then
								Dim FlightPlanLastFix = ActiveRouteWpts.Last
								If FlightPlanLastFix IsNot Nothing Then

									Try
										Aw = FlightData.GetAirway(waypoint.Via, FlightPlanLastFix.Identifier, waypoint.Identifier)
										' If the airway lookup fails, only a trace is written. The
										' waypoint is still added as a plain leg.
										If Aw IsNot Nothing Then AddAirway(FlightPlanLastFix.Fix, waypoint.Fix, Aw)

									Catch ex As Exception
										Trace.WriteLine("Error in FPWpt Obj - ImportFlightAwareFltPlan")
										Trace.WriteLine(ex.ToString)

									End Try
								End If
							End If
						End If

						sVia = Nothing

					End If

					' Consecutive entries with the same identifier add only one waypoint.
					If ActiveRouteWpts.Count = 0 OrElse (ActiveRouteWpts.Count > 0 AndAlso waypoint.Identifier <> ActiveRouteWpts.Last.Identifier) Then ActiveRouteWpts.Add(waypoint)

				End If

			Next

			waypoint = New FPWpt(DestinationAirport)
			Route.Add(waypoint)

			BuildFPRoute(False)

			Return True

		Catch ex As Exception
			Trace.WriteLine("Error in FPWpt Obj - ImportFlightAwareFltPlan")
			Trace.WriteLine(ex.ToString)

			Return False

		End Try

	End Function

	Private Function GetNavGeoPointFromLatLong(Pt As String) As GeoPoint

		'	Have a read of this - http://www.ga.gov.au/geodesy/datums/format_dms.jsp

		Dim lat, lon As Single
		Dim slat, slon As String		'	these will be N57 or 004W (or any of these values)			

		' For example "5430N/00500W" is under 13 characters, so it splits into "5430N" and
		' "00500W". A longer entry keeps only the part before the slash.
		If Pt.Contains("/") Then

			'	the smallest Pt (slat and slon) will be N54W005 so is less than 13 		

			If Pt.Length < 13 Then

				Dim ar() As String = Pt.Split("/"c)
				slat = ar(0)
				slon = ar(1)
			Else
				Pt = Pt.Substring(0, Pt.IndexOf("/"))

			End If

		End If

		Dim ptr As Integer

		If String.IsNullOrEmpty(slat) Then

			'	if slat and slon still not initialised, find the point where the lat longs 'start' - use "/" if exists
			'		if it doesn't exist the lat longs continue into following wpt
			'		hence have to use N, S, E, W

			ptr = Pt.IndexOf("N")
			If ptr = -1 Then ptr = Pt.IndexOf("S")
			If ptr = -1 Then Return Nothing

			' Without a slash, the text splits just after the first N, or S if there is none.
			' "5430N00500W" gives "5430N" and "00500W".
			slat = Pt.Substring(0, ptr + 1)
			slon = Pt.Substring(ptr + 1)

		End If

		'	above will ensure that slat and slon are initialised

		Dim bConvert As Boolean = Single.TryParse(slat.Substring(0, slat.Length - 1), lat)
		If bConvert Then bConvert = Single.TryParse(slon.Substring(0, slon.Length - 1), lon)

		If bConvert Then
			' Values too large for degrees are read as degrees and minutes digits. 5430 becomes
			' 54.5 and 500 becomes 5.0, then W makes it -5.0.
			If lat > 90 Then lat = CSng(Math.Truncate(lat / 100) + (lat Mod 100) / 60)
			If lon > 180 Then lon = CSng(Math.Truncate(lon / 100) + (lon Mod 100) / 60)

			If slat.Last = "S" Then lat *= -1

			If slon.Last = "W" Then lon *= -1

			Return New GeoPoint(lat, lon)

		Else
			Return Nothing

		End If

	End Function

	Public Function ImportRealWorldFltPlan(Text As String) As Boolean

		'	For text files generated by Air NavData's Flight Planner

		Try
			Dim rdr As New IO.StringReader(Text)
			Dim line As String = rdr.ReadLine

			Dim wptarray() As String = line.Split(New String() {"  "}, StringSplitOptions.RemoveEmptyEntries)
			' This import starts from an empty route, unlike the FlightAware import.
			ActiveRouteWpts.Clear()

			line = rdr.ReadLine
			If Not String.IsNullOrEmpty(line?.Trim) Then
				BuildFPRoute(False)
				Return True
			End If

			DepartureAirportICAOCode = wptarray(0)
			DepartureAirport = FlightData.GetAirport(DepartureAirportICAOCode, True, True)

			DestinationAirportICAOCode = wptarray.Last
			DestinationAirport = FlightData.GetAirport(DestinationAirportICAOCode, True, True)

			Dim lst As New List(Of String)
			For Each wpt As String In wptarray
				' Entries longer than seven characters are kept only if they have a slash, and are
				' cut before it. All others of that length are dropped.
				If (wpt.Length > 7) Then
					If wpt.Contains("/") Then
						wpt = wpt.Substring(0, wpt.IndexOf("/"))
						lst.Add(wpt)
					End If
				Else
					lst.Add(wpt)
				End If
			Next

			'	see if a SID is second in the list and if so remove - always check SID as for iFly this is the 1st legof buildFPRoute = false			
			Dim sid = FlightData.GetSID(lst(1), DepartureAirport)
			If sid IsNot Nothing Then
				lst.RemoveAt(1)
			End If

			Dim star = FlightData.GetSTAR(lst(lst.Count - 2), DestinationAirport)
			If star IsNot Nothing Then
				'	the LAST waypoint has to be an Airport so the second to last has to be the last Navigation Fix
				'		sometimes the Airport procedure is added to the Navigation 'fix' section and confuses things
				'			so need to be certain beforting removing it
				If FlightData.GetNearestNavFix(lst(lst.Count - 2).Trim.ToUpper, DestinationAirport.Position) Is Nothing Then lst.RemoveAt(lst.Count - 2)
			End If

			For ptr As Integer = 1 To lst.Count - 2
				Dim Pos As GeoPoint = Nothing

				Dim Via As String = "DCT"
				Dim wpt As FPWpt

				If ActiveRouteWpts.Count = 0 Then
					Pos = DepartureAirport.Position
				Else
					Pos = ActiveRouteWpts.Last.Position
					' Once the route has a waypoint, a short entry before the last fix is read as
					' an airway name. The loop then advances to the fix that follows it.
					If lst(ptr).Length < 7 Then
						If ptr < lst.Count - 2 Then
							Pos = ActiveRouteWpts.Last.Position
							Via = lst(ptr)
							If Via = "DRCT" Then Via = "DCT"
							ptr += 1
						End If
					End If
				End If

				Dim NextWpt = FlightData.GetNearestNavFix(lst(ptr), Pos)
				' Named airways accept fixes up to 3000 away, and direct legs up to 1000. The
				' listed Via codes accept any distance.
				If NextWpt IsNot Nothing AndAlso (Pos(NextWpt.Position) < 1000 OrElse (Pos(NextWpt.Position) < 3000 AndAlso Via <> "DCT") OrElse ({"ARP", "CQP", "DST", "NCI"}.Contains(Via))) Then
					'	This waypoint must be within 10 miles of the FD Waypoint

					If Via <> "DCT" Then
						If ActiveRouteWpts.Count > 0 Then
							Dim FlightPlanLastFix = ActiveRouteWpts.Last
							If FlightPlanLastFix Is Nothing Then Continue For

							Try
								Dim Aw As Airway = FlightData.GetAirway(Via, FlightPlanLastFix.Identifier, NextWpt.Identifier)
								If Aw IsNot Nothing Then
									AddAirway(FlightPlanLastFix.Fix, NextWpt, Aw)
									' When the leg is joined by an airway, the fix itself is not added
									' here.
									Continue For
								End If

							Catch ex As Exception
								Trace.WriteLine("Error in FPWpt Obj - ImportRealWorldFltPlan")
								Trace.WriteLine(ex.ToString)

							End Try

						End If
					End If

					ActiveRouteWpts.Add(New FPWpt(NextWpt))

				Else
					If lst(ptr).Length = 7 Then
						'	this is probably a World Airways format name exists if numeric at 1st char			
						If IsNumeric(lst(ptr).First) Then
							Dim cwpt = GetFPWptFromRWWptCode(lst(ptr))
							ActiveRouteWpts.Add(cwpt)
						End If

					End If

					If lst(ptr).Length = 5 Then
						'	This could be text LAT LONG string
						Dim slat As String = lst(ptr)
						If IsNumeric(slat.Replace("N", "").Replace("S", "").Replace("E", "").Replace("W", "")) Then
							Dim LatLon As GeoPoint = GetGeoPointFromLatLongCode(slat)
							If LatLon IsNot Nothing Then
								wpt = GetFPWptFromLatandLon(LatLon.Latitude, LatLon.Longitude)

								If FlightData.GetNavFix(wpt.Identifier, "") Is Nothing Then wpt.Identifier &= " "
								ActiveRouteWpts.Add(wpt)

							End If
						End If
					End If

				End If

			Next

			BuildFPRoute(False)

			Return True

		Catch ex As Exception
			Trace.WriteLine("Error in FPWpt Obj - ImportRealWorldFltPlan")
			Trace.WriteLine(ex.ToString)

			Return False

		End Try

	End Function

	Public Sub ImportFromFS_P3D(filePath As String)

		If Not IO.File.Exists(filePath) Then Return

		' Only files ending in PLN, in any letter case, are imported.
		Dim sFilter As String = filePath.Substring(filePath.Length - 3).ToUpper

		If sFilter <> "PLN" Then Return
		Dim line As String = IO.File.ReadAllLines(filePath)(0)
		' The header test is case-sensitive. An FS9 plan starts with it; any other first line (the
		' XML of FSX and P3D) goes to the P3D reader.
		If line.StartsWith("[flightplan]") Then
			ImportFromFS9File(filePath)
			Return
		Else
			ImportFromP3DFile(filePath)
			Return
		End If

	End Sub

#End Region

End Class
