Imports System.ComponentModel
Imports System.Data.Entity
Imports System.Xml.Serialization
Partial Public Class Airport

	Dim _positionPoint As Object

#Region "Properties"

	Public ReadOnly Property NearestAvailableNonAirlineGate As Gate
		Get
			Dim gList As List(Of Gate) = Me.AvailableGatesOfType(ParkingAreaType.Gate_Medium)
			Dim rnd As New Random()
			' Gates are ordered by distance to the current point of the preferred flight path. Up
			' to 15 of the nearest available ones are kept and one is picked at random, so
			' repeated calls can return different gates.
			Dim gNearest = gList.OrderBy(Function(g) g.Position.GetDistance(gPrefFlightPath.GeoPoints(gPrefFlightPath.SequenceNumber))). _
				Where(Function(g) g.Available). _
				Select(Function(g) g).Take(15).ToList
			If gNearest IsNot Nothing Then
				If gNearest.Count > 0 Then
					Dim gIdx As Integer = rnd.Next(0, gNearest.Count) '0 to 14
					Return gNearest(gIdx)
				End If
			End If
			Return Nothing
		End Get
	End Property

	''' <summary>
	''' This will get the nearest available gateof type specified that serves the Airline Code
	''' </summary>
	''' <param name="AirlineCode"></param>
	''' <returns></returns>
	Public ReadOnly Property AirlineGate(AirlineCode As String) As Gate
		Get
			Dim rnd As New Random()
			Dim gChoice As Gate = Nothing
			'First try find an airline gate which is available and THEN try to find the closest airline gate that could be used to tow to
			Dim gList = Me.AirlineGates(AirlineCode).Where(Function(g) g.Available).ToList
			' When the airline has any available assigned gates, one of them is picked at random, without
			' ordering by distance. The nearest-gate search below runs only when the airline has
			' none available.
			If gList IsNot Nothing Then
				If gList.Count > 0 Then
					Dim gIdx As Integer = rnd.Next(0, gList.Count)
					Return gList(gIdx)
				End If
			End If
			gList = Me.GatesOfType(ParkingAreaType.Gate_Medium)
			gChoice = gList.OrderBy(Function(g) g.Position.GetDistance(gPrefFlightPath.GeoPoints(gPrefFlightPath.SequenceNumber))).
				Where(Function(g) g.AirlineAssigned = AirlineCode).
				Select(Function(g) g).FirstOrDefault
			' Falls back to the nearest heavy, medium or small gate, whatever its airline or
			' availability. Returns Nothing only when the airport has no such gates.
			If gChoice Is Nothing Then
				gChoice = gList.OrderBy(Function(g) g.Position.GetDistance(gPrefFlightPath.GeoPoints(gPrefFlightPath.SequenceNumber))).FirstOrDefault
			End If
			Return gChoice
		End Get
	End Property


	''' <summary>
	''' Retrieve all gates for a particular airline
	''' </summary>
	''' <param name="AirlineCode"></param>
	Public ReadOnly Property AirlineGates(ByVal AirlineCode As String) As List(Of Gate)
		Get
			Dim gList = GateList.Where(Function(g) g.AirlineAssigned = AirlineCode). _
			Select(Function(g) g).ToList
			Return gList
		End Get
	End Property

	''' <summary>
	''' Calculate all available gates for particular airline
	''' </summary>
	''' <param name="AirlineCode"></param>
	''' <param name="GateType"></param>
	''' <returns></returns>
	Public ReadOnly Property AvailableAirlineGatesOfType(AirlineCode As String, GateType As String) As List(Of Gate)
		Get
			Dim gList = Me.GatesOfType(GateType)
			Dim g = Me.AvailableAirlineGates(AirlineCode).
				Where(Function(gc) gc.AirlineAssigned = AirlineCode AndAlso gList.Contains(gc)).
				Select(Function(gc) gc).ToList
			Return g
		End Get
	End Property

	''' <summary>
	''' Retrieve all gates for a particular airline of ParkingType GateType
	''' </summary>
	''' <param name="AirlineCode"></param>
	Public ReadOnly Property AirlineGatesOfType(ByVal AirlineCode As String, ByVal GateType As String) As List(Of Gate)
		Get
			Dim gList = Me.GatesOfType(GateType)
			Dim g = Me.AirlineGates(AirlineCode).
				Where(Function(gc) gc.AirlineAssigned = AirlineCode AndAlso gList.Contains(gc)).
				Select(Function(gc) gc).ToList
			Return g

		End Get
	End Property

	''' <summary>
	''' Retrieve all gates for a particular type.  The list is a string representing the icaoCode of the ParkingListType passed in.  
	''' </summary>
	Public ReadOnly Property GatesOfType(ByVal TypeStr As String) As List(Of Gate)
		Get
			Dim gList As New List(Of ParkingAreaType)
			' Gate_Medium widens to heavy, medium and small gates, while Gate_Heavy maps only to
			' heavy. Any other TypeStr leaves the filter empty, so the result is an empty list.
			Select Case TypeStr
				Case ParkingAreaType.Gate_Heavy
					gList.Add(ParkingAreaType.Gate_Heavy)
				Case ParkingAreaType.Gate_Medium
					gList.AddRange({ParkingAreaType.Gate_Heavy, ParkingAreaType.Gate_Medium, ParkingAreaType.Gate_Small})
				Case ParkingAreaType.Ramp_GA
					gList.AddRange({ParkingAreaType.Ramp_GA, ParkingAreaType.Ramp_GA_Large, ParkingAreaType.Ramp_GA_Medium, ParkingAreaType.Ramp_GA_Small})
				Case ParkingAreaType.Ramp_Cargo
					gList.Add(ParkingAreaType.Ramp_Cargo)
				Case ParkingAreaType.Ramp_Mil_Cargo, ParkingAreaType.Ramp_Mil_Combat
					gList.AddRange({ParkingAreaType.Ramp_Mil_Cargo, ParkingAreaType.Ramp_Mil_Combat})
				Case ParkingAreaType.Dock_GA
					gList.Add(ParkingAreaType.Dock_GA)
			End Select
			Return Me.GateList.Where(Function(dx) gList.Contains(dx.AreaType)).ToList

		End Get
	End Property

	Public ReadOnly Property GateList As List(Of Gate)
		Get
			' With baseDBContext False, the gates come from BaseApt, otherwise from this record's
			' own Gates. The result is a new list sorted by ICAO_Code and is never Nothing.
			If Me.baseDBContext = False Then
				If Me.BaseApt IsNot Nothing Then
					If BaseApt.Gates.Count > 0 Then
						Return BaseApt.Gates.OrderBy(Function(c) c.ICAO_Code).ToList
					End If
				End If
			Else
				If Me.Gates.Count > 0 Then
					Return Me.Gates.OrderBy(Function(c) c.ICAO_Code).ToList
				End If
			End If
			Return New List(Of Gate)
		End Get
	End Property

	Public Property Position_Longitude() As Double
		Get
			If Me.Position IsNot Nothing AndAlso Me.Position.Longitude.HasValue Then
				Return Me.Position.Longitude.Value
			End If
			Return 0.0
		End Get
		Set(ByVal value As Double)
			' A missing Position is created here, as the getter reads it as 0.0 when it is
			' Nothing. The change is raised under the name Position, so bindings to Position
			' refresh.
			If Me.Position Is Nothing Then Me.Position = New GeoPoint
			Me.Position.Longitude = value
			If _positionPoint Is Nothing Then _positionPoint = New GMap.NET.PointLatLng
			If _positionPoint IsNot Nothing Then _positionPoint.Lng = value
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(Me.Position)))
		End Set
	End Property

	Public Property Position_Latitude() As Double
		Get
			If Me.Position IsNot Nothing AndAlso Me.Position.Latitude.HasValue Then
				Return Me.Position.Latitude.Value
			End If
			Return 0.0
		End Get
		Set(ByVal value As Double)
			' A missing Position is created here; the change is raised under the name Position.
			If Me.Position Is Nothing Then Me.Position = New GeoPoint
			Me.Position.Latitude = value
			If _positionPoint Is Nothing Then _positionPoint = New GMap.NET.PointLatLng
			If _positionPoint IsNot Nothing Then _positionPoint.Lat = value
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(Me.Position)))
		End Set
	End Property

