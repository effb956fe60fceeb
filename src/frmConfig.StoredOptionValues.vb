Partial Public Class frmConfig

    ' The weather sources as gCurWxSource holds them (the values the weather radio buttons store).
    Private Const kSIM_Weather As String = "SIM"
    Private Const kNOAA_Weather As String = "NOAA"
    Private Const kASN_Weather As String = "ASN"
    Private Const kOPUS_Weather As String = "OPUS"
    Private Const kFSGR_Weather As String = "FSGRW"
    Private Const kREX_Weather As String = "REX"

    ''' <summary>
    ''' The chatter options the four chatter radio buttons store in gChatterOption, as the chatter
    ''' engine (modGlobalSpeech PlayChatter) tells them apart: by airport is the country, airport
    ''' and controller folder ("Faceted"), by country the country and controller folder
    ''' ("Regional"), by controller the controller-type folders ("Selective"), and designated files
    ''' the user's own folder ("Custom", as frmConfig's chatter-folder button calls it).
    ''' </summary>
    Private NotInheritable Class eATCChatterNames
        Public Const ac2TrafficControllerByAirport As String = "Faceted"
        Public Const ac2TrafficControllerByCountry As String = "Regional"
        Public Const ac2TrafficControllerByController As String = "Selective"
        Public Const ac2TrafficControllerByFile As String = "Custom"
    End Class

    ''' <summary>
    ''' The program settings file (ProgramSettings.xml) in which the licence form keeps the
    ''' hardware id and the licence key (frmLicense: "HardwareId", "LicKey"); the settings page
    ''' shows both.
    ''' </summary>
    Private NotInheritable Class LicenceSettings
        Inherits AppSettings
        Public Const kHardwareValue As String = "HardwareId"
        Public Const kLicenseKeyValue As String = "LicKey"
    End Class

    Private ReadOnly p2aUpdateMonitor As New LicenceSettings

    ' The copy buttons read the licence settings too.
    Private ReadOnly Property oLicense As AppSettings
        Get
            Return p2aUpdateMonitor
        End Get
    End Property

End Class
