' Declares the delegate signatures FltPlan uses for change notifications: property changes,
' plan-type changes, and new departure or destination airports.
Option Strict Off
Imports Equin.ApplicationFramework
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Partial Public Class FltPlan
    Public Delegate Sub FltPlanChangedEventHandler(ByVal sender As FltPlan, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
    Public Delegate Sub FltPlnTypeChangedEventHandler(ByVal sender As FltPlan)
    ''' <summary>
    ''' Airport handlers receive only the new airport, not the sending plan.
    ''' </summary>
    Public Delegate Sub DepartureAirportChangedEventHandler(ByVal NewDepApt As Airport)
    Public Delegate Sub DestinationAirportChangedEventHandler(ByVal NewDestApt As Airport)

End Class
