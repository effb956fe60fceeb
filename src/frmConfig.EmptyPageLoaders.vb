Partial Public Class frmConfig

    ' The page loaders frmConfig_Load calls that no piece declares. Every control of these pages
    ' is already loaded by frmConfig_Load itself (units, map centring, window and taskbar options,
    ' the X-Plane host, plug-in folder and traffic) and by LoadInvisibleFeatures (aircraft
    ' switches, screen and hidden-aircraft options, flight-plan folders); the two check boxes
    ' without a stored setting (chkUseSlowXPLink, chkIgnoreAIRACGateInfo) keep their designer
    ' state. Nothing is left for these loaders to set.

    ''' <summary>The aircraft data sets page (no control of its own).</summary>
    Private Sub LoadACDatasets()
    End Sub

    ''' <summary>The aircraft options (loaded with the other options in LoadInvisibleFeatures).</summary>
    Private Sub LoadAircraftSettings()
    End Sub

    ''' <summary>The map options (centring on zoom is set in frmConfig_Load).</summary>
    Private Sub LoadMapSettings()
    End Sub

    ''' <summary>The window options (the taskbar options are set in frmConfig_Load).</summary>
    Private Sub LoadWindowSettings()
    End Sub

    ''' <summary>The simulator options (the X-Plane host and traffic are set in frmConfig_Load).</summary>
    Private Sub LoadSimulatorSettings()
    End Sub

End Class
