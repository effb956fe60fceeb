' Declares the choices for how speed and altitude are displayed, plus an event trigger that pairs
' an event type with a controller type.
Imports System.Data.Entity.Core.Common.CommandTrees.ExpressionBuilder

Partial Public Module modP2ADataGlobal

    Enum SpeedDisplay
        IAS
        TAS
        GS
    End Enum

    Enum AltitudeDisplay
        IndicatedMSL
        ActualMSL
        AGL
    End Enum

End Module

Public Class EventTrigger

    Public Type As EventType
    Public ATCType As ATCControllerType

End Class
