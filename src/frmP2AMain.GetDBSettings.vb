' Reads the program's saved settings through gAppDataMgr into shared globals, then applies a few
' of them to controls on the main form and builds a new call sign object. Each setting is fetched
' with a key passed through acab, and each call supplies its own fallback value. Numeric settings
' are guarded in different ways: some keep the global's earlier value unless the stored number is
' positive, some drop to fixed numbers, and some are floored with Math.Max. Some fallbacks depend
' on values set earlier, such as gUnitsOfMeasure and the combined switch setting, so the order of
' steps matters.
Imports P2A2021.modExtensions

Partial Public Class frmP2AMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing, so every result goes into globals or form controls.
    ''' There is no error handling here, so a conversion exception on one setting stops every later
    ''' setting from loading.
    ''' </summary>
    Private Sub GetDBSettings()
        ' Val reads the leading number of the text and gives 0 for empty or non-numeric text, and
        ' the floor keeps volume at or above 0.05. For example, stored "0" or "abc" gives 0.05,
        ' and the fallback "0.75" gives 0.75.
        gVolume = Math.Max(Val(gAppDataMgr.GetValue(acab("6d238dc3-e99c-49d8-9802-7a2c339200d5"), "0.75")), 0.05)
        ' String settings like this one are assigned exactly as returned, with no check on their
        ' content.
        gTERPSPDFFileFolderPath = gAppDataMgr.GetValue(acab("d35c1743-6f75-4508-83ce-026e036c3cf6"), "")

        Dim sTemp As String

        sTemp = gAppDataMgr.GetValue(acab("4870c499-7bc0-4b84-8014-b54bdc91fa77"), "")
        ' An empty result leaves the radius at whatever it held before this call. CInt rounds to
        ' the nearest integer with ties to even, so "2.5" gives 2, and it throws on non-numeric
        ' text.
        If Not String.IsNullOrEmpty(sTemp) Then gATCCenterRadius = CInt(sTemp)

        sTemp = gAppDataMgr.GetValue(acab("2d6bd3ef-6b95-4d84-925d-2e681c4dbe7c"), "")
        If Not String.IsNullOrEmpty(sTemp) Then gTowerRadius = CInt(sTemp)

        sTemp = gAppDataMgr.GetValue(acab("4ce696e5-ff2a-42f5-b5db-7bfad61c12cb"), "")
        If Not String.IsNullOrEmpty(sTemp) Then gDepartureRadius = CInt(sTemp)

        sTemp = gAppDataMgr.GetValue(acab("f60e0358-c872-4ef7-af83-b569db1ed781"), "")
        If Not String.IsNullOrEmpty(sTemp) Then gApproachRadius = CInt(sTemp)

        sTemp = gAppDataMgr.GetValue(acab("6292182b-d037-49d6-910a-b27819a35bd9"), "")
        If Not String.IsNullOrEmpty(sTemp) Then gControllerNameRadius = CInt(sTemp)

        Dim nVal As Double

        ' Val gives 0 for empty or unreadable text, so together with the positive test the earlier
        ' value survives empty, zero, negative or unreadable input. Stored "1500" replaces it with
        ' 1500.
        nVal = Val(gAppDataMgr.GetValue(acab("7f3928fa-b6c1-40bb-95a2-9f40a796e725"), ""))
        If nVal > 0 Then gMinEnrouteAGL = nVal

        nVal = Val(gAppDataMgr.GetValue(acab("e23f374e-e01f-407d-8849-a09b04adf632"), ""))
        If nVal > 0 Then gInitialSilenceTimeout = nVal

        ' These two reads have no positive test, unlike the reads around them. Whatever Val makes
        ' of the stored text or of the acab fallback is assigned, zero included.
        gEndSilenceTimeout = Val(gAppDataMgr.GetValue(acab("a16ed022-d1f0-44a3-8d6d-b80f64ac4753"), acab("9fe9199c-07ad-45ec-9e18-5ce8c3f9bff2")))
        gEndSIlenceTimeoutAmbiguous = Val(gAppDataMgr.GetValue(acab("d456455d-7d67-4330-8e27-eeb579fff6ee"), acab("9fe9199c-07ad-45ec-9e18-5ce8c3f9bff2")))

        nVal = Val(gAppDataMgr.GetValue(acab("0bb96942-72de-402d-88e6-d51b1fdaf921"), ""))
        If nVal > 0 Then gMinApproachAGL = nVal

        nVal = Val(gAppDataMgr.GetValue(acab("2a77e60e-42fd-468b-9a8a-2e91b50a5e90"), ""))
        If nVal > 0 Then gAllowedCourseDeviation = nVal

        nVal = Val(gAppDataMgr.GetValue(acab("bb2dbb31-37fa-4ac7-83a6-af20be7192e1"), ""))
        If nVal > 0 Then gVFRPatternAGL = nVal

        nVal = Val(gAppDataMgr.GetValue(acab("9bb61f07-3969-4396-b1ac-e087580cac77"), ""))
        If nVal > 0 Then gIFRPatternAGL = nVal

        ' these are the same across all sims
        gSaveLoadAirportFolder = gAppDataMgr.GetValue(acab("51b8bac0-0865-4da7-bdb4-60dd4e025a44"), "")
        gXPlaneRootFolder = gAppDataMgr.GetValue(acab("dee270ca-660e-45ff-85fe-b93f1ce3d11a"), "")
        gP3DRootFolder = gAppDataMgr.GetValue(acab("f4fc6d83-a323-46ff-9d05-bec22afdb587"), "")

        gMSFSRootFolder = gAppDataMgr.GetValue(acab("a2e7fada-721d-4f54-ab68-ed965fd19c8d"), "")
        gFSXRootFolder = gAppDataMgr.GetValue(acab("bc04ebc9-3f32-4c0a-bfe0-d7d88692ee1d"), "")

        gXplaneRootWXFolder = gAppDataMgr.GetValue(acab("192e7b29-719d-4b59-ab5c-51c3b78ba798"), "")
        gASNWeatherFolder = gAppDataMgr.GetValue(acab("95f130ce-96f7-408f-a8a3-23fa08f070bb"), "")
        gOPUSWeatherFolder = gAppDataMgr.GetValue(acab("b651b43a-94fc-4d1b-bd25-a241afb81d70"), "")
        gFSGRWFolder = gAppDataMgr.GetValue(acab("0306ffb1-7fb1-4d34-9d6e-bac25ae12d6c"), "")
        gREXWeatherFolder = gAppDataMgr.GetValue(acab("fa6a6c33-1e08-4683-8e42-ba9516ddfeb6"), "")

        gDefaultChatterRegion = gAppDataMgr.GetValue(acab("86e3b91f-2384-423a-a678-011ed533c491"), "")

        gChatterOption = gAppDataMgr.GetValue(acab("f7f82d4c-df36-45d5-8069-8d439e24ae8c"), "")

        gTERPFolder = gAppDataMgr.GetValue(acab("e6142c83-9ec4-4af9-ba5b-d36881f52ebb"), "")

        gFlightPlanFolder = gAppDataMgr.GetValue(acab("85ea34f4-3f03-42cd-a7fa-1cf322bc204d"), "")

        gLoadClearedFltPln = gAppDataMgr.GetBooleanValue(acab("005242a8-f59b-4493-8ae7-c3145998030f"), False)

        gExportClearedFltPln = gAppDataMgr.GetBooleanValue(acab("f3e9f606-ef52-48eb-bdc1-47bc813f9248"), False)
        gUseXPlane11Format = gAppDataMgr.GetBooleanValue(acab("11950577-1d9c-42ea-8b8e-ca23e56c1587"), True)
        gP2AProvidesATIS = gAppDataMgr.GetBooleanValue(acab("4125b01c-861c-43ac-aa5b-17390c1c33ce"), True)

        'added 12/20
        gDisplayNextATCWpt = gAppDataMgr.GetBooleanValue(acab("aa25eb78-028d-4a2a-bd21-49d67e8cd549"), False)

        gDestinationOnlyTaxiReadbacks = gAppDataMgr.GetBooleanValue(acab("05a6e84d-3068-4f4c-99ef-f945219bd16f"), True)
        gEasyClearanceReadback = gAppDataMgr.GetBooleanValue(acab("4cad2214-b1eb-4417-8e21-674bd26f79a4"), True)

        gInfoActsAsTower = gAppDataMgr.GetBooleanValue(acab("5b88b738-7e59-4ab8-a1da-2c0eecf2a1b7"), False)
        gFSSActsAsTower = gAppDataMgr.GetBooleanValue(acab("883d83e4-4564-432f-81a6-790f329b4e44"), False)

        gFSXFltPlanPath = gAppDataMgr.GetValue(acab("d822fe12-e2b9-48b3-b522-3c18960c7a1a"), "")
        gXPlaneFltPlanPath = gAppDataMgr.GetValue(acab("9f070f25-ef56-4dff-9126-e7f7da9ea6da"), "")
        gP3DFltPlanPath = gAppDataMgr.GetValue(acab("b4ff5ae2-ed6d-4c8d-b766-ffb62db9bd5f"), "")
        gForceDepRwy = gAppDataMgr.GetBooleanValue(acab("89b7e262-c3b7-4bd1-aa03-7a52b741b84e"), False)
        gForceArrRwy = gAppDataMgr.GetBooleanValue(acab("ef53a9d4-0886-4614-8c9f-b5caf93d2b44"), False)
        gMatchSIMRwy = gAppDataMgr.GetBooleanValue(acab("c11d3563-e571-48ed-868a-667b10294067"), False)

        gUseRandomVoices = gAppDataMgr.GetBooleanValue(acab("067e0849-160d-4e02-a96d-31fcd94f4a49"), False)
        gDisplayRandomVoiceAssignments = gAppDataMgr.GetBooleanValue(acab("e5f38603-d6ba-4cbb-b6d0-3ac7353b9d3a"), False)

        gForcePilotRunwaySelect = gAppDataMgr.GetBooleanValue(acab("0cd62d39-776d-4808-bc30-2d27281b53c2"), True)

        gAutoLoadRecommendedProcedures = gAppDataMgr.GetBooleanValue(acab("4d6fb16c-5f45-48a5-acd0-ac1cc5c9e651"), True)

        gShowInlineGrammarHelp = gAppDataMgr.GetBooleanValue(acab("5b8ec37d-9719-4ef4-9ff7-c88726645f1b"), True)

        gUseDecimalInsteadOfPoint = gAppDataMgr.GetBooleanValue(acab("d6559e2b-fe19-405d-89ab-0a61f22a63af"), False)
        gReverseComChannels = gAppDataMgr.GetBooleanValue(acab("5a1fad23-af20-4293-a576-0cb5feee0bab"), False)
        gRandomizeSIDsSTARs = gAppDataMgr.GetBooleanValue(acab("474d9f58-cf29-43df-97cf-436e4ba50159"), False)
        gRandomizeApproachTypes = gAppDataMgr.GetBooleanValue(acab("0fbd059e-c3f7-44dc-b06a-672db7214c89"), False)

        'alpha03 These next 5 settings are closely related.  They were separated only for alpha testing.  It is almost
        'always best to have them all the same value.  May put these back together with a more user friendly UI setting

        gATCAssignSIDs = gAppDataMgr.GetBooleanValue(acab("07797f80-f4c1-4179-9a32-195f2d2da19a"), True)

        gATCAssignsSTARs = gAppDataMgr.GetBooleanValue(acab("8eb9ed0e-3ef7-4fc9-8945-260dcca1b67c"), True)
        gForceSTARAssignment = gAppDataMgr.GetBooleanValue(acab("520bd77a-4f71-44e8-8cc1-1c240f55f017"), False)
        gATCAssignsApproaches = gAppDataMgr.GetBooleanValue(acab("6a0826bb-9cc8-480c-8697-3853f3a6bd30"), True)

        gShowCurrentlyAssignedFreq = gAppDataMgr.GetBooleanValue(acab("392e2207-6b55-4216-9e43-6154c4b6a697"), True)

        gCalcSafeEnRouteAltitudes = gAppDataMgr.GetBooleanValue(acab("eed73749-4f54-4827-b53b-6d3e4f1b5741"), False)

        gIgnoreBearingBasedAltitudes = gAppDataMgr.GetBooleanValue(acab("d3283a82-f0ba-4042-a874-ffeb6fea1ad0"), False)

        gIgnoreAirwayAltitudeRestrictions = gAppDataMgr.GetBooleanValue(acab("b6625be8-c11b-4621-8ee7-92844c52a6c6"), True)

        gIgnoreSIDAltitudeRestrictions = gAppDataMgr.GetBooleanValue(acab("90356f31-644d-4a1a-9cb5-ac7ca1509cd9"), False)

        gCurWxSource = gAppDataMgr.GetValue(acab("8d06cc30-0085-4eb5-991d-2e2785412a67"), acab("0e6e53da-3d8a-45c9-9b43-df43ccf479d3"))

        Dim bTempSwitch As Boolean?

        'special case for this one added to later release, to maintain previous behavior
        bTempSwitch = gAppDataMgr.GetBooleanValue(acab("edd7021e-5928-4c01-9ba4-780641e295ab"), False)
        ' GetBooleanValue returns into a nullable Boolean here. With no value, both switch flags
        ' become False; otherwise both take the single combined setting.
        If Not bTempSwitch.HasValue Then
            ' this is previous behavior with possible NULL value in DB
            gIgnoreBatterySwitch = False
            gIgnoreAvionicsSwitch = False
        Else
            gIgnoreBatterySwitch = bTempSwitch
            gIgnoreAvionicsSwitch = bTempSwitch
        End If

        'then overwrite with new distinct settings

        gIgnoreAvionicsSwitch = gAppDataMgr.GetBooleanValue(acab("81bbba42-1a31-4d13-bc85-6fbecd9f781d"), gIgnoreAvionicsSwitch)
        ' These reads pass the flags just set as their fallbacks. When the separate keys are
        ' absent, each flag keeps the combined setting; when they are present, they override it.
        gIgnoreBatterySwitch = gAppDataMgr.GetBooleanValue(acab("7c704d7a-7b5c-41e4-880d-7822eff4a1d1"), gIgnoreBatterySwitch)

        '2/28/18

        gEliminateProgramClosingWarning = gAppDataMgr.GetBooleanValue(acab("2d2c47cd-b323-4702-8945-76f8ef5b4f27"), False)

        gEnableHiddenAcft = gAppDataMgr.GetBooleanValue(acab("7329e7b6-bbf7-4d6a-960e-72bf27c2dd24"), False)

        gDisableAutoDisconnect = gAppDataMgr.GetBooleanValue(acab("eb231f10-0e32-4baf-9a97-740b6c183ef1"), False)
        gAllowNegativeScreenLocations = gAppDataMgr.GetBooleanValue(acab("bb004135-de24-4d4b-bb8b-4817d159b85d"), False)
        gStartOnMainScreen = gAppDataMgr.GetBooleanValue(acab("82add8a3-ca0e-4148-808d-8c3e0744a9db"), False)

        gSilenceConnectTone = gAppDataMgr.GetBooleanValue(acab("51c48881-4ee5-4353-8bec-9c693ed3e253"), False)

        gPauseOnSIMPause = gAppDataMgr.GetBooleanValue(acab("48228768-aead-422f-87e8-4d232b2af793"), False)
        ' An absent value gives the default returned by acab, which is hidden (not a number here):
        ' then the mode keeps its first value (IAS, indicated MSL).
        Integer.TryParse(gAppDataMgr.GetValue(acab("3bd32548-3d7e-42a5-b674-9c3a418c1a32"), acab("223eb6f9-a6ea-482d-8659-d9ce7ae1c936")), gAirspeedDisp)
        ' Integer.TryParse writes 0 to its output whenever the text is not an integer, so
        ' unreadable text for either display mode sets that mode to 0.
        Integer.TryParse(gAppDataMgr.GetValue(acab("2761439a-2b0e-470b-9db6-0ce4bad6003c"), acab("223eb6f9-a6ea-482d-8659-d9ce7ae1c936")), gAltitudeDisp)

        gExportSIDSTARWaypoints = gAppDataMgr.GetBooleanValue(acab("6569e155-90ce-4d7f-9849-9c7c80a5f9d8"), False)

        gATCIgnoresSpeedLimits = gAppDataMgr.GetBooleanValue(acab("0c03ec84-971a-40ea-9a91-ec89b8d1299d"), False)

        gATCIgnoresAltitudeSpeedLimit = gAppDataMgr.GetBooleanValue(acab("715456e2-6e95-4642-937c-324c13eb72c5"), False)

        gATCAssignsSquawkCodes = gAppDataMgr.GetBooleanValue(acab("2e216e66-4bcb-4027-9e67-5e018dbb9b9b"), True)

        nVal = Val(gAppDataMgr.GetValue(acab("2c19af44-0516-4be3-a840-75f147b58079"), ""))
        ' Here a fixed number is used instead of keeping the old value: empty, zero, negative or
        ' unreadable text gives 30, and the next setting gives 40. Stored "45" gives 45.
        If nVal > 0 Then
            gAltitudeChangeLeadTimeSec = nVal
        Else
            gAltitudeChangeLeadTimeSec = 30
        End If

        nVal = Val(gAppDataMgr.GetValue(acab("d74986c5-7d82-4271-9c69-1efba3912bcd"), ""))
        If nVal > 0 Then
            gFreqChangeTime = nVal
        Else
            gFreqChangeTime = 40
        End If

        ' Both vector distances are assigned without a positive test. Their fallback text also
        ' comes through acab before Val reads it.
        gVectorLegDistance = Val(gAppDataMgr.GetValue(acab("386baf85-b44b-4b85-8c2a-24b85bd1a1ac"), acab("345ba6fc-a263-42ab-a1d5-ba219142e872")))
        gVectorExtFinalDist = Val(gAppDataMgr.GetValue(acab("b7de2930-aedb-4920-8640-a746b3d92d29"), acab("23fc8eaa-8752-436d-96fd-6caa4ecbd4ed")))

        gCopilotChangesFrequencies = gAppDataMgr.GetBooleanValue(acab("c32969bc-65c1-4cd5-84b8-e103e737b5d2"), True)

        gCopilotRespondsToRadio = gAppDataMgr.GetBooleanValue(acab("577a3d08-6bfc-45aa-8c7a-7ee14a72e2bc"), True)
        gCopilotChangesXPDR = gAppDataMgr.GetBooleanValue(acab("7f20b65c-b43b-4d0a-8559-4bc556946fee"), False)

        ' All six labels follow one flag, so they are shown or hidden together each time settings
        ' load.
        lblAssignedFreq.Visible = gShowCurrentlyAssignedFreq
        lblAssignedFreqTitle.Visible = gShowCurrentlyAssignedFreq
        lblAssgnAPPR.Visible = gShowCurrentlyAssignedFreq
        lblAssgnAPPRTitle.Visible = gShowCurrentlyAssignedFreq
        lblAssgnSTAR.Visible = gShowCurrentlyAssignedFreq
        lblAssgnSTARTitle.Visible = gShowCurrentlyAssignedFreq

        ' This only ever makes the button visible. When the flag is False, the button's visibility
        ' is left as it was.
        If gShowInlineGrammarHelp Then
            btnSayIt.Visible = True
        End If

        nVal = Val(gAppDataMgr.GetValue(acab("bc03bf0e-680d-4d2a-941a-888b3a55ab6f"), ""))
        If nVal > 0 Then
            gAltVar = nVal
        Else
            ' The fallback depends on gUnitsOfMeasure, which must already be set before this
            ' method runs: metric gives 50, and anything else gives 150. IIf evaluates both
            ' branches and returns Object, which is converted on assignment.
            gAltVar = IIf(gUnitsOfMeasure = InternationalUnitValue.Metric, 50, 150)
        End If

        nVal = Val(gAppDataMgr.GetValue(acab("d40a7a4e-5822-47ec-afd2-b9ab150ea585"), ""))
        If nVal > 0 Then
            gAltChgRate = nVal
        Else
            ' Same pattern, with 130 for metric and 400 otherwise. Stored "300" gives 300 in
            ' either unit system.
            gAltChgRate = IIf(gUnitsOfMeasure = InternationalUnitValue.Metric, 130, 400)
        End If

        ' Empty or unreadable text gives 0 from Val, and the floor then yields 30. For example,
        ' "45" gives 45 and "10" gives 30. CShort rounds fractions, so "44.5" becomes 44, and it
        ' throws OverflowException above 32767.
        gHeadingWarningInterval = Math.Max(CShort(Val(gAppDataMgr.GetValue(acab("9f7a234b-3db2-4cc4-b4ac-ee5a26c7f93d"), ""))), 30)

        gAltWarningInterval = Math.Max(CShort(Val(gAppDataMgr.GetValue(acab("aa12e1ba-5745-406c-8ba7-f72eea304176"), ""))), 30)

        ' This interval has no floor of 30 and no CShort conversion, unlike the two intervals
        ' before it and the one after it.
        gClimbDescentWarningInterval = Val(gAppDataMgr.GetValue(acab("ff867464-f18e-495e-beda-03132ecbb3ac"), acab("7a92f051-6d32-4ea7-abcd-86d48e4c9d39")))

        gOffCourseWarningInterval = Math.Max(CShort(Val(gAppDataMgr.GetValue(acab("8fbeaea1-e341-4b5d-8cce-0d2cc97f14e2"), ""))), 30)

        ' The fallback of 5 replaces a zero, negative or unreadable value, not just a missing one.
        nVal = Val(gAppDataMgr.GetValue(acab("c5f0d160-fa6d-4487-a562-aa6528c2823f"), ""))
        If nVal > 0 Then
            gHdgVar = nVal
        Else 'default value for existing users w/o saved settings and legacy
            gHdgVar = 5
        End If

        ' Each call builds a new CallSign, replaces the global reference, and then calls Load on
        ' it. This runs last, after every global above has been set.
        gCallSign = New CallSign
        gCallSign.Load()

    End Sub

End Class
