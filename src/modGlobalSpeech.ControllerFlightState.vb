' Pairs one ATC controller type with one flight state in a small class nested inside the speech
' module.
Imports System.Speech.Synthesis
Imports System.Data.SqlClient
Imports GMap.NET
Imports NAudio.Wave
Imports NAudio.CoreAudioApi
Imports System.Net.Http
Imports BeatlesBlog.SimConnect
Imports System.Web.UI

Partial Public Module modGlobalSpeech

    ''' <summary>
    ''' Both properties are auto-implemented and hold their types' default values until assigned.
    ''' </summary>
    Public Class ControllerFlightState
        Public Property CtlrType As ATCControllerType
        Public Property FltState As FlightState
    End Class
End Module
