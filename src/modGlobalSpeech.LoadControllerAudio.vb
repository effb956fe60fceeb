' Chooses a folder of recorded ATC chatter for the current controller and stores it in the module
' field sPath, or falls back to InitChatterEngine when chatter is configured but no audio option
' or folder applies. LoadControllerAudio resolves a country code, builds candidate paths for the
' "Faceted", "Regional" or "Selective" option with fallbacks, and calls PopulateFilesList once a
' folder exists, except for ASOS, AWOS and ATIS controllers. GetCurrentRegionName turns an ICAO
' code's first letter into a region folder name for the Selective layout. AddChatterFilesFromPath
' reads sPath and appends matching files to arys, so sPath must be set and arys created before it
' runs.
Option Explicit On

Imports P2A2021
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Speech.Synthesis
Imports System.Speech.Recognition
Imports System.ServiceModel
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports NAudio.Wave

Partial Public Module modGlobalSpeech


    ''' <summary>
    ''' Does nothing unless gPlayChatter is set; every exit after the option checks either leaves
    ''' sPath chosen or hands control to the synthesized engine.
    ''' </summary>
    Public Sub LoadControllerAudio()

        Dim sTmp As String = LoadResString(264968) ' "pwLoadControllerAudio: "

        If gPlayChatter Then

            ' Any missing link in the listener, controller or ATC chain, or a controller of type
            ' NONE, resets the chatter data and stops before any path is built.
            If gATCListener Is Nothing OrElse gATCListener.ATCController Is Nothing OrElse gATCListener.ATCController.ATC Is Nothing OrElse gATCListener.ATCController.ATC.Type = ATCControllerType.NONE Then
                ' Do nothing ... release file handles and return
                InitializeChatterData()
                Return
            End If
            ' sTmp is reassigned at each stage, so the trace in the Catch names the last stage
            ' reached before an exception.
            Try
                gChatterDataMgr.SaveAppSettings()
                ' "None" skips all folder lookups and goes straight to the engine chosen by
                ' GetChatterEngineState.
                If gChatterOption = "None" Then
                    InitChatterEngine(GetChatterEngineState())
                    Return
                End If

                ' An empty or missing app-data value makes gSoundDirectory the root for every path
                ' below.
                Dim sAudioDir As String = gAppDataMgr.GetValue(GetResString(101044), "") ' "outerMarker"
                Dim sLocalAudioDir As String = "" ' "C:\CALRETEC files\Chatter"
                If String.IsNullOrEmpty(sAudioDir) Then
                    sLocalAudioDir = gSoundDirectory
                Else
                    sLocalAudioDir = sAudioDir
                End If

                Dim sCountry As String = ""
                Dim AP As Airport
                ' Country lookup order is the controller airport's country code, then the nearest
                ' airport's, then sChatterCountry from an earlier call; each successful lookup
                ' refreshes sChatterCountry.
                If {"Faceted", "Regional", "Selective"}.Contains(gChatterOption) Then
                    sTmp = LoadResString(265017) ' "with no local ATC:  - using Rules of Engagement"  ' Selective ...
                    If gATCListener.ATCController.Airport Is Nothing OrElse String.IsNullOrEmpty(gATCListener.ATCController.Airport.CountryCode) Then
                        AP = gAcft.NearestAirport
                        If AP Is Nothing OrElse String.IsNullOrEmpty(AP.CountryCode) Then
                            sCountry = sChatterCountry
                        Else sCountry = AP.CountryCode : sChatterCountry = sCountry
                        End If
                    Else
                        sCountry = gATCListener.ATCController.Airport.CountryCode
                        sChatterCountry = sCountry
                    End If

                    If Not String.IsNullOrEmpty(sCountry) Then
                        ' Only the first character is tested here, so any code starting with E or
                        ' L takes this branch before the exact-match cases below are tried.
                        If CStr(sCountry.First) = "E" OrElse CStr(sCountry.First) = "L" Then
                            sCountry = GetResString(265060)
                        ElseIf sCountry = GetResString(265065) Then
                            sCountry = GetResString(265070)
                        ElseIf {GetResString(265075)}.Contains(sCountry) Then
                            sCountry = GetResString(265152)
                        ElseIf sCountry = GetResString(265157) Then
                            sCountry = GetResString(265162)
                        ElseIf sCountry = GetResString(265167) Then
                            sCountry = GetResString(265172)
                        End If
                    End If
                End If

                Select Case gChatterOption
                    Case "Faceted"

                        sTmp = LoadResString(265177) ' "we have a specified audio type"
                        ' get the directory from app data...if there is already a forward slash...there is an entry
                        If sLocalAudioDir.Contains(GetResString(101127)) OrElse Not Directory.Exists(sLocalAudioDir + GetResString(101127)) Then
                            If gATCListener.ATCController.Airport IsNot Nothing Then
                                sPath = sLocalAudioDir + GetResString(8732) + sCountry + GetResString(8732) + gATCListener.ATCController.Airport.ICAO_Code + GetResString(8732) + gATCListener.ATCController.ATC.TypeCode
                            Else
                                sPath = sLocalAudioDir + GetResString(8732) + sCountry + GetResString(8732) + gATCListener.ATCController.ATC.TypeCode
                            End If

                            ' When the controller has no airport, this candidate equals the one
                            ' just tried, so the check only matters for the airport-specific path.
                            If Not Directory.Exists(sPath) Then
                                sPath = sLocalAudioDir + GetResString(8732) + sCountry + GetResString(8732) + gATCListener.ATCController.ATC.TypeCode
                            End If

                            If Not Directory.Exists(sPath) Then ' do we have the controller in the main directory
                                sPath = sLocalAudioDir + GetResString(8732) + gATCListener.ATCController.ATC.TypeCode
                            End If

                        Else ' have entry for chatter directory in app data
                            If gATCListener.ATCController.Airport IsNot Nothing Then
                                sPath = sLocalAudioDir + GetResString(265230) + sCountry + GetResString(8732) + gATCListener.ATCController.Airport.ICAO_Code + GetResString(8732) + gATCListener.ATCController.ATC.TypeCode
                            Else
                                sPath = sLocalAudioDir + GetResString(265230) + sCountry + GetResString(8732) + gATCListener.ATCController.ATC.TypeCode
                            End If

                            If Not Directory.Exists(sPath) Then
                                sPath = sLocalAudioDir + GetResString(265230) + sCountry + GetResString(8732) + gATCListener.ATCController.ATC.TypeCode
                            End If

                            If Not Directory.Exists(sPath) Then ' do we have the controller in the main directory
                                sPath = sLocalAudioDir + GetResString(265230) + gATCListener.ATCController.ATC.TypeCode
                            End If
                        End If

                    Case "Regional"
                        sTmp = LoadResString(265257) ' "Using Regional Audio ..."
                        ' Same root test as Faceted, but with no airport level: country plus type
                        ' code first, then type code under the root.
                        If sLocalAudioDir.Contains(GetResString(101127)) OrElse Not Directory.Exists(sLocalAudioDir + GetResString(101127)) Then
                            sPath = sLocalAudioDir + GetResString(8732) + sCountry + GetResString(8732) + gATCListener.ATCController.ATC.TypeCode
                            If Not Directory.Exists(sPath) Then ' try again
                                sPath = sLocalAudioDir + GetResString(8732) + gATCListener.ATCController.ATC.TypeCode
                            End If
                        Else
                            sPath = sLocalAudioDir + GetResString(265230) + sCountry + GetResString(8732) + gATCListener.ATCController.ATC.TypeCode
                            If Not Directory.Exists(sPath) Then ' try again
                                sPath = sLocalAudioDir + GetResString(265230) + gATCListener.ATCController.ATC.TypeCode
                            End If
                        End If

                    Case "Selective"
                        sTmp = LoadResString(265310) ' "using Selective Audio"
                        Dim sTC As String = gATCListener.ATCController.ATC.TypeCode
                        ' The type code is lower-cased only for the comparison. For example,
                        ' "Gate" at the departure airport becomes "DGate". The destination airport
                        ' is consulted only when there is no departure airport. With no flight
                        ' plan or no controller airport, on the ground gives D, and airborne or no
                        ' aircraft gives A.
                        If {"pushback", "apron", "gate"}.Contains(sTC.ToLower) Then
                            If Not gATCFlightPlan Is Nothing AndAlso Not gATCFlightPlan.DepartureAirport Is Nothing AndAlso gATCListener.ATCController.Airport IsNot Nothing Then
                                If gATCListener.ATCController.Airport.ICAO_Code = gATCFlightPlan.DepartureAirport.ICAO_Code Then
                                    sTC = "D" & sTC
                                Else
                                    sTC = "A" & sTC
                                End If
                            ElseIf Not gATCFlightPlan Is Nothing AndAlso Not gATCFlightPlan.DestinationAirport Is Nothing AndAlso gATCListener.ATCController.Airport IsNot Nothing Then
                                If gATCListener.ATCController.Airport.ICAO_Code = gATCFlightPlan.DestinationAirport.ICAO_Code Then
                                    sTC = "A" & sTC
                                Else
                                    sTC = "D" & sTC
                                End If
                            Else
                                If gAcft IsNot Nothing Then
                                    If gAcft.OnGround Then
                                        sTC = "D" & sTC
                                    Else
                                        sTC = "A" & sTC
                                    End If
                                Else
                                    sTC = "A" & sTC
                                End If

                            End If
                        End If
                        ' Runs after the D/A prefixing, so only bare "departure" or "arrival" type
                        ' codes become "TWR"; prefixed gate-type codes are left as they are.
                        If {"departure", "arrival"}.Contains(sTC.ToLower) Then
                            sTC = "TWR"
                        End If

                        ' sLocalAudioDir can only be empty here if gSoundDirectory was empty too.
                        If String.IsNullOrEmpty(sLocalAudioDir) Then
                            sLocalAudioDir = gSoundDirectory & GetResString(101127)
                        End If

                        ' ensure local directory has countryor region folder
                        If gChatterOption = "Selective" Then
                            ' The root gets resource 101127 appended only when it ends with none
                            ' of the four known suffixes and holds neither of the two expected
                            ' subfolders.
                            If Not sLocalAudioDir.EndsWith(GetResString(101127)) AndAlso Not sLocalAudioDir.EndsWith(GetResString(104503)) AndAlso Not sLocalAudioDir.EndsWith(GetResString(104528)) AndAlso Not sLocalAudioDir.EndsWith(GetResString(104559)) Then
                                If Not Directory.Exists(sLocalAudioDir & GetResString(101085)) AndAlso Not Directory.Exists(sLocalAudioDir & GetResString(101102)) Then
                                    sLocalAudioDir &= GetResString(101127)
                                End If
                            End If
                            ' Returning here skips InitChatterEngine and leaves sPath holding
                            ' whatever an earlier call stored.
                            If Not Directory.Exists(sLocalAudioDir & GetResString(101085)) AndAlso Not Directory.Exists(sLocalAudioDir & GetResString(101102)) Then
                                Dim dr As DialogResult = MessageBox.Show(LoadResString(265436), LoadResString(104990), MessageBoxButtons.OK, MessageBoxIcon.Error) ' "Ensure your outer marker path is set to a country such as US or France to use Selective (or Regional or Faceted) Audio type"
                                Return
                            End If
                        End If


                        'initial
                        sPath = sLocalAudioDir
                        Dim sArArpt As String
                        ' With the region layout, the region folder is used only if its type-code
                        ' subfolder exists and holds at least one file; otherwise the
                        ' gDefaultChatterRegion folder is used without checking it exists. For
                        ' example, a controller type "Gate" at the departure airport gives sPath =
                        ' root & res265816 & region & res265835 & "DGate".
                        If Directory.Exists(sPath & GetResString(101085)) Then
                            sArArpt = GetCurrentRegionName()
                            If Not String.IsNullOrEmpty(sArArpt) Then

                                'now we have a region name...so, check if path exists with that region name
                                Dim sTmpPath As String = sPath & GetResString(265816) & sArArpt
                                If Directory.Exists(sTmpPath) Then
                                    Dim str() As String = If(Directory.Exists(sTmpPath & GetResString(265835) & sTC), Directory.GetFiles(sTmpPath & GetResString(265835) & sTC), New String() {}) ' \sTc
                                    If str.Count > 0 Then
                                        sPath = sTmpPath & GetResString(265835) & sTC
                                    Else
                                        sPath = sPath & GetResString(265816) & gDefaultChatterRegion & GetResString(265835) & sTC
                                    End If
                                Else
                                    sPath = sPath & GetResString(265816) & gDefaultChatterRegion & GetResString(265835) & sTC
                                End If
                            Else
                                sPath = sPath & GetResString(265816) & gDefaultChatterRegion & GetResString(265835) & sTC
                            End If
                        Else
                            ' Without the region subfolder, the type-code folder sits directly
                            ' under the root.
                            sPath = sPath & GetResString(265835) & sTC
                        End If

                    ' Reached by any option other than "None" and the three handled above, which
                    ' can only come from the setting value.
                    Case Else
                        sTmp = LoadResString(265862) ' "trying to use default TTS Host with no chatter option..."
                        InitChatterEngine(GetChatterEngineState())
                        Return

                End Select

                sTmp = LoadResString(265935) '"Selected audio type with controller "
                Trace.WriteLine(gATCListener.ATCController.ATC.TypeCode & ", sPath: " & sPath)

                ' A path that was never set or does not exist falls back to the synthesized engine
                ' instead of loading files.
                If String.IsNullOrEmpty(sPath) OrElse Not Directory.Exists(sPath) Then
                    InitChatterEngine(GetChatterEngineState())
                    Return
                End If

                ' Weather and ATIS controllers return with sPath set but neither PopulateFilesList
                ' nor InitChatterEngine is called.
                If {ATCControllerType.ASOS, ATCControllerType.AWOS, ATCControllerType.ATIS}.Contains(gATCListener.ATCController.ATC.Type) Then
                    Return
                Else
                    Call PopulateFilesList()
                End If

            Catch ex As Exception
                Trace.WriteLine(GetResString(266019) & sTmp)
                Trace.WriteLine(ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns "" only when the listener or its controller is missing; every other path ends in a
    ''' region name or gDefaultChatterRegion.
    ''' </summary>
    Public Function GetCurrentRegionName() As String
        Dim sCtyDflt As String = ""

        If gATCListener Is Nothing OrElse gATCListener.ATCController Is Nothing Then
            Return ""
        End If

        ' The ICAO code comes from the ATC entry's airport, or else from the nearest large airport
        ' to the aircraft within 600; with neither, the default region is returned.
        Dim atcTmp As ATCController = gATCListener.ATCController.ATC
        If atcTmp IsNot Nothing AndAlso atcTmp.Airport IsNot Nothing Then
            sCtyDflt = atcTmp.Airport.ICAO_Code
        Else
            If Not gAcft Is Nothing Then
                Dim ap As Airport = FlightData.GetNearestLargeAirport(gAcft.Position, 600)
                If Not ap Is Nothing Then sCtyDflt = ap.ICAO_Code
            End If
        End If
        If String.IsNullOrEmpty(sCtyDflt) Then Return gDefaultChatterRegion

        Dim sTmp As String = ""
        ' Cases are tested in order and the first whose letter list holds the code's first
        ' character wins. For example, "KJFK" starts with K and takes the first branch with "C",
        ' while a code starting with X falls to gDefaultChatterRegion.
        Select Case True
            Case {"C", "K"}.Contains(sCtyDflt.Substring(0, 1))
                sTmp = LoadResString(142607) ' "Canada"
            Case {"E", "L"}.Contains(sCtyDflt.Substring(0, 1))
                sTmp = LoadResString(101173) ' "Europe"
            Case {"R", "V"}.Contains(sCtyDflt.Substring(0, 1))
                sTmp = LoadResString(142620) ' "Asia"
            Case {"G", "H"}.Contains(sCtyDflt.Substring(0, 1))
                sTmp = LoadResString(142633) ' "Africa"
            Case {"S", "A", "P", "O"}.Contains(sCtyDflt.Substring(0, 1))
                sTmp = LoadResString(266078) ' "Oceania"
            Case {"U", "B", "D", "Y"}.Contains(sCtyDflt.Substring(0, 1))
                sTmp = LoadResString(142585) ' "NorthAmerica"
            Case {"M", "T", "N"}.Contains(sCtyDflt.Substring(0, 1)) ' "MTN" = caribean
                sTmp = LoadResString(142598) ' "SouthAmerica"
            Case {"W"}.Contains(sCtyDflt.Substring(0, 1))
                sTmp = LoadResString(266093) ' "scandanavia"
            Case {"Z"}.Contains(sCtyDflt.Substring(0, 1)) ' replace Z with a China folder
                sTmp = LoadResString(266116) ' "China"
            Case Else
                sTmp = gDefaultChatterRegion
        End Select
        Return sTmp
    End Function

    ''' <summary>
    ''' Filled by AddChatterFilesFromPath, which only appends, so the list must be created first and
    ''' files accumulate across calls unless it is cleared elsewhere.
    ''' </summary>
    Dim arys As List(Of String)
    ''' <summary>
    ''' Remembered country code, kept between calls so a later lookup with no airport country can
    ''' still pick a country folder.
    ''' </summary>
    Dim sChatterCountry As String

    ''' <summary>
    ''' Chosen audio folder: written by LoadControllerAudio and read by AddChatterFilesFromPath, so
    ''' its value is only current after a full LoadControllerAudio pass.
    ''' </summary>
    Dim sPath As String

    Private Sub AddChatterFilesFromPath()
        ' Files whose full path matches the resource pattern are left out; the test runs on the
        ' whole path, so a match in a folder name excludes every file in it.
        Dim reg As Regex = New Regex(GetResString(266129), RegexOptions.IgnoreCase) ' "\d"
        ' Directory.GetFiles throws if sPath does not exist, and nothing here catches it.
        Dim linq = From file In Directory.GetFiles(sPath)
                   Where Not reg.IsMatch(file)
        Dim playmeAfter As IEnumerable(Of String) = linq

        ' ToArray runs the query once, so the filter is applied to the folder's contents at this
        ' moment.
        arys.AddRange(playmeAfter.ToArray)
    End Sub


End Module
