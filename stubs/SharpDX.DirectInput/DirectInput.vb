' STAND-IN for SharpDX.DirectInput (DirectInput joystick access, Windows-only): a machine with no
' joystick or game controller attached. GetDevices returns an empty list and nothing throws while
' the program's modules start; opening a device by GUID fails as DirectInput does for an absent one.
' Only the members the program calls.
Namespace SharpDX

    Public Class SharpDXException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace

Namespace SharpDX.DirectInput

    Public Enum DeviceType
        Device = 17
        Mouse = 18
        Keyboard = 19
        Joystick = 20
        Gamepad = 21
        Driving = 22
        Flight = 23
        FirstPerson = 24
        ControlDevice = 25
        ScreenPointer = 26
        Remote = 27
        Supplemental = 28
    End Enum

    Public Class DeviceInstance
        Public Property InstanceGuid As Guid
        Public Property ProductGuid As Guid
        Public Property InstanceName As String = ""
        Public Property ProductName As String = ""
        Public Property Type As DeviceType
    End Class

    Public Class DirectInput
        Implements IDisposable

        ''' <summary>No input devices are attached.</summary>
        Public Function GetDevices() As IList(Of DeviceInstance)
            Return New List(Of DeviceInstance)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ObjectProperties
        Public Property BufferSize As Integer
    End Class

    Public Class Capabilities
        Public Property ButtonCount As Integer
    End Class

    Public Class JoystickState
        Public ReadOnly Property Buttons As Boolean() = New Boolean(127) {}
    End Class

    Public Class Joystick
        Implements IDisposable

        ''' <summary>Always fails: no device with that GUID is attached.</summary>
        Public Sub New(directInput As DirectInput, deviceGuid As Guid)
            Throw New SharpDXException("HRESULT: [0x80040154], Module: [SharpDX.DirectInput], ApiCode: [DIERR_DEVICENOTREG/DeviceNotRegistered], Message: Class not registered")
        End Sub

        Public ReadOnly Property Properties As New ObjectProperties
        Public ReadOnly Property Capabilities As New Capabilities
        Public ReadOnly Property Information As New DeviceInstance

        Public Sub Acquire()
        End Sub

        Public Function GetCurrentState() As JoystickState
            Return New JoystickState
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
