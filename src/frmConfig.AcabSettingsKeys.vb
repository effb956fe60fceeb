' Supplies the keys that the settings window saves its options under. Each key is a read-only
' property that returns acab applied to a fixed identifier string. Nothing is cached, so every
' read calls acab again. The chatter and audio handlers pass the boolean keys to
' gAppDataMgr.SetBooleanValue and the two time keys and the chatter key to SetValue. An identifier
' here has to stay the same as the one the start-up reads with, or a saved value is not found when
' it is read back.
Partial Public Class frmConfig

    ' Settings keys frmP2AMain.GetDBSettings reads at start-up only through acab("guid"): the handlers save
    ' under the same look-up, so that what is saved here is what is read there.

#Region "Settings keys frmP2AMain.GetDBSettings reads through acab"
    Private ReadOnly Property KEY_TERP_FOLDER As String
        Get
            ' The key text is not kept as a literal. Whatever acab returns for the identifier is
            ' the key, and it must convert to String.
            Return acab("e6142c83-9ec4-4af9-ba5b-d36881f52ebb")
        End Get
    End Property
    Private ReadOnly Property KEY_FLTPLN_FOLDER As String
        Get
            Return acab("85ea34f4-3f03-42cd-a7fa-1cf322bc204d")
        End Get
    End Property
    Private ReadOnly Property KEY_XPlaneFLTPLNPATH As String
        Get
            Return acab("9f070f25-ef56-4dff-9126-e7f7da9ea6da")
        End Get
    End Property
    Private ReadOnly Property KEY_LOAD_CLEARED_FPLN As String
        Get
            Return acab("005242a8-f59b-4493-8ae7-c3145998030f")
        End Get
    End Property
    Private ReadOnly Property KEY_EXPORT_CLEARED_FPLN As String
        Get
            Return acab("f3e9f606-ef52-48eb-bdc1-47bc813f9248")
        End Get
    End Property
    Private ReadOnly Property KEY_USE_XPLANE11 As String
        Get
            Return acab("11950577-1d9c-42ea-8b8e-ca23e56c1587")
        End Get
    End Property
    Private ReadOnly Property KEY_P2A_PROVIDE_ATIS As String
        Get
            Return acab("4125b01c-861c-43ac-aa5b-17390c1c33ce")
        End Get
    End Property
    Private ReadOnly Property KEY_DISPLAY_NEXT_ATC_WPT As String
        Get
            Return acab("aa25eb78-028d-4a2a-bd21-49d67e8cd549")
        End Get
    End Property
    Private ReadOnly Property KEY_DESTINATION_ONLY_TAXI_READBACKS As String
        Get
            Return acab("05a6e84d-3068-4f4c-99ef-f945219bd16f")
        End Get
    End Property
    Private ReadOnly Property KEY_EASY_CLEARANCE_READBACK As String
        Get
            Return acab("4cad2214-b1eb-4417-8e21-674bd26f79a4")
        End Get
    End Property
    Private ReadOnly Property KEY_INFO_AS_TOWER As String
        Get
            Return acab("5b88b738-7e59-4ab8-a1da-2c0eecf2a1b7")
        End Get
    End Property
    Private ReadOnly Property KEY_FSS_AS_TOWER As String
        Get
            Return acab("883d83e4-4564-432f-81a6-790f329b4e44")
        End Get
    End Property
    Private ReadOnly Property KEY_TERPS_PDF_FILE_FOLDER As String
        Get
            Return acab("d35c1743-6f75-4508-83ce-026e036c3cf6")
        End Get
    End Property
    Private ReadOnly Property KEY_MATCH_SIM_RWY As String
        Get
            Return acab("c11d3563-e571-48ed-868a-667b10294067")
        End Get
    End Property
    ''' <summary>
    ''' chkUseRandomVoices_CheckedChanged has no compare guard, so it saves under this key on every
    ''' change of the box, including changes made in code.
    ''' </summary>
    Private ReadOnly Property eOptUseRandomVoices As String
        Get
            Return acab("067e0849-160d-4e02-a96d-31fcd94f4a49")
        End Get
    End Property
    Private ReadOnly Property eOptDisplayRandomVoiceAssignments As String
        Get
            Return acab("e5f38603-d6ba-4cbb-b6d0-3ac7353b9d3a")
        End Get
    End Property
    Private ReadOnly Property eOptATCAssignsSIDs As String
        Get
            Return acab("07797f80-f4c1-4179-9a32-195f2d2da19a")
        End Get
    End Property
    Private ReadOnly Property eOptATCAssignsSTARs As String
        Get
            Return acab("8eb9ed0e-3ef7-4fc9-8945-260dcca1b67c")
        End Get
    End Property
    ''' <summary>
    ''' When True is saved here while ATC STAR assignment is off, the handler checks
    ''' chkATCAssignsSTARs. That box's handler then saves True under eOptATCAssignsSTARs as well.
    ''' </summary>
    Private ReadOnly Property eOptForceSTARAssignment As String
        Get
            Return acab("520bd77a-4f71-44e8-8cc1-1c240f55f017")
        End Get
    End Property
    Private ReadOnly Property eOptAtcAssignsApproaches As String
        Get
            Return acab("6a0826bb-9cc8-480c-8697-3853f3a6bd30")
        End Get
    End Property
    Private ReadOnly Property eExportSIDSTARWaypoints As String
        Get
            Return acab("6569e155-90ce-4d7f-9849-9c7c80a5f9d8")
        End Get
    End Property
    Private ReadOnly Property eOptATCIgnoresSpeedLimits As String
        Get
            Return acab("0c03ec84-971a-40ea-9a91-ec89b8d1299d")
        End Get
    End Property
    Private ReadOnly Property eOptATCIgnoresAltitudeSpeedLimit As String
        Get
            Return acab("715456e2-6e95-4642-937c-324c13eb72c5")
        End Get
    End Property
    ''' <summary>
    ''' The value is stored as whole seconds in text form. A spinner value of 12.6 passes through
    ''' CInt and is saved as "13".
    ''' </summary>
    Private ReadOnly Property eOptAltitudeChangeLeadTime As String
        Get
            Return acab("2c19af44-0516-4be3-a840-75f147b58079")
        End Get
    End Property
    Private ReadOnly Property eOptFreqChangeTime As String
        Get
            Return acab("d74986c5-7d82-4271-9c69-1efba3912bcd")
        End Get
    End Property
    ''' <summary>
    ''' When False is saved here, chkCopilotRespondsToRadio is cleared. If that box was checked, its
    ''' handler then saves False under eOptCopilotRespondsToRadio.
    ''' </summary>
    Private ReadOnly Property eOptCopilotChangesFreq As String
        Get
            Return acab("c32969bc-65c1-4cd5-84b8-e103e737b5d2")
        End Get
    End Property
    ''' <summary>
    ''' When True is saved here, the handler also checks chkCopilotChangesFreq. If that box changes,
    ''' its handler saves True under eOptCopilotChangesFreq, and True is saved under
    ''' eoInlineGrammarShow.
    ''' </summary>
    Private ReadOnly Property eOptCopilotRespondsToRadio As String
        Get
            Return acab("577a3d08-6bfc-45aa-8c7a-7ee14a72e2bc")
        End Get
    End Property
    Private ReadOnly Property eOptCopilotChangesXPDR As String
        Get
            Return acab("7f20b65c-b43b-4d0a-8559-4bc556946fee")
        End Get
    End Property
    ' The chatter option (gChatterOption)
    Private ReadOnly Property eATCChatterPath As String
        Get
            ' SetUpVoicePaths reads this key with an empty default. An empty or unrecognised value
            ' is rewritten as the by-file option, so after set-up the key holds one of the four
            ' chatter options.
            Return acab("f7f82d4c-df36-45d5-8069-8d439e24ae8c")
        End Get
    End Property
#End Region

End Class
