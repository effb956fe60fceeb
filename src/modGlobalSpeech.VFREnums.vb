' Adds enums for VFR departure direction and traffic-pattern position to the same module. Option
' Strict is off in this file and on in its partner; the setting applies per file.
Option Strict Off
Option Explicit On

Imports P2A2021.P2ASpeech
Imports P2A2021.DiscordInterop
Imports Microsoft.VisualBasic.ApplicationServices
Imports GMap.NET.MapProviders
Imports Microsoft.Win32
Imports P2A2021.Weather
Imports GMap.NET
Imports System.Speech.Synthesis

Partial Module modGlobalSpeech
    Public Enum VFRDepartureType

        None

        RemainInPattern_Left

        RemainInPattern_Right

        DepartStraightOut

        DepartNorth

        DepartSouth

        DepartEast

        DepartWest

        DepartNorthEast

        DepartNorthWest

        DepartSouthEast

        DepartSouthWest

    End Enum
    ''' <summary>
    ''' None is member zero, so a position that was never set reads as None.
    ''' </summary>
    Public Enum VFRPatternPosition

        None

        Downwind

        Crosswind

        Upwind

        Base

        Final

        ShortFinal

        Threshold

    End Enum
End Module
