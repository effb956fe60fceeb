Imports P2A2021.P2ADataModel
Partial Public Class FlightData

	''' <summary>
	''' get a navfix for a given VOR
	''' </summary>
	''' <param name="VOR"></param>
	''' <returns></returns>
	Public Shared Function GetNavFix(VOR As VOR)
		' Only fixes from the VOR's own data source are considered, and then the first one whose
		' code equals the VOR's ICAO code is taken. Returns Nothing when none match.
		Return NavFixes.Where(Function(x) x.Source = VOR.Source).Select(Function(x) x).ToList.Where(Function(y) y.Code = VOR.ICAO_Code).Select(Function(z) z).FirstOrDefault

	End Function
	''' <summary>
	''' get a navfix for a given NDB
	''' </summary>
	''' <param name="NDB"></param>
	''' <returns></returns>
	Public Shared Function GetNavFix(NDB As NDB)
		Return NavFixes.Where(Function(x) x.Source = NDB.Source).Select(Function(x) x).ToList.Where(Function(y) y.Code = NDB.ICAO_Code).Select(Function(z) z).FirstOrDefault
	End Function

	Public Shared Function GetNavFixesInRectangle(RectF As RectangleF) As List(Of NavFix)
		' Both bounds are exclusive. Y must lie between Top + Height and Top, so Height must be
		' negative: Top 52 with Height -2 keeps Y between 50 and 52. Only CIFP fixes of type FIX
		' (en-route or terminal waypoints) are returned.
		Dim listNFs = NavFixes.ToList.Where(Function(z) z.Source = CIFP_DATASOURCE AndAlso (z.Type = NavType.FIX OrElse z.Type = NavFixType.Terminal_Waypoint) AndAlso z.LL.X > RectF.Left AndAlso z.LL.X < RectF.Right AndAlso z.LL.Y < RectF.Top AndAlso z.LL.Y > RectF.Top + RectF.Height).
				Select(Function(y) y)
		Return listNFs.ToList
	End Function
	''' <summary>
	''' get the nearest NDB to a point within Max range of that MaxNM
	''' </summary>
	''' <param name="Position"> the point to test from</param>
	''' <param name="MaxRangeNM"></param>
	''' <returns></returns>
	Public Shared Function GetNearestNDB(Position As GeoPoint, MaxRangeNM As Integer) As NDB

		' The range test is strict, so an NDB exactly MaxRangeNM away is excluded. Returns Nothing
		' when none are in range.
		Dim ndbs_ = NDBs.
							ToList.Where(Function(x) x.Position.GetDistanceTo(Position) < MaxRangeNM).Select(Function(y) y). _
						OrderBy(Function(z) z.Position.GetDistanceTo(Position))
		Return ndbs_.FirstOrDefault
	End Function
	''' <summary>
	''' get the nearest NDB to a point with a specific ident
	''' </summary>
	''' <param name="Ident">ident to look for</param>
	''' <param name="Pos">position to test from</param>
	''' <returns></returns>
	Public Shared Function GetNearestNDB(Ident As String, Pos As GeoPoint) As NDB
		' The ident filter runs before ToList, so distances are only computed for NDBs with a
		' matching ident.
		Dim ndbs_ = NDBs.
						Where(Function(x) x.ICAO_Code = Ident).ToList.
					OrderBy(Function(z) CSng(z.Position.GetDistanceTo(Pos)))
		Return ndbs_.FirstOrDefault

	End Function
	''' <summary>
	''' get the nearest NDB with a given frequency
	''' </summary>
	''' <param name="freq">frequency (in KHz)</param>
	''' <param name="Pos">Local position</param>
	''' <returns></returns>
	Public Shared Function GetNearestNDB(freq As Single, Pos As GeoPoint) As NDB
		' Frequency must equal the stored value exactly. No tolerance is applied, unlike the ILS
		' lookup by frequency.
		Dim ndbs_ = NDBs.
						Where(Function(x) x.Frequency = freq).ToList.
					OrderBy(Function(z) CSng(z.Position.GetDistanceTo(Pos)))
		Return ndbs_.FirstOrDefault
	End Function

	Public Shared Function GetNDBsWithFreq(Freq As Single) As List(Of NDB)
		Return NDBs.Where(Function(x) x.Frequency = Freq).Select(Function(y) y).ToList
	End Function

	''' <summary>
	''' get list of NDB freqs within Range of Position
	''' </summary>
	''' <param name="Pos">Position</param>
	''' <param name="RangeNM">Range of POS</param>
	''' <returns></returns>
	Public Shared Function GetNDBFreqsWithinRange(Pos As GeoPoint, RangeNM As Integer) As List(Of FreqDisplay)
		Dim freqCol As New List(Of FreqDisplay)
		' This query is not materialised, so Count and the loop below each run it again.
		Dim fdcs = NDBs.Where(Function(x) x.Position.GetDistanceTo(Pos) < RangeNM).Select(Function(y) y)
		If fdcs.Count > 0 Then
			fdcs = fdcs.OrderBy(Function(z) z.Position.GetDistanceTo(Pos))
			For Each fdc In fdcs
				' In-range NDBs with no frequency are skipped.
				If Not fdc.Frequency.HasValue Then Continue For
				Dim f = New FreqDisplay With {.Frequency = fdc.Frequency.Value, .FullNameStacked = fdc.FullNameStacked, .FullName = fdc.FullNameStacked, .ShortName = fdc.ShortName, .Tag = fdc}
				freqCol.Add(f)
			Next
		End If

		Return freqCol
	End Function

	''' <summary>
	''' get a list of NDBs within range of pos
	''' </summary>
	''' <param name="Pos"></param>
	''' <param name="RangeNM"></param>
	''' <returns></returns>
	Public Shared Function GetNDBsWithinRange(Pos As GeoPoint, RangeNM As Integer) As List(Of NDB)
		Dim NDBCollection As New List(Of NDB)
		Dim FDCs = NDBs.ToList.Where(Function(x) x.Position.GetDistanceTo(Pos) < RangeNM).Select(Function(y) y)
		If FDCs.Count > 0 Then
			FDCs = FDCs.OrderBy(Function(z) z.Position.GetDistanceTo(Pos))
			NDBCollection.AddRange(FDCs.ToArray)
		End If
		Return NDBCollection
	End Function

	''' <summary>
	''' get a list of navfixes within range of pos
	''' </summary>
	''' <param name="Pos"></param>
	''' <param name="RangeNM"></param>
	''' <returns></returns>
	Public Shared Function GetNavFixesWithinRange(Pos As GeoPoint, RangeNM As Integer) As List(Of NavFix)
		Dim NavFixCollection As New List(Of NavFix)
		Dim FDCs = NavFixes.ToList.Where(Function(x) x.Position.GetDistanceTo(Pos) < RangeNM).Select(Function(y) y)
		If FDCs.Count > 0 Then
			FDCs = FDCs.OrderBy(Function(z) z.Position.GetDistanceTo(Pos))
			NavFixCollection.AddRange(FDCs.ToArray)
		End If
		Return NavFixCollection
	End Function
	''' <summary>
	''' get list of ILS freqs within Range of Position
	''' </summary>
	''' <param name="Pos">Position</param>
	''' <param name="RangeNM">Range of POS</param>
	''' <param name="Freq">maximum difference in frequency</param>
	''' <returns></returns>
	Public Shared Function GetILSFreqsWithinRangeOfFreq(Pos As GeoPoint, RangeNM As Integer, Freq As Single) As List(Of FreqDisplay)
		Dim freqCol As New List(Of FreqDisplay)
		' This keeps ILSs strictly within 1 of Freq. For example, Freq 110.3 keeps frequencies
		' above 109.3 and below 111.3.
		Dim fdcs = ILSs.ToList.Where(Function(x) x.Position.GetDistanceTo(Pos) < RangeNM).Select(Function(y) y). _
						Where(Function(z) Math.Abs(z.Frequency - Freq) < 1).Select(Function(y) y)
		If fdcs.Count > 0 Then
			fdcs = fdcs.OrderBy(Function(z) z.Position.GetDistanceTo(Pos))
			For Each fdc In fdcs
				Dim f = New FreqDisplay With {.Frequency = fdc.Frequency, .FullNameStacked = fdc.FullNameStacked, .FullName = fdc.FullNameStacked, .ShortName = fdc.ShortName, .Tag = fdc}
				freqCol.Add(f)
			Next
		End If
		Return freqCol
	End Function
	''' <summary>
	''' get list of ILS freqs within Range of Position
	''' </summary>
	''' <param name="Pos">Position</param>
	''' <param name="RangeNM">Range of POS</param>
	''' <returns></returns>
	Public Shared Function GetILSFreqsWithinRange(Pos As GeoPoint, RangeNM As Integer) As List(Of FreqDisplay)
		Dim freqCol As New List(Of FreqDisplay)
		Dim fdcs = ILSs.ToList.Where(Function(x) x.Position.GetDistanceTo(Pos) < RangeNM).Select(Function(y) y)
		If fdcs.Count > 0 Then
			fdcs = fdcs.OrderBy(Function(z) z.Position.GetDistanceTo(Pos))
			For Each fdc In fdcs
				Dim f = New FreqDisplay With {.Frequency = fdc.Frequency, .FullNameStacked = fdc.FullNameStacked, .FullName = fdc.FullNameStacked, .ShortName = fdc.ShortName, .Tag = fdc}
				freqCol.Add(f)
			Next
		End If
		Return freqCol
	End Function

	Public Shared Function GetILSsWithFreq(Freq As Single) As List(Of ILSSum)
		' This is an exact match on frequency.
		Return ILSs.Where(Function(x) x.Frequency = Freq).Select(Function(y) y).ToList
	End Function

	Public Shared Function GetSTAR(StarName As String, Apt As Airport) As STAR
		' Returns Nothing instead of searching when there is no airport or no name.
		If Apt Is Nothing OrElse String.IsNullOrEmpty(StarName) Then Return Nothing
		Return Apt.STARs.Where(Function(x) x.STARName = StarName).Select(Function(y) y).FirstOrDefault
	End Function

	''' <summary>
	''' Apt must not be Nothing here.
	''' </summary>
	Public Shared Function GetSID(SIDName As String, Apt As Airport) As SID
		Return Apt.SIDs.Where(Function(x) x.SIDName = SIDName).
						Select(Function(y) y).FirstOrDefault
	End Function

	''' <summary>
	''' This reads from DB_Dyno rather than the cached lists. It matches the airport by ICAO code
	''' and the approach by exact name, and returns Nothing when neither matches.
	''' </summary>
	Public Shared Function GetApproach(ApprName As String, AptCode As String) As FINALApproach
		Return DB_Dyno.FINALApproaches.
						Where(Function(x) x.Airport.ICAO_Code = AptCode AndAlso
						x.ApprName = ApprName).
						Select(Function(x) x).FirstOrDefault
	End Function
End Class
