' Chooses the spoken phrase for first contact with the current ATC controller, picked by
' controller type and, for departure and approach types, by whether it is the destination
' controller. It also switches background chatter on or off and stores that choice. Every phrase
' and setting is found under a key built as BaseID, then a number, then TelID.
Option Explicit On
Option Strict On

Partial Public Module modGlobalSpeech

    ''' <summary>
    ''' Each lookup falls back to "" when its key is absent, so callers cannot tell a missing phrase
    ''' from an unsupported controller type.
    ''' </summary>
    Private Function GetContactWithController() As String

        Dim strMessage As String

        ' VB runs only the first matching Case, so a type listed twice reads the earlier key:
        ' Clr_Twr and CLEARANCE_DEPARTURE_APPROACH_POOL read 9203,
        ' TOWER_GROUND_DEPARTURE_APPROACH_GROUP_POOL reads 9306. Reordering these cases changes
        ' those messages.
        Select Case gATCListener.ATCController.ATC.Type
            Case ATCControllerType.GLOBAL_ATC
                strMessage = gAppDataMgr.GetValue(BaseID & 8988 & TelID, "")

            Case ATCControllerType.ClearanceDelivery,
                ATCControllerType.Clr_Twr,
                ATCControllerType.CLEARANCE_DEPARTURE_APPROACH_POOL

                strMessage = gAppDataMgr.GetValue(BaseID & 9203 & TelID, "")

            Case ATCControllerType.Gnd_Twr,
                ATCControllerType.Clr_Twr,
                ATCControllerType.TOWER_GROUND_DEPARTURE_APPROACH_GROUP_POOL

                strMessage = gAppDataMgr.GetValue(BaseID & 9306 & TelID, "")

            ' Destination departure controllers read key 9409. All other departure controllers
            ' read 9388.
            Case ATCControllerType.DEPARTURE,
                ATCControllerType.DEPARTURE_POOL

                If gATCListener.ATCController.ATC.IsDestinationController Then
                    strMessage = gAppDataMgr.GetValue(BaseID & 9409 & TelID, "")
                Else
                    strMessage = gAppDataMgr.GetValue(BaseID & 9388 & TelID, "")
                End If

            Case ATCControllerType.APPROACH,
                ATCControllerType.GROUND_TWR_APPROACH_POOL,
                ATCControllerType.CLEARANCE_DEPARTURE_APPROACH_POOL,
                ATCControllerType.TOWER_GROUND_DEPARTURE_APPROACH_GROUP_POOL,
                ATCControllerType.GENERAL_DEPARTURE_APPROACH_POOL,
                ATCControllerType.GROUND_DEPARTURE_POOL_APPROACH_POOL,
                ATCControllerType.TOWER_GROUND_APPROACH_POOL,
                ATCControllerType.GROUND_DEPARTURE_APPROACH_GROUP_POOL,
                ATCControllerType.GROUND_TWR_DEPARTURE_POOL

                ' Approach and the pooled types that reach this case use 9420 for the destination
                ' controller and 9400 otherwise.
                If gATCListener.ATCController.ATC.IsDestinationController Then
                    strMessage = gAppDataMgr.GetValue(BaseID & 9420 & TelID, "")
                Else
                    strMessage = gAppDataMgr.GetValue(BaseID & 9400 & TelID, "")
                End If

            Case ATCControllerType.GROUND

                strMessage = gAppDataMgr.GetValue(BaseID & 9449 & TelID, "")

            ' Any type not listed above, including unknown values, yields an empty message.
            Case Else
                strMessage = ""
        End Select

        Return strMessage

    End Function

    Public Sub PlayChatter(boolPlay As Boolean)

        gPlayChatter = boolPlay

        ' The setting is saved under key 5781 on every call, even when the value has not changed.
        gAppDataMgr.SetBooleanValue(BaseID & 5781 & TelID, gPlayChatter, True)

        ' Turning chatter on unmutes and then loads controller audio. Turning it off only mutes
        ' and makes no load call.
        If gPlayChatter Then
            UnmuteAudio()
            LoadControllerAudio()
        Else
            MuteAudio()
        End If

    End Sub

End Module
