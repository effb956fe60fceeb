'------------------------------------------------------------------------------
' Service reference to the terrain-elevation web service (SOAP, ASMX) in the generated style.
' The endpoint comes from the application configuration (client endpoint named "ElevSvcSoap",
' contract "P2AElevWebSvc.ElevSvcSoap"). Without it, or without a reachable service, creating the
' client or calling it throws, and the callers in Geo.vb take their failure path (elevation 0).
'------------------------------------------------------------------------------
Option Strict On
Option Explicit On

Imports System.ServiceModel

Namespace P2AElevWebSvc

    ''' <summary>
    ''' WCF finds the client endpoint by this ConfigurationName, not by the VB type name. The
    ''' interface can be renamed, but this string must stay equal to the contract in configuration,
    ''' and the Namespace goes into every request, so it must match the service's.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     ServiceContractAttribute([Namespace]:="http://tempuri.org/", ConfigurationName:="P2AElevWebSvc.ElevSvcSoap")>
    Public Interface ElevSvcSoap

        ''' <summary>
        ''' Action is the SOAP action header sent with the request and must name the service method.
        ''' ReplyAction "*" makes WCF accept the reply whatever action it carries.
        ''' </summary>
        <OperationContractAttribute(Action:="http://tempuri.org/GetElevationFeet", ReplyAction:="*")>
        Function GetElevationFeet(ByVal lat As Double, ByVal lon As Double) As Single

        <OperationContractAttribute(Action:="http://tempuri.org/GetMaxElevationAlongPathFeet", ReplyAction:="*")>
        Function GetMaxElevationAlongPathFeet(ByVal lat1 As Double, ByVal lon1 As Double, ByVal lat2 As Double, ByVal lon2 As Double,
                                              ByVal pathWidthNM As Single, ByVal sampleIntervalNM As Single) As Single

        <OperationContractAttribute(Action:="http://tempuri.org/FindDistanceToElevationAlongPathFeet", ReplyAction:="*")>
        Function FindDistanceToElevationAlongPathFeet(ByVal lat1 As Double, ByVal lon1 As Double, ByVal lat2 As Double, ByVal lon2 As Double,
                                                      ByVal elevationFt As Integer, ByVal pathWidthNM As Single, ByVal sampleIntervalNM As Single) As Single

        ''' <summary>
        ''' This is the only operation that returns an array: one Single per sample along the path,
        ''' with the length set by the service. Each of the other operations returns a single
        ''' Single.
        ''' </summary>
        <OperationContractAttribute(Action:="http://tempuri.org/GetElevationsAlongPathFeet", ReplyAction:="*")>
        Function GetElevationsAlongPathFeet(ByVal lat1 As Double, ByVal lon1 As Double, ByVal lat2 As Double, ByVal lon2 As Double,
                                            ByVal distanceIncrNM As Single) As Single()
    End Interface

    ''' <summary>
    ''' Joins the contract with IClientChannel, so a channel of this type can be called and can also
    ''' be opened, closed or aborted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>
    Public Interface ElevSvcSoapChannel
        Inherits P2AElevWebSvc.ElevSvcSoap, System.ServiceModel.IClientChannel
    End Interface

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>
    Partial Public Class ElevSvcSoapClient
        Inherits System.ServiceModel.ClientBase(Of P2AElevWebSvc.ElevSvcSoap)
        Implements P2AElevWebSvc.ElevSvcSoap

        ''' <summary>
        ''' With no name given, ClientBase uses the one client endpoint configured for the contract.
        ''' It throws if there is none or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Takes the binding from the named configuration entry but sends to remoteAddress instead
        ''' of the configured address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' The binding and address are given in code, so this constructor needs no configuration
        ''' entry.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Each operation forwards to ClientBase.Channel, which is created on first use. A
        ''' transport error or SOAP fault arrives as an exception; after one, the channel is faulted
        ''' and further calls need a new client.
        ''' </summary>
        Public Function GetElevationFeet(ByVal lat As Double, ByVal lon As Double) As Single Implements P2AElevWebSvc.ElevSvcSoap.GetElevationFeet
            Return MyBase.Channel.GetElevationFeet(lat, lon)
        End Function

        Public Function GetMaxElevationAlongPathFeet(ByVal lat1 As Double, ByVal lon1 As Double, ByVal lat2 As Double, ByVal lon2 As Double,
                                                     ByVal pathWidthNM As Single, ByVal sampleIntervalNM As Single) As Single Implements P2AElevWebSvc.ElevSvcSoap.GetMaxElevationAlongPathFeet
            Return MyBase.Channel.GetMaxElevationAlongPathFeet(lat1, lon1, lat2, lon2, pathWidthNM, sampleIntervalNM)
        End Function

        Public Function FindDistanceToElevationAlongPathFeet(ByVal lat1 As Double, ByVal lon1 As Double, ByVal lat2 As Double, ByVal lon2 As Double,
                                                             ByVal elevationFt As Integer, ByVal pathWidthNM As Single, ByVal sampleIntervalNM As Single) As Single Implements P2AElevWebSvc.ElevSvcSoap.FindDistanceToElevationAlongPathFeet
            Return MyBase.Channel.FindDistanceToElevationAlongPathFeet(lat1, lon1, lat2, lon2, elevationFt, pathWidthNM, sampleIntervalNM)
        End Function

        Public Function GetElevationsAlongPathFeet(ByVal lat1 As Double, ByVal lon1 As Double, ByVal lat2 As Double, ByVal lon2 As Double,
                                                   ByVal distanceIncrNM As Single) As Single() Implements P2AElevWebSvc.ElevSvcSoap.GetElevationsAlongPathFeet
            Return MyBase.Channel.GetElevationsAlongPathFeet(lat1, lon1, lat2, lon2, distanceIncrNM)
        End Function
    End Class

End Namespace
