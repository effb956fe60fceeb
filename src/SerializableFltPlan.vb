' Holds a flight plan's departure, arrival and approach procedures, route waypoints, altitudes,
' speeds and timing so they can be written to and read from XML as a single object. The XmlInclude
' attributes register the three procedure plan types with XmlSerializer.
Imports System.Xml.Serialization

<Serializable()>
<XmlInclude(GetType(SIDPlan))>
<XmlInclude(GetType(STARPlan))>
<XmlInclude(GetType(ApproachPlan))>
Public Class SerializableFltPlan

    Public Property SerializedSIDPlan() As SIDPlan
    Public Property SerializedSTARPlan() As STARPlan
    Public Property SerializedAPPRPlan() As ApproachPlan
    Public Property VectorStartWpt As FPWpt
    Public Property ApprHeadingWpt As FPWpt
    Public Property VectorStartLeadSeconds As Integer
    Public Property DepartureAirportICAOCode As String
    Public Property DestinationAirportICAOCode As String
    Public Property CruiseAltitude As Integer
    Public Property DescentRate As Integer
    Public Property TODDistance As Single
    ''' <summary>
    ''' Starts as an empty list rather than Nothing, so waypoints can be added straight after
    ''' construction.
    ''' </summary>
    Public Property ActiveRouteWpts As New List(Of FPWpt)
    Public Property PlanETESeconds As Double
    Public Property AircraftCallSign() As String
    Public Property PlanGrndSpeed As Single
    Public Property PlanDistance As Single
    Public Property Name() As String
    Public Property Description() As String
    Public Property Type() As FlightPlanType


End Class
