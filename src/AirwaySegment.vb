' Represents one airway segment between two navigation fixes. It stores the fix ids, cached fix
' positions exposed as flat latitude/longitude properties, and the linked airway and fix entities.
' Distance helpers measure with the positions of the linked fixes. Fix1 and Fix2 resolve each fix
' on first access to a VOR or NDB record through FlightData, or else to the fix itself.
Partial Public Class AirwaySegment
    Public Property Id As Integer
    Public Property Type As AirwayType?
    Public Property UserModified As Boolean?
	Public Property Fix1Identifier As String
	Public Property Fix2Identifier As String
	Public Property Airway_Id As Integer?
    Public Property NavFix1_Id As Integer?
    Public Property NavFix2_Id As Integer?
    Public Property TopAltitudeFt As Integer?
    Public Property BottomAltitudeFt As Integer?
    Public Property Direction As AirwaySegmentDirection?

    Public Property Fix1_Position As New GeoPoint
    Public Property Fix2_Position As New GeoPoint

    Public Overridable Property Airway As Airway
    Public Overridable Property NavFix1 As NavFix
    Public Overridable Property NavFix2 As NavFix
	Public ReadOnly Property DistanceNM
		Get
			' Requires both NavFix1 and NavFix2 to be loaded.
			Return Me.NavFix1(Me.NavFix2.Position)
		End Get
	End Property
	Default Public ReadOnly Property [DistanceNMFixId](ByVal FixId As Integer, ByVal Position As GeoPoint) As Double
		Get
			Dim nvf1 As GeoPoint
			' Picks the end whose id equals FixId; a Nothing id never matches.
			If Me.NavFix1_Id = FixId Then nvf1 = Me.NavFix1.Position Else If Me.NavFix2_Id = FixId Then nvf1 = Me.NavFix2.Position Else nvf1 = Nothing
			' Double.MaxValue for a fix not on this segment keeps this segment out of any
			' nearest-distance minimum. For example, passing NavFix2_Id gives the distance from
			' NavFix2 to Position.
			If nvf1 Is Nothing Then Return Double.MaxValue Else Return nvf1(Position)
		End Get
	End Property
	Public Property Fix1_Longitude As Double
        Get
            ' Reads 0 when the position or coordinate is missing; the setter writes through to
            ' Fix1_Position and fails if it was set to Nothing.
            If Not Me.Fix1_Position Is Nothing AndAlso Me.Fix1_Position.Longitude.HasValue Then Return Me.Fix1_Position.Longitude.Value Else Return 0
        End Get
        Set(value As Double)
            Me.Fix1_Position.Longitude = value
        End Set
    End Property
    Public Property Fix1_Latitude As Double
        Get
            If Not Me.Fix1_Position Is Nothing AndAlso Me.Fix1_Position.Latitude.HasValue Then Return Me.Fix1_Position.Latitude.Value Else Return 0
        End Get
        Set(value As Double)
            Me.Fix1_Position.Latitude = value
        End Set
    End Property

    Public Property Fix2_Longitude As Double
        Get
            If Not Me.Fix2_Position Is Nothing AndAlso Me.Fix2_Position.Longitude.HasValue Then Return Me.Fix2_Position.Longitude.Value Else Return 0
        End Get
        Set(value As Double)
            Me.Fix2_Position.Longitude = value
        End Set
    End Property
    Public Property Fix2_Latitude As Double
        Get
            If Not Me.Fix2_Position Is Nothing AndAlso Me.Fix2_Position.Latitude.HasValue Then Return Me.Fix2_Position.Latitude.Value Else Return 0
        End Get
        Set(value As Double)
            Me.Fix2_Position.Latitude = value
        End Set
    End Property

    Public ReadOnly Property Matches(AWYSeg As AirwaySegment)
        Get
            ' Direction matters: a segment with the two fixes swapped does not match. If either
            ' first id is Nothing, the result is Nothing rather than False, unless the second ids
            ' differ.
            Dim mtch1 As Boolean? = Me.NavFix1_Id = AWYSeg.NavFix1_Id
            Return mtch1 AndAlso Me.NavFix2_Id = AWYSeg.NavFix2_Id
        End Get
    End Property

#Region "NON-MODEL"
	Private _Fix1 As Object
	Public ReadOnly Property [Fix1]
		Get
			If Me._Fix1 Is Nothing Then
				Dim auxFix = Me.NavFix1
				Dim auxType = auxFix.Type
				' The resolved record replaces the plain fix for VOR and NDB types; a lookup
				' returning Nothing is retried on the next read.
				If auxType = NavFixType.VOR Then
					Me._Fix1 = FlightData.GetVOR(auxFix.Identifier, "")
				Else If auxType = NavFixType.NDB Then
					Me._Fix1 = FlightData.GetNDB(auxFix.Identifier, "")
				Else : Me._Fix1 = auxFix
				End If

			End If
			Return Me._Fix1
		End Get
	End Property

	Private _Fix2 As Object
	Public ReadOnly Property [Fix2]
		Get
			If Me._Fix2 Is Nothing Then
				' Same resolution as Fix1, applied to the second end.
				Dim auxFix = Me.NavFix2
				Dim auxType = auxFix.Type
				If auxType = NavFixType.VOR Then
					Me._Fix2 = FlightData.GetVOR(auxFix.Identifier, "")
				Else If auxType = NavFixType.NDB Then
					Me._Fix2 = FlightData.GetNDB(auxFix.Identifier, "")
				Else : Me._Fix2 = auxFix
				End If

			End If
			Return Me._Fix2
		End Get
	End Property

#End Region

End Class
