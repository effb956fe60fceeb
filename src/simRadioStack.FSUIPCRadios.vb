Imports System.ComponentModel
Imports FSUIPC

''' <summary>
''' The aircraft's radios, transponder and autopilot as read from and written to the simulator
''' through FSUIPC. Values are re-read on every gSim.HalfSecondTimerFired; a value that changed
''' raises PropertyChanged with its property name (ATCListener and the radio windows follow it).
''' Frequencies are in MHz (ADF in kHz), altitudes in feet, speeds in knots.
''' </summary>
Partial Public Class simRadioStack

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private Const RadioGroup As String = "P2ARadio"

    Private ReadOnly oCom1 As New Offset(Of Integer)(RadioGroup, &H5C4)
    Private ReadOnly oCom2 As New Offset(Of Integer)(RadioGroup, &H5C8)
    Private ReadOnly oCom1Stby As New Offset(Of Integer)(RadioGroup, &H5CC)
    Private ReadOnly oCom2Stby As New Offset(Of Integer)(RadioGroup, &H5D0)
    Private ReadOnly oNav1 As New Offset(Of UShort)(RadioGroup, &H350)
    Private ReadOnly oNav2 As New Offset(Of UShort)(RadioGroup, &H352)
    Private ReadOnly oNav1Stby As New Offset(Of UShort)(RadioGroup, &H311E)
    Private ReadOnly oNav2Stby As New Offset(Of UShort)(RadioGroup, &H3120)
    Private ReadOnly oAdf As New Offset(Of UShort)(RadioGroup, &H34C)
    Private ReadOnly oAdfStby As New Offset(Of UShort)(RadioGroup, &H2D4)
    Private ReadOnly oSquawk As New Offset(Of UShort)(RadioGroup, &H354)
    Private ReadOnly oXpdrState As New Offset(Of Byte)(RadioGroup, &HB46)
    Private ReadOnly oRadioSwitches As New Offset(Of Byte)(RadioGroup, &H3122)
    Private ReadOnly oBattery As New Offset(Of Integer)(RadioGroup, &H281C)
    Private ReadOnly oAvionics As New Offset(Of Integer)(RadioGroup, &H2E80)
    Private ReadOnly oAPMaster As New Offset(Of Integer)(RadioGroup, &H7BC)
    Private ReadOnly oAPWingLeveler As New Offset(Of Integer)(RadioGroup, &H7C0)
    Private ReadOnly oAPNav As New Offset(Of Integer)(RadioGroup, &H7C4)
    Private ReadOnly oAPHdgHold As New Offset(Of Integer)(RadioGroup, &H7C8)
    Private ReadOnly oAPHdg As New Offset(Of UShort)(RadioGroup, &H7CC)
    Private ReadOnly oAPAltHold As New Offset(Of Integer)(RadioGroup, &H7D0)
    Private ReadOnly oAPAlt As New Offset(Of Integer)(RadioGroup, &H7D4)
    Private ReadOnly oAPIASHold As New Offset(Of Integer)(RadioGroup, &H7DC)
    Private ReadOnly oAPIAS As New Offset(Of Short)(RadioGroup, &H7E2)
    Private ReadOnly oAPVSHold As New Offset(Of Integer)(RadioGroup, &H7EC)
    Private ReadOnly oAPVS As New Offset(Of Short)(RadioGroup, &H7F2)
    Private ReadOnly oAPApproach As New Offset(Of Integer)(RadioGroup, &H800)
    Private ReadOnly oATArm As New Offset(Of Integer)(RadioGroup, &H810)
    Private ReadOnly oATAvailable As New Offset(Of Integer)(RadioGroup, &H764)
    Private ReadOnly oFD As New Offset(Of Integer)(RadioGroup, &H2EE0)
    Private ReadOnly oNavGPS As New Offset(Of Integer)(RadioGroup, &H132C)
    Private ReadOnly oNav1OBS As New Offset(Of Short)(RadioGroup, &HC4E)
    Private ReadOnly oIdent As New Offset(Of Byte)(RadioGroup, &H7B91)

    Private mLast As New Dictionary(Of String, Object)
    Private mActiveNavChannel As Integer = 1
    Private mActiveComController As ATCController
    Private mCom1StandbyCtlr As ATCController
    Private mCom2StandbyCtlr As ATCController

    Public Sub New()
        Refresh()
        If gSim IsNot Nothing Then AddHandler gSim.HalfSecondTimerFired, AddressOf Refresh
    End Sub

    Private Sub OnPropertyChanged(name As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub

    ''' <summary>Reads the radios; raises PropertyChanged for each value that differs from the last read.</summary>
    Private Sub Refresh()
        If Not FSUIPCConnection.IsOpen Then Exit Sub
        Try
            FSUIPCConnection.Process(RadioGroup)
        Catch ex As Exception
            Trace.WriteLine("simRadioStack read failed: " & ex.Message)
            Exit Sub
        End Try
        Dim now As New Dictionary(Of String, Object) From {
            {NameOf(Com1Freq), Com1Freq}, {NameOf(Com2Freq), Com2Freq},
            {NameOf(Com1StandbyFreq), Com1StandbyFreq}, {NameOf(Com2StandbyFreq), Com2StandbyFreq},
            {NameOf(Nav1Freq), Nav1Freq}, {NameOf(Nav2Freq), Nav2Freq},
            {NameOf(Nav1StandbyFreq), Nav1StandbyFreq}, {NameOf(Nav2StandbyFreq), Nav2StandbyFreq},
            {NameOf(AdfFreq), AdfFreq}, {NameOf(AdfStandbyFreq), AdfStandbyFreq},
            {NameOf(ActiveComChannel), ActiveComChannel}, {NameOf(TransponderCode), TransponderCode},
            {NameOf(TransponderMode), TransponderMode}, {NameOf(MasterBatteryOn), MasterBatteryOn},
            {NameOf(MasterAvionicsOn), MasterAvionicsOn}, {NameOf(IsOperative), IsOperative},
            {NameOf(AutopilotEngaged), AutopilotEngaged}, {NameOf(AutoPilotWingLevelerEngaged), AutoPilotWingLevelerEngaged},
            {NameOf(AutopilotNavEngaged), AutopilotNavEngaged}, {NameOf(AutopilotHeadingEngaged), AutopilotHeadingEngaged},
            {NameOf(AutopilotHeading), AutopilotHeading}, {NameOf(AutopilotAltitudeEngaged), AutopilotAltitudeEngaged},
            {NameOf(AutopilotAltitude), AutopilotAltitude}, {NameOf(AutopilotIASEngaged), AutopilotIASEngaged},
            {NameOf(AutopilotIAS), AutopilotIAS}, {NameOf(AutopilotVSEngaged), AutopilotVSEngaged},
            {NameOf(AutopilotVS), AutopilotVS}, {NameOf(AutopilotApproachEngaged), AutopilotApproachEngaged},
            {NameOf(AutoThrottleArmed), AutoThrottleArmed}, {NameOf(AutoPilotFltDirectorEngaged), AutoPilotFltDirectorEngaged},
            {NameOf(AutopilotNavGPSSwitch), AutopilotNavGPSSwitch}, {NameOf(AutopilotCourse), AutopilotCourse}}
        Dim old = mLast
        mLast = now
        If old.Count = 0 Then Exit Sub
        For Each kv In now
            Dim v As Object = Nothing
            If Not old.TryGetValue(kv.Key, v) OrElse Not Object.Equals(v, kv.Value) Then OnPropertyChanged(kv.Key)
        Next
    End Sub

    ''' <summary>Sends what was set, reads back, and tells listeners.</summary>
    Private Sub Send(ParamArray changed As String())
        If FSUIPCConnection.IsOpen Then
            Try
                FSUIPCConnection.Process(RadioGroup)
            Catch ex As Exception
                Trace.WriteLine("simRadioStack write failed: " & ex.Message)
            End Try
        End If
        Refresh()
        For Each n In changed
            OnPropertyChanged(n)
        Next
    End Sub

#Region "Conversions"
    Private Shared Function FromHz(hz As Integer) As Single
        Return CSng(Math.Round(hz / 1000000.0, 3))
    End Function
    Private Shared Function ToHz(mhz As Single) As Integer
        Return CInt(Math.Round(CDbl(mhz) * 1000.0)) * 1000
    End Function
    Private Shared Function FromBcd(bcd As Integer) As Integer
        Dim r = 0, m = 1
        For i = 0 To 3
            r += ((bcd >> (i * 4)) And &HF) * m
            m *= 10
        Next
        Return r
    End Function
    Private Shared Function ToBcd(v As Integer) As UShort
        Dim r = 0
        For i = 0 To 3
            r = r Or ((v Mod 10) << (i * 4))
            v \= 10
        Next
        Return CUShort(r)
    End Function
    ''' <summary>NAV BCD without the leading 1: &amp;H1050 = 110.50.</summary>
    Private Shared Function FromNavBcd(bcd As UShort) As Single
        Return CSng(Math.Round(100.0 + FromBcd(bcd) / 100.0, 2))
    End Function
    Private Shared Function ToNavBcd(mhz As Single) As UShort
        Return ToBcd(CInt(Math.Round((CDbl(mhz) - 100.0) * 100.0)) Mod 10000)
    End Function
    Private Shared Function FreqText(mhz As Single) As String
        Return mhz.ToString("0.000", Globalization.CultureInfo.InvariantCulture)
    End Function
    Private ReadOnly Property Here As GeoPoint
        Get
            If gAcft IsNot Nothing Then Return gAcft.Position
            Return New GeoPoint
        End Get
    End Property
#End Region

#Region "Power"
    Public ReadOnly Property MasterBatteryOn As Boolean
        Get
            Return oBattery.Value <> 0
        End Get
    End Property

    Public ReadOnly Property MasterAvionicsOn As Boolean
        Get
            Return oAvionics.Value <> 0
        End Get
    End Property

    ''' <summary>The radios work: battery and avionics on, unless the pilot chose to ignore either switch.</summary>
    Public ReadOnly Property IsOperative As Boolean
        Get
            Return (gIgnoreBatterySwitch OrElse MasterBatteryOn) AndAlso (gIgnoreAvionicsSwitch OrElse MasterAvionicsOn)
        End Get
    End Property

    ''' <summary>For the power indicator's Tag binding.</summary>
    Public ReadOnly Property PWR As Boolean
        Get
            Return IsOperative
        End Get
    End Property
#End Region

#Region "COM"
    Public Property Com1Freq As Single
        Get
            Return FromHz(oCom1.Value)
        End Get
        Set(value As Single)
            oCom1.Value = ToHz(value)
            Send(NameOf(Com1Freq))
        End Set
    End Property

    Public Property Com2Freq As Single
        Get
            Return FromHz(oCom2.Value)
        End Get
        Set(value As Single)
            oCom2.Value = ToHz(value)
            Send(NameOf(Com2Freq))
        End Set
    End Property

    Public Property Com1StandbyFreq As Single
        Get
            Return FromHz(oCom1Stby.Value)
        End Get
        Set(value As Single)
            oCom1Stby.Value = ToHz(value)
            Send(NameOf(Com1StandbyFreq))
        End Set
    End Property

    Public Property Com2StandbyFreq As Single
        Get
            Return FromHz(oCom2Stby.Value)
        End Get
        Set(value As Single)
            oCom2Stby.Value = ToHz(value)
            Send(NameOf(Com2StandbyFreq))
        End Set
    End Property

    ''' <summary>1 when COM1 transmits, 2 when COM2 does; 0 when neither is selected.</summary>
    Public Property ActiveComChannel As Integer
        Get
            If (oRadioSwitches.Value And &H80) <> 0 Then Return 1
            If (oRadioSwitches.Value And &H40) <> 0 Then Return 2
            Return 0
        End Get
        Set(value As Integer)
            Dim sw As Integer = oRadioSwitches.Value And Not &HC0
            If value = 1 Then sw = sw Or &H80
            If value = 2 Then sw = sw Or &H40
            oRadioSwitches.Value = CByte(sw)
            Send(NameOf(ActiveComChannel), NameOf(ActiveComFrequency))
        End Set
    End Property

    Public ReadOnly Property ActiveComFrequency As Single
        Get
            Return If(ActiveComChannel = 2, Com2Freq, Com1Freq)
        End Get
    End Property

    Public ReadOnly Property StandbyComFrequency As Single
        Get
            Return If(ActiveComChannel = 2, Com2StandbyFreq, Com1StandbyFreq)
        End Get
    End Property

    ' Texts for the main window's radio display bindings.
    Public ReadOnly Property ActiveComFreq As String
        Get
            Return FreqText(ActiveComFrequency)
        End Get
    End Property
    Public ReadOnly Property StbyComFreq As String
        Get
            Return FreqText(StandbyComFrequency)
        End Get
    End Property
    Public ReadOnly Property ActiveComChnl As String
        Get
            Return If(ActiveComChannel = 2, "COM2", "COM1")
        End Get
    End Property
    Public ReadOnly Property StbyComChnl As String
        Get
            Return If(ActiveComChannel = 2, "COM2 STBY", "COM1 STBY")
        End Get
    End Property
    Public ReadOnly Property Null As String
        Get
            Return ""
        End Get
    End Property

    Public Sub SwapCom1()
        Dim a = oCom1.Value
        oCom1.Value = oCom1Stby.Value
        oCom1Stby.Value = a
        Dim c = mCom1StandbyCtlr
        mCom1StandbyCtlr = If(ActiveComChannel = 1, mActiveComController, Nothing)
        If ActiveComChannel = 1 Then mActiveComController = c
        Send(NameOf(Com1Freq), NameOf(Com1StandbyFreq), NameOf(ActiveComFrequency))
    End Sub

    Public Sub SwapCom2()
        Dim a = oCom2.Value
        oCom2.Value = oCom2Stby.Value
        oCom2Stby.Value = a
        Dim c = mCom2StandbyCtlr
        mCom2StandbyCtlr = If(ActiveComChannel = 2, mActiveComController, Nothing)
        If ActiveComChannel = 2 Then mActiveComController = c
        Send(NameOf(Com2Freq), NameOf(Com2StandbyFreq), NameOf(ActiveComFrequency))
    End Sub

    ''' <summary>The controller on the active COM frequency; setting it tunes the active COM.</summary>
    Public Property ActiveComController As ATCController
        Get
            If mActiveComController IsNot Nothing AndAlso ShortFreq(mActiveComController.Freq) = ShortFreq(ActiveComFrequency) Then Return mActiveComController
            mActiveComController = CalculateATCController(ActiveComFrequency, Here, 0)
            Return mActiveComController
        End Get
        Set(value As ATCController)
            mActiveComController = value
            If value IsNot Nothing Then
                If ActiveComChannel = 2 Then oCom2.Value = ToHz(value.Freq) Else oCom1.Value = ToHz(value.Freq)
            End If
            Send(NameOf(ActiveComController), NameOf(ActiveComFrequency), If(ActiveComChannel = 2, NameOf(Com2Freq), NameOf(Com1Freq)))
        End Set
    End Property

    ''' <summary>The controller on the active channel's standby frequency; setting it tunes that standby.</summary>
    Public Property StandbyComController As ATCController
        Get
            Return If(ActiveComChannel = 2, Com2StandbyCtlr, Com1StandbyCtlr)
        End Get
        Set(value As ATCController)
            If ActiveComChannel = 2 Then Com2StandbyCtlr = value Else Com1StandbyCtlr = value
            OnPropertyChanged(NameOf(StandbyComController))
        End Set
    End Property

    Public Property Com1StandbyCtlr As ATCController
        Get
            If mCom1StandbyCtlr IsNot Nothing AndAlso ShortFreq(mCom1StandbyCtlr.Freq) = ShortFreq(Com1StandbyFreq) Then Return mCom1StandbyCtlr
            mCom1StandbyCtlr = CalculateATCController(Com1StandbyFreq, Here, 0)
            Return mCom1StandbyCtlr
        End Get
        Set(value As ATCController)
            mCom1StandbyCtlr = value
            If value IsNot Nothing Then oCom1Stby.Value = ToHz(value.Freq)
            Send(NameOf(Com1StandbyCtlr), NameOf(Com1StandbyFreq))
        End Set
    End Property

    Public Property Com2StandbyCtlr As ATCController
        Get
            If mCom2StandbyCtlr IsNot Nothing AndAlso ShortFreq(mCom2StandbyCtlr.Freq) = ShortFreq(Com2StandbyFreq) Then Return mCom2StandbyCtlr
            mCom2StandbyCtlr = CalculateATCController(Com2StandbyFreq, Here, 0)
            Return mCom2StandbyCtlr
        End Get
        Set(value As ATCController)
            mCom2StandbyCtlr = value
            If value IsNot Nothing Then oCom2Stby.Value = ToHz(value.Freq)
            Send(NameOf(Com2StandbyCtlr), NameOf(Com2StandbyFreq))
        End Set
    End Property

    Public ReadOnly Property Com1StandbyControllers As List(Of ATCController)
        Get
            Return GetControllers(Com1StandbyFreq, Here, 0)
        End Get
    End Property

    Public ReadOnly Property Com2StandbyControllers As List(Of ATCController)
        Get
            Return GetControllers(Com2StandbyFreq, Here, 0)
        End Get
    End Property

    ''' <summary>More than one controller near the aircraft uses the active COM frequency.</summary>
    Public ReadOnly Property SharedFrequency As Boolean
        Get
            Return GetControllers(ActiveComFrequency, Here, 0).Count > 1
        End Get
    End Property

    Public Function GetNearbyATCControllersWithFreq(freq As Single, Pos As GeoPoint, Range As Integer) As List(Of ATCController)
        Return GetControllers(freq, Pos, Range)
    End Function

    ''' <summary>Controllers of one type within Range NM of Pos, nearest first.</summary>
    Public Function GetControllersOfType(CtlrType As ATCControllerType, Pos As GeoPoint, Range As Integer) As List(Of ATCController)
        Try
            Return (From c In FlightData.ATCControllers
                    Where c.Type = CtlrType AndAlso c.Position.DistanceFromNM(Pos) <= Range
                    Order By c.Position.DistanceFromNM(Pos)).Distinct.ToList
        Catch ex As Exception
            Return New List(Of ATCController)
        End Try
    End Function
#End Region

#Region "NAV and ADF"
    Public Property Nav1Freq As Single
        Get
            Return FromNavBcd(oNav1.Value)
        End Get
        Set(value As Single)
            oNav1.Value = ToNavBcd(value)
            Send(NameOf(Nav1Freq))
        End Set
    End Property

    Public Property Nav2Freq As Single
        Get
            Return FromNavBcd(oNav2.Value)
        End Get
        Set(value As Single)
            oNav2.Value = ToNavBcd(value)
            Send(NameOf(Nav2Freq))
        End Set
    End Property

    Public Property Nav1StandbyFreq As Single
        Get
            Return FromNavBcd(oNav1Stby.Value)
        End Get
        Set(value As Single)
            oNav1Stby.Value = ToNavBcd(value)
            Send(NameOf(Nav1StandbyFreq))
        End Set
    End Property

    Public Property Nav2StandbyFreq As Single
        Get
            Return FromNavBcd(oNav2Stby.Value)
        End Get
        Set(value As Single)
            oNav2Stby.Value = ToNavBcd(value)
            Send(NameOf(Nav2StandbyFreq))
        End Set
    End Property

    ''' <summary>ADF frequency in kHz.</summary>
    Public ReadOnly Property AdfFreq As Single
        Get
            Return FromBcd(oAdf.Value)
        End Get
    End Property

    Public ReadOnly Property AdfStandbyFreq As Single
        Get
            Return FromBcd(oAdfStby.Value)
        End Get
    End Property

    ''' <summary>Which NAV radio the pilot works with (1 or 2); kept here, not in the simulator.</summary>
    Public Property ActiveNavChannel As Integer
        Get
            Return mActiveNavChannel
        End Get
        Set(value As Integer)
            mActiveNavChannel = value
            OnPropertyChanged(NameOf(ActiveNavChannel))
        End Set
    End Property

    Public Sub SwapActiveNavChannel()
        ActiveNavChannel = If(ActiveNavChannel = 1, 2, 1)
    End Sub

    ' Texts for the main window's NAV display bindings (the radio ActiveNavChannel selects).
    Public ReadOnly Property ActiveNavFreq As String
        Get
            Return FreqText(If(ActiveNavChannel = 2, Nav2Freq, Nav1Freq))
        End Get
    End Property
    Public ReadOnly Property StbyNavFreq As String
        Get
            Return FreqText(If(ActiveNavChannel = 2, Nav2StandbyFreq, Nav1StandbyFreq))
        End Get
    End Property
    Public ReadOnly Property ActiveNavChnl As String
        Get
            Return If(ActiveNavChannel = 2, "NAV2", "NAV1")
        End Get
    End Property
    Public ReadOnly Property StbyNavChnl As String
        Get
            Return If(ActiveNavChannel = 2, "NAV2 STBY", "NAV1 STBY")
        End Get
    End Property

    Public Sub SwapNav1()
        Dim a = oNav1.Value
        oNav1.Value = oNav1Stby.Value
        oNav1Stby.Value = a
        Send(NameOf(Nav1Freq), NameOf(Nav1StandbyFreq))
    End Sub

    Public Sub SwapNav2()
        Dim a = oNav2.Value
        oNav2.Value = oNav2Stby.Value
        oNav2Stby.Value = a
        Send(NameOf(Nav2Freq), NameOf(Nav2StandbyFreq))
    End Sub

    Public Function GetVORFreqsWithinRange(Pos As GeoPoint, Range As Integer) As List(Of VOR)
        Try
            Return (From c In FlightData.DB_Dyno.VORs.ToList Where c.Position.DistanceFromNM(Pos) <= Range
                    Order By c.Position.DistanceFromNM(Pos)).ToList
        Catch ex As Exception
            Return New List(Of VOR)
        End Try
    End Function

    Public Function GetNDBFreqsWithinRange(Pos As GeoPoint, Range As Integer) As List(Of NDB)
        Try
            Return (From c In FlightData.DB_Dyno.NDBs.ToList Where c.Position.DistanceFromNM(Pos) <= Range
                    Order By c.Position.DistanceFromNM(Pos)).ToList
        Catch ex As Exception
            Return New List(Of NDB)
        End Try
    End Function

    Public Function GetILSFreqsWithinRange(Pos As GeoPoint, Range As Integer) As List(Of ILS)
        Try
            Return (From c In FlightData.ILSs Where c.Position.DistanceFromNM(Pos) <= Range
                    Order By c.Position.DistanceFromNM(Pos) Select c.ILS).ToList
        Catch ex As Exception
            Return New List(Of ILS)
        End Try
    End Function
#End Region

#Region "Transponder"
    ''' <summary>Squawk code as its four octal digits read as a number, e.g. 1200.</summary>
    Public Property TransponderCode As Integer
        Get
            Return FromBcd(oSquawk.Value)
        End Get
        Set(value As Integer)
            oSquawk.Value = ToBcd(value)
            Send(NameOf(TransponderCode))
        End Set
    End Property

    Public Property TransponderMode As TransponderMode
        Get
            Return CType(CInt(oXpdrState.Value), TransponderMode)
        End Get
        Set(value As TransponderMode)
            oXpdrState.Value = CByte(value)
            Send(NameOf(TransponderMode), NameOf(TransponderModeX))
        End Set
    End Property

    ''' <summary>The same switch in the four positions of MSFS and X-Plane (off, standby, on, alt).</summary>
    Public Property TransponderModeX As TransponderModeX
        Get
            Select Case TransponderMode
                Case TransponderMode.Off : Return TransponderModeX.Off
                Case TransponderMode.Standby : Return TransponderModeX.Standby
                Case TransponderMode.Alt, TransponderMode.Ground : Return TransponderModeX.Alt
                Case Else : Return TransponderModeX.Active
            End Select
        End Get
        Set(value As TransponderModeX)
            Select Case value
                Case TransponderModeX.Off : TransponderMode = TransponderMode.Off
                Case TransponderModeX.Standby : TransponderMode = TransponderMode.Standby
                Case TransponderModeX.Active : TransponderMode = TransponderMode.Active
                Case Else : TransponderMode = TransponderMode.Alt
            End Select
        End Set
    End Property

    ''' <summary>Presses the transponder's IDENT.</summary>
    Public Sub TransponderIdent()
        oIdent.Value = 1
        Send()
    End Sub
#End Region

#Region "Autopilot"
    Public Property AutopilotEngaged As Boolean
        Get
            Return oAPMaster.Value <> 0
        End Get
        Set(value As Boolean)
            oAPMaster.Value = If(value, 1, 0)
            Send(NameOf(AutopilotEngaged))
        End Set
    End Property

    Public Property AutoPilotWingLevelerEngaged As Boolean
        Get
            Return oAPWingLeveler.Value <> 0
        End Get
        Set(value As Boolean)
            oAPWingLeveler.Value = If(value, 1, 0)
            Send(NameOf(AutoPilotWingLevelerEngaged))
        End Set
    End Property

    Public Property AutopilotNavEngaged As Boolean
        Get
            Return oAPNav.Value <> 0
        End Get
        Set(value As Boolean)
            oAPNav.Value = If(value, 1, 0)
            Send(NameOf(AutopilotNavEngaged))
        End Set
    End Property

    Public Property AutopilotHeadingEngaged As Boolean
        Get
            Return oAPHdgHold.Value <> 0
        End Get
        Set(value As Boolean)
            oAPHdgHold.Value = If(value, 1, 0)
            Send(NameOf(AutopilotHeadingEngaged))
        End Set
    End Property

    ''' <summary>Heading bug in degrees (1 to 360).</summary>
    Public Property AutopilotHeading As Integer
        Get
            Dim h = CInt(Math.Round(oAPHdg.Value * 360.0 / 65536.0)) Mod 360
            Return If(h = 0, 360, h)
        End Get
        Set(value As Integer)
            oAPHdg.Value = CUShort((CInt(Math.Round((((value Mod 360) + 360) Mod 360) * 65536.0 / 360.0))) And &HFFFF)
            Send(NameOf(AutopilotHeading))
        End Set
    End Property

    Public Property AutopilotAltitudeEngaged As Boolean
        Get
            Return oAPAltHold.Value <> 0
        End Get
        Set(value As Boolean)
            oAPAltHold.Value = If(value, 1, 0)
            Send(NameOf(AutopilotAltitudeEngaged))
        End Set
    End Property

    ''' <summary>Selected altitude in feet.</summary>
    Public Property AutopilotAltitude As Integer
        Get
            Return CInt(Math.Round(oAPAlt.Value / 65536.0 * 3.28084 / 10.0) * 10)
        End Get
        Set(value As Integer)
            oAPAlt.Value = CInt(Math.Round(value / 3.28084 * 65536.0))
            Send(NameOf(AutopilotAltitude))
        End Set
    End Property

    Public Property AutopilotIASEngaged As Boolean
        Get
            Return oAPIASHold.Value <> 0
        End Get
        Set(value As Boolean)
            oAPIASHold.Value = If(value, 1, 0)
            Send(NameOf(AutopilotIASEngaged))
        End Set
    End Property

    Public Property AutopilotIAS As Single
        Get
            Return oAPIAS.Value
        End Get
        Set(value As Single)
            oAPIAS.Value = CShort(Math.Round(value))
            Send(NameOf(AutopilotIAS))
        End Set
    End Property

    Public Property AutopilotVSEngaged As Boolean
        Get
            Return oAPVSHold.Value <> 0
        End Get
        Set(value As Boolean)
            oAPVSHold.Value = If(value, 1, 0)
            Send(NameOf(AutopilotVSEngaged))
        End Set
    End Property

    ''' <summary>Selected vertical speed in feet per minute.</summary>
    Public Property AutopilotVS As Integer
        Get
            Return oAPVS.Value
        End Get
        Set(value As Integer)
            oAPVS.Value = CShort(Math.Max(Short.MinValue, Math.Min(Short.MaxValue, value)))
            Send(NameOf(AutopilotVS))
        End Set
    End Property

    Public Property AutopilotApproachEngaged As Boolean
        Get
            Return oAPApproach.Value <> 0
        End Get
        Set(value As Boolean)
            oAPApproach.Value = If(value, 1, 0)
            Send(NameOf(AutopilotApproachEngaged))
        End Set
    End Property

    Public Property AutoThrottleArmed As Boolean
        Get
            Return oATArm.Value <> 0
        End Get
        Set(value As Boolean)
            oATArm.Value = If(value, 1, 0)
            Send(NameOf(AutoThrottleArmed))
        End Set
    End Property

    Public ReadOnly Property AutothrottleAirspeedHoldAvailable As Boolean
        Get
            Return oATAvailable.Value <> 0
        End Get
    End Property

    Public Property AutoPilotFltDirectorEngaged As Boolean
        Get
            Return oFD.Value <> 0
        End Get
        Set(value As Boolean)
            oFD.Value = If(value, 1, 0)
            Send(NameOf(AutoPilotFltDirectorEngaged))
        End Set
    End Property

    ''' <summary>0 NAV, 1 GPS drives the autopilot's NAV mode.</summary>
    Public Property AutopilotNavGPSSwitch As Integer
        Get
            Return oNavGPS.Value
        End Get
        Set(value As Integer)
            oNavGPS.Value = value
            Send(NameOf(AutopilotNavGPSSwitch))
        End Set
    End Property

    ''' <summary>NAV1 OBS course in degrees.</summary>
    Public Property AutopilotCourse As Single
        Get
            Return oNav1OBS.Value
        End Get
        Set(value As Single)
            oNav1OBS.Value = CShort(((CInt(Math.Round(value)) Mod 360) + 360) Mod 360)
            Send(NameOf(AutopilotCourse))
        End Set
    End Property

    ' Texts for the autopilot display bindings.
    Public ReadOnly Property ApAltitude As String
        Get
            Return AutopilotAltitude.ToString()
        End Get
    End Property
    Public ReadOnly Property ApHeading As String
        Get
            Return AutopilotHeading.ToString("000")
        End Get
    End Property
    Public ReadOnly Property ApCourse As String
        Get
            Return CInt(AutopilotCourse).ToString("000")
        End Get
    End Property
    Public ReadOnly Property ApIAS As String
        Get
            Return CInt(AutopilotIAS).ToString()
        End Get
    End Property
    Public ReadOnly Property ApVS As String
        Get
            Return AutopilotVS.ToString()
        End Get
    End Property
#End Region

End Class
