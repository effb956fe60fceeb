' Issues tower clearances for the current flight, from holding short through takeoff. Each handler
' sets the flight state, stores the given SpeechInteraction in CurrentInteraction, appends its
' clearance to spokenText and replaces displayText. NumberOneForDeparture adds the
' NumberOneForDeparture long-handled trigger, and each of the three later clearances removes it.
' ClearedForTakeoff also assigns the tower controller, then hands the texts on to
' FinishTakeoffClearance.
Option Strict Off
Option Explicit On
Imports System.Math
Imports Microsoft.VisualBasic.ControlChars
Imports P2A2021.MyExtensions
Imports System.ComponentModel.DataAnnotations
Imports System.Data.Entity.Core.Objects.DataClasses

Partial Public Class Controller

    ''' <summary>
    ''' Every handler below overwrites this with its interaction, so it always holds the latest
    ''' clearance issued here.
    ''' </summary>
    Dim CurrentInteraction As SpeechInteraction

    Private Sub NumberOneForDeparture(ByRef spokenText As String, interaction As SpeechInteraction, ByRef displayText As String)
        'wait for flight to reach assigned runway
        gATCFlt.State.State = FlightState.NumberOneForDeparture
        gATCFlt.State.LongHandledTriggers.Add(AcselsTriggers.NumberOneForDeparture)
        ' spokenText is appended with &= so whatever the caller already built stays in front,
        ' while displayText is replaced outright.
        spokenText &= "you are first for departure, hold short runway " & gATC.AssignedRunway.SpokenName
        displayText = "HOLD SHORT RUNWAY " & gATC.AssignedRunway.SpokenName
        CurrentInteraction = interaction
    End Sub

    Private Sub ClearedToLineUpAndWait(ByRef spokenText As String, interaction As SpeechInteraction, ByRef displayText As String)
        gATCFlt.State.State = FlightState.ClearedToLineUpAndWait
        CurrentInteraction = interaction
        spokenText &= "cleared to line up and wait " & gATC.SpokenAssignedRunway
        displayText = "CLEARED TO LINE UP AND WAIT RUNWAY " & gATC.SpokenAssignedRunway & " THEN I WILL CONTACT YOU"
        gATCFlt.State.LongHandledTriggers.Remove(AcselsTriggers.NumberOneForDeparture)
    End Sub

    Private Sub NoDelayLineUpAndWait(ByRef spokenText As String, interaction As SpeechInteraction, ByRef displayText As String)
        ' Sets the same state as ClearedToLineUpAndWait; only the "no delay" wording and the
        ' shorter display text differ.
        gATCFlt.State.State = FlightState.ClearedToLineUpAndWait
        CurrentInteraction = interaction
        spokenText &= "no delay, cleared to line up and wait " & gATC.SpokenAssignedRunway
        displayText = "CLEARED TO LINE UP AND WAIT RUNWAY " & gATC.SpokenAssignedRunway
        gATCFlt.State.LongHandledTriggers.Remove(AcselsTriggers.NumberOneForDeparture)
    End Sub

    Private Sub ClearedForTakeoff(ByRef spokenText As String, interaction As SpeechInteraction, ByRef displayText As String)
        gATCFlt.State.State = FlightState.ClearedForTakeoff
        gATC.AssignTowerController(Airport)
        CurrentInteraction = interaction
        spokenText &= "cleared for take-off runway " & gATC.SpokenAssignedRunway
        displayText = "CLEARED FOR TAKEOFF RUNWAY " & gATC.SpokenAssignedRunway
        gATCFlt.State.LongHandledTriggers.Remove(AcselsTriggers.NumberOneForDeparture)
        ' Runs last, so it receives texts that already hold the takeoff clearance.
        FinishTakeoffClearance(spokenText, interaction, displayText, False)
    End Sub

End Class
