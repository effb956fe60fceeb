Public Module modP2AConfigGlobal

    ' Globals the settings window (frmConfig.XPDRMiniHotKeys, frmConfig.XP115PluginAndDeactivate) uses that no module declares.

    ''' <summary>The caption of the settings window's message boxes: the program's name.</summary>
    Public gAppName As String = Application.ProductName

    ''' <summary>
    ''' The product code sent to the licence server on deactivation: the one frmLicense activates
    ''' the key with.
    ''' </summary>
    Public gSimName As String = "YOUR_PRODUCT_CODE"

    ''' <summary>
    ''' When set, the next change of the chatter volume box is neither stored nor applied
    ''' (numChatterVolume_ValueChanged clears it again).
    ''' </summary>
    Public gNumVolChangeFromValidStateFlg As Boolean

End Module