#End Region

#Region "Display Only Properties"
	Public ReadOnly Property CountryCodeStr As String
		Get
			Return "Country Code: " + CountryCode
		End Get
	End Property

	Public ReadOnly Property MagVarStr As String
		Get
			Return "Mag Var: " + Me.MagVar.ToString
		End Get
	End Property

	Public ReadOnly Property ElevStr As String
		Get
			If gUnitsOfMeasure = InternationalUnitValue.Metric Then
				Return "Elevation " & Me.ElevationMtrs & " meters"
			End If
			Return "Elevation " + Me.ElevationFt.ToString + " feet"
		End Get
	End Property

	Public ReadOnly Property TransAltStr As String
		Get
			If Me.baseDBContext Then Return "Transition Altitude: ?"
			If gUnitsOfMeasure = InternationalUnitValue.Metric Then
				Return "Transition Altitude: " + Me.TransitionAltitudeMeters.ToString
			End If
			Return "Transition Altitude: " + Me.TransitionAltitudeFt.ToString
		End Get
	End Property

	Public ReadOnly Property TransLvlStr As String
		Get
			' A transition level of 0 is shown as unknown.
			If Me.baseDBContext OrElse Me.TransitionLevel = 0 Then Return "Transition Level: ?"
			Return "Transition Level: " + Me.TransitionLevel.ToString
		End Get
	End Property

