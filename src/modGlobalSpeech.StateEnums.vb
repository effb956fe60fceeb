' Declares state enumerations and a publish-request delegate type in a module, so any code in the
' project can use them without naming the module. Each enum lists None (or none) first, so it
' takes the value zero and is what an unassigned field of that type holds.
Option Strict On
Option Explicit On

Imports P2A2021.P2ASpeech
Imports P2A2021.DiscordInterop
Imports Microsoft.VisualBasic.ApplicationServices
Imports GMap.NET.MapProviders
Imports Microsoft.Win32
Imports P2A2021.Weather
Imports GMap.NET
Imports System.Speech.Synthesis

Public Module modGlobalSpeech

    ''' <summary>
    ''' Handlers with this signature get a phrase together with the color to show it in.
    ''' </summary>
    Public Delegate Sub PublishRequestReceivedEventHandler(Phrase As String, TxtColor As Color)

    Public Enum DepartureType

        None

        IFRDeparture

        VFRDeparture

        VFRRemainInPattern

    End Enum


    Public Enum LandingClearanceType

        None

        LowApproach

        FullStop

        TouchNGo

    End Enum

    Public Enum GrammarState

        None

        GroundOps

        Departure

        EnRoute

        Approach

        Pattern

        InitialTower

    End Enum

    Public Enum LandingState

        none

        InPattern

        OnApproachIntercept

        OnFinalApproach

        TouchDown

        RollOut

    End Enum


End Module
