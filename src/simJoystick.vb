Imports SharpDX
Imports SharpDX.DirectInput

''' <summary>
''' Polls the chosen DirectInput device every 250 ms and turns its button states into single
''' ButtonPressed and ButtonReleased events, one per change.
''' </summary>
Public Class simJoystick
    'Devices have to be checked with the consumer app because with RegisterDevicesInDeviceNotifications your consumer software should incorrectly generate Key events that don't really exist if VID_xxxPID_yyy are exactly the same but enumerated differently... (Example: Honeycomb bravo)

    Private LastButtonGuid As Guid
    Friend _lastButtonPressed As Integer
    Friend _joyState As JoystickState

    Public Event ButtonPressed(sender As Object, e As JoystickButtonPressedEventArgs)
    Public Event ButtonReleased(sender As Object, e As JoystickButtonPressedEventArgs)

    Public Property Devices As List(Of DeviceInstance)

    Public ReadOnly Property ActiveJoystick As Joystick

    Private ActiveJoystickName As String = ""
    Public ReadOnly Property ButtonCount As Integer
        Get
            Return _buttonCount
        End Get
    End Property
    Friend keyPadConnected As Boolean
    ''' <summary>
    ''' Integer.MinValue marks that no device has been chosen yet.
    ''' </summary>
    Private _activeDeviceIndex As Integer = Integer.MinValue
    Public Property ActiveDeviceIndex As Integer
        Get
            Return _activeDeviceIndex
        End Get
        Set(value As Integer)
            Try
                ' A negative index, an empty list or an empty instance GUID stops polling and
                ' clears the joystick. An out-of-range index throws, and the Catch below has the
                ' same effect.
                If value > -1 Then
                    If Devices.Count > 0 Then
                        LastButtonGuid = Devices.Item(value).InstanceGuid
                        _activeDeviceIndex = value
                        If Not LastButtonGuid.Equals(Guid.Empty) Then
                            ReleaseActiveJoystick()
                            Using directInputObj As New DirectInput
                            _ActiveJoystick = New Joystick(directInputObj, LastButtonGuid)
                            ' The buffer size is set before Acquire, because DirectInput fixes it
                            ' once the device is acquired.
                            ActiveJoystick.Properties.BufferSize = 128
                            ActiveJoystick.Acquire()
                            _buttonCount = ActiveJoystick.Capabilities.ButtonCount
                            ' These keypads report three more buttons than are read. If the device
                            ' reports 20, only buttons 0 to 16 are scanned.
                            If Devices.Item(value).ProductName.Contains("USB Keypad") Then
                                If Devices.Item(value).ProductName.Contains("1500Challenger") OrElse
                                    Devices.Item(value).ProductName.Contains("TargetPRO") Then
                                    _buttonCount -= 3
                                End If
                            End If
                            End Using

                            ' Polling starts only after a device has been acquired.
                            Me.aTimer.Start()
                            Trace.WriteLine("Activated device index: " & value & " - device acquired")
                        Else
                            aTimer.Stop()
                            ReleaseActiveJoystick()
                            Trace.WriteLine("Device index is invalid: " & value)
                        End If
                    Else
                        aTimer.Stop()
                        ReleaseActiveJoystick()
                        Trace.WriteLine("Device index is invalid: " & value)
                    End If
                Else
                    aTimer.Stop()
                    ReleaseActiveJoystick()
                    Trace.WriteLine("Device index is invalid: " & value)
                End If


            Catch ex As Exception
                aTimer.Stop()
                ReleaseActiveJoystick()
                Trace.WriteLine("setActiveDeviceIndex method failed, could not find joystick")
                Trace.WriteLine(ex.ToString)
            End Try
        End Set
    End Property

    Public Property ActiveDeviceName As String
        Get
            Return ActiveJoystickName
        End Get
        Set(value As String)
            Try

                If Devices.Count > 0 Then
                    ActiveJoystickName = value
                    ' The name must match InstanceName exactly, and the first match wins. With no
                    ' match, the name is stored but the active index stays as it was.
                    Dim InstanceID As DeviceInstance = Devices.Find(Function(x) x.InstanceName = ActiveJoystickName)
                    If InstanceID IsNot Nothing Then ActiveDeviceIndex = Devices.IndexOf(InstanceID)
                End If


            Catch ex As Exception
                Trace.WriteLine("setActiveDeviceName method failed, could not find joystick name")
                Trace.WriteLine(ex.ToString)
                aTimer.Stop()
                ReleaseActiveJoystick()
            End Try
        End Set
    End Property

    Public Sub New()

        Devices = New List(Of DeviceInstance)
        Init()
    End Sub

    Public Sub Init()

        Dim directInput As New DirectInput()


        Dim btnDevices As IList(Of DeviceInstance)

        btnDevices = directInput.GetDevices

        Dim filteredDevices As IList(Of DeviceInstance)
        ' Keeps every type except generic devices and keyboards. Entries are appended, so a
        ' repeated Init lists each device again.
        filteredDevices = btnDevices.Where(Function(device) ((device.Type <> DeviceType.Device) AndAlso (device.Type <> DeviceType.Keyboard))).Select(Function(device) device).ToList


        'Add these devices to the list of Devices.
        Devices.AddRange(filteredDevices)


        Trace.WriteLine("Devices Total: " & Devices.Count & " listed...")
        directInput.Dispose()

        ' The timer is created once, so calling Init again never adds a second Elapsed handler.
        If aTimer Is Nothing Then
            ' Elapsed runs on a thread-pool thread, so both events are raised off the UI thread.
            aTimer = New Timers.Timer(250)
            AddHandler aTimer.Elapsed, AddressOf OnTimedEvent
        End If

    End Sub
    ''' <summary>
    ''' Holds the buttons seen down on the last tick, so each press or release raises exactly one
    ''' event.
    ''' </summary>
    Dim _joyButtonsPressed As New List(Of Integer)
    Private Sub OnTimedEvent(sender As Object, e As EventArgs)


        ' An exception during a tick is discarded, and the next tick reads the device again.
        Try


            If Not Me.ActiveJoystick Is Nothing Then

                'Hard read this exclusive input device

                If gSettingJoystick OrElse
                    {gPTTJoyName, gMiniJoyName, gSayItJoyName, gXPDRJoyName}.Contains(ActiveJoystick.Information.ProductName) Then

                    SyncLock _joyButtonsPressed
                    _joyState = ActiveJoystick.GetCurrentState

                    For btnNo As Integer = 0 To ButtonCount - 1

                        If _joyState.Buttons(btnNo) Then
                            If Not _joyButtonsPressed.Contains(btnNo) Then
                                _joyButtonsPressed.Add(btnNo)
                                RaiseEvent ButtonPressed(Me, New JoystickButtonPressedEventArgs(Me.ActiveJoystick, btnNo))
                            End If
                        Else
                            If _joyButtonsPressed.Contains(btnNo) Then
                                _joyButtonsPressed.Remove(btnNo)
                                RaiseEvent ButtonReleased(Me, New JoystickButtonPressedEventArgs(Me.ActiveJoystick, btnNo))
                            End If
                        End If
                    Next
                    End SyncLock

                End If


            End If


        Catch ex As Exception

        End Try

    End Sub

    Private Sub ReleaseActiveJoystick()
        If _ActiveJoystick IsNot Nothing Then _ActiveJoystick.Dispose()
        _ActiveJoystick = Nothing
    End Sub
#Region "Variables"

    Friend aTimer As Timers.Timer


    Private _buttonCount As Object
#End Region
End Class

''' <summary>
''' ButtonNumber is the zero-based index into JoystickState.Buttons.
''' </summary>
Public Class JoystickButtonPressedEventArgs
    Inherits EventArgs
    Public Property Joystick As Joystick
    Public Property ButtonNumber As Integer

    Public Sub New(Joy As Joystick, BtnNumber As Integer)
        Joystick = Joy
        ButtonNumber = BtnNumber
    End Sub
End Class