#End Region

#Region "Elevation"

	Public ReadOnly Property TransitionLevel As Integer
		Get
			' With no weather, the altimeter passed in is 0.
			Return Geo.GetTransitionLevel(Me.TransitionAltitudeFt, Me.CurrentAltimeter)
		End Get
	End Property

	''' <summary>
	''' Lowest allowable flight level
	''' </summary>
	Public ReadOnly Property MinFlightLevel As Integer
		Get
			' Ten flight levels is 1000 ft, so a transition level of 180 gives a minimum of 190.
			Return Me.TransitionLevel + 10
		End Get
	End Property

	Public ReadOnly Property TransitionAltitudeFt As Integer
		Get
			If Me.baseDBContext = False Then
				If Me.TransitionAltitude.HasValue Then Return Me.TransitionAltitude.Value
			End If
			' 18000 ft is used when the value comes from the base database or is not set.
			Return 18000
		End Get
	End Property

	Public ReadOnly Property TransitionAltitudeMeters As Integer
		Get
			If Me.baseDBContext = False Then
				' Converts at 3.28084 ft per meter, so 18000 ft gives 5486 m. When unknown, this
				' returns 0 rather than a default.
				If Me.TransitionAltitude.HasValue Then Return Math.Round(CSng(Me.TransitionAltitude.Value) / 3.28084, 0)
			End If
			Return 0
		End Get
	End Property

#End Region

#Region "Dynamic Variant Variables (DO NOT PERSIST)"

	Dim mCurrentWeather As METAR
	Dim _CurrentWeatherLastUpdate As Date

	Public ReadOnly Property CurrentWeather As METAR
		Get
			'Initialize weather
			If mCurrentWeather Is Nothing OrElse
				String.IsNullOrEmpty(mCurrentWeather.ICAO) OrElse
				_CurrentWeatherLastUpdate = Nothing OrElse
				Now.Subtract(_CurrentWeatherLastUpdate).TotalMinutes > gWXRefreshTime OrElse
				XPWeather.CurrentWeatherSource <> gCurWxSource OrElse
				gForceWxUpdate Then
				' Clearing the flag first means one forced request triggers a single fetch.
				gForceWxUpdate = False
				' If this returns Nothing, the next read fetches again, and the callers below fall
				' back to defaults.
				mCurrentWeather = XPWeather.GetWeather(ICAO_Code, True)
				_CurrentWeatherLastUpdate = Now
			End If
			Return mCurrentWeather
		End Get
	End Property

	'the spoken format of the altimeter 
	Public ReadOnly Property SpokenAltimeter As String
		Get
			If gUnitsOfMeasure = InternationalUnitValue.US Then
				Return "Altimeter " + GenerateAltimeterPhonetic(Me.CurrentAltimeter)
			Else
				Return "Pressure " + GenerateAltimeterPhonetic(Me.CurrentQNH)
			End If
		End Get
	End Property

	Public ReadOnly Property CurrentAltimeter As Single
		Get
			Dim wx As METAR = Me.CurrentWeather
			If wx Is Nothing Then Return 0
			Return wx.Altimeter
		End Get
	End Property

	Public ReadOnly Property CurrentQNH As Single
		Get
			Dim wx As METAR = Me.CurrentWeather
			If wx IsNot Nothing Then
				' QNH is used only when the report carries a positive altimeter. Otherwise the
				' 1013 hPa standard pressure is returned.
				If wx.Altimeter > 0 Then Return wx.QNH
			End If
			Return 1013
		End Get
	End Property

	Private Sub METAR_WeatherChanged(ByVal c As METAR)
		If c IsNot Nothing Then
			Dim xICAO = c.ICAO
			' Only reports for this airport's ICAO code are forwarded.
			If xICAO = Me.ICAO_Code Then
				RaiseEvent CurrentWeatherChanged(c)
			End If
		End If
	End Sub

	Public ReadOnly Property CurrentWindDirectionStr As String
		Get
			Dim wx As METAR = Me.CurrentWeather
			If wx Is Nothing Then Return "_"
			Return wx.WindDirStr
		End Get
	End Property

	'the degrees that the wind is blowing
	Public ReadOnly Property CurrentWindDirection() As Integer
		Get
			Dim wx As METAR = Me.CurrentWeather
			If wx Is Nothing Then Return 0
			Return wx.WindDirection
		End Get
	End Property

	'the wind speed of the wind in knots
	Public ReadOnly Property CurrentWindSpeed() As Integer
		Get
			Dim wx As METAR = Me.CurrentWeather
			If wx Is Nothing Then Return 0
			Return wx.WindSpeedKts
		End Get
	End Property

	Public ReadOnly Property CurrentWindGusts() As Integer
		Get
			Dim wx As METAR = Me.CurrentWeather
			If wx Is Nothing Then Return 0
			Return wx.WindGustKts
		End Get
	End Property

#End Region

#Region "Working Pattern Variables (DO NOT PERSIST)"

	Dim _ActivePattern As TrafficPattern
	Dim _ActiveIFRPattern As TrafficPattern
	Dim _ActiveVFRPattern As TrafficPattern

	''' <summary>
	''' Active patterns are kept out of XML serialization, as is ActiveIFRPattern and
	''' ActiveVFRPattern below.
	''' </summary>
	<XmlIgnore()>
	Public Property ActivePattern As TrafficPattern
		Get
			Return Me._ActivePattern
		End Get
		Set(value As TrafficPattern)
			Me._ActivePattern = value
		End Set
	End Property

	<XmlIgnore()>
	Public Property ActiveIFRPattern As TrafficPattern
		Get
			Return Me._ActiveIFRPattern
		End Get
		Set(value As TrafficPattern)
			Me._ActiveIFRPattern = value
		End Set
	End Property

	<XmlIgnore()>
	Public Property ActiveVFRPattern As TrafficPattern
		Get
			Return Me._ActiveVFRPattern
		End Get
		Set(value As TrafficPattern)
			Me._ActiveVFRPattern = value
		End Set
	End Property

#End Region

End Class
