' Reruns arrival setup for the current flight plan's destination airport, keeping the IFR
' arrival-complete flag cleared while the setup is awaited.
Imports P2ACore
Imports GMap.NET
Imports P2A2021.Airspace
Imports System.Speech.Synthesis
Imports System.Windows.Forms
Imports P2A2021.Scenario
Imports System.Xml.Serialization
Imports GMap.NET.WindowsForms
Imports System.Math
Imports P2A2021.Navaid


Partial Public Class FltPlan

    Private Async Sub UpdateArrivalSetupAsync(announce As Boolean, forceRunwayChange As Boolean, remark As String)
        If gATCFlightPlan IsNot Nothing Then
            ' Setup is skipped only when the wind is below the preferred crosswind value and an
            ' approach plan already exists.
            If gATCFlightPlan.DestinationAirport IsNot Nothing AndAlso Not (gATCFlightPlan.DestinationAirport.CurrentWindSpeed < gPrefRwyCrosswind AndAlso gATCFlightPlan.ActiveApproachPlan IsNot Nothing) Then
                Dim apt As Airport = gATCFlightPlan.DestinationAirport
                ' The flag stays False across the await and becomes True only if setup returns
                ' without throwing.
                gATC.IFRArrivalSetupComplete = False
                Await SetUpArrivalAirportAsync(apt, gATCFlightPlan, forceRunwayChange, False, remark, announce, "")
                gATCListener.AddUserNames(gATCFlightPlan.Route, 30.0F)
                gATC.IFRArrivalSetupComplete = True
            End If
        End If
    End Sub

End Class
