' Lets the user bring a flight plan into the app in one of two ways: by pasting text in a chosen
' source format, or by fetching the latest plan for a numeric user id from the SimBrief XML API. A
' paste import hands the text to the FltPlan import method that matches the format and, on
' success, publishes the new plan through gOnGPSFlightPlanChanged. A SimBrief import reads cruise
' data, airports, runways, an optional call sign and the route from the XML. It then builds a
' fresh gGPSFlightPlan with BuildRoute, optionally attaches SID and STAR plans, and publishes the
' plan. Both paths raise gImportingFlightPlan while they run and clear it in a Finally. Options
' are saved through gAppDataMgr and reloaded on Load.
Imports P2A2021
Imports System.Xml

Public Class frmFPLPaste

    ''' <summary>
    ''' Restores the saved source format, SimBrief id and checkbox options from gAppDataMgr.
    ''' Changing the combo selection here fires cbSourceFormat_SelectedIndexChanged, which fills the
    ''' notes label and writes the source straight back to app data.
    ''' </summary>
    Private Sub frmFPLPaste_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sLastFPLSource As String = ""
        sLastFPLSource = gAppDataMgr.GetValue(KEY_FPLPasteOptions_FPLSource, "")

        Me.txtSimBriefId.Text = gAppDataMgr.GetValue(KEY_FPLPasteOptions_SimBriefId, "")
        Me.chkSimBriefImportCallSign.Checked = gAppDataMgr.GetBooleanValue(KEY_FPLPasteOptions_SimBriefImportCallSign, False).Value
        Me.chkImportProcedures.Checked = gAppDataMgr.GetBooleanValue(KEY_FPLPasteOptions_SimBriefImportProcedures, False).Value
        ' gHidePilotId is global state that chkHidePilotId_CheckedChanged also updates. Checking
        ' the box here fires that handler, which stores the same value again.
        gHidePilotId = gAppDataMgr.GetBooleanValue(KEY_FPLPasteOptions_HidePilotId, False).Value
        Me.chkHidePilotId.Checked = gHidePilotId

        ' If a saved source no longer matches any list item, nothing is selected. The notes stay
        ' empty, and the import Select Case matches no case.
        If sLastFPLSource <> "" Then
            Me.cbSourceFormat.SelectedItem = sLastFPLSource
        Else
            Me.cbSourceFormat.SelectedIndex = 0
        End If
        ' Hides the id box when the user chose to hide the pilot id. chkHidePilotId_CheckedChanged
        ' applies the same rule when the box changes.
        If gHidePilotId Then
            Me.txtSimBriefId.Visible = False
            Me.txtSimBriefId.Visible = False
        Else
            Me.txtSimBriefId.Visible = True
            Me.txtSimBriefId.Visible = True
        End If
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Empty input does nothing. The selected combo text picks the importer. If no case matches,
    ''' bResult stays False and the failure message is shown.
    ''' </summary>
    Private Sub btnFPLImport_Click(sender As Object, e As EventArgs) Handles btnFPLImport.Click
        If Me.txtPastedInput.Text.Length > 0 Then
            Try
                Me.Cursor = Cursors.WaitCursor
                Dim iNewFPL As New FltPlan
                Dim bResult As Boolean
                ' The flag is set before any importer runs and cleared in Finally. Other code can
                ' therefore tell that an import is under way, even if the importer throws.
                gImportingFlightPlan = True
                ' The cases compare SelectedItem with the exact strings in the combo list.
                ' Renaming a list item needs the same change here and in
                ' cbSourceFormat_SelectedIndexChanged.
                Select Case Me.cbSourceFormat.SelectedItem
                    Case "FlightAware"
                        bResult = iNewFPL.ImportFlightAwareFltPlan(Me.txtPastedInput.Text)
                    Case "SimBrief"
                        bResult = iNewFPL.ImportFromSimBrief(Me.txtPastedInput.Text)
                    Case "FltPlanGo"
                        bResult = iNewFPL.ImportFlightPlanDatabaseFltPlan(Me.txtPastedInput.Text)
                    Case "AirwayPackage"
                        bResult = iNewFPL.ImportRealWorldFltPlan(Me.txtPastedInput.Text)
                    Case "RealWorld"
                        bResult = iNewFPL.ImportPFPXFltPlan(Me.txtPastedInput.Text)
                    Case "Navigraph"
                        bResult = iNewFPL.ImportNavigraphFltPlan(Me.txtPastedInput.Text)
                End Select
                If bResult Then
                    ' The new plan is published only after a successful import.
                    ' SetNearestActiveWaypoint then re-targets the GPS on the new route, when a
                    ' GPS exists.
                    gOnGPSFlightPlanChanged(iNewFPL)
                    If gGPS IsNot Nothing Then gGPS.SetNearestActiveWaypoint()
                    ' OK ends the dialog and keeps the form and its pasted text alive. Cancel closes it.
                    Me.DialogResult = DialogResult.OK
                Else
                    MsgBox(STR_FPL_Import_Failure, MsgBoxStyle.MsgBoxSetForeground)
                End If
            Catch ex As Exception
                ' An exception from any importer gets the same failure message as a False result,
                ' and the dialog stays open for another try.
                MsgBox(STR_FPL_Import_Failure, MsgBoxStyle.MsgBoxSetForeground)
            Finally
                gImportingFlightPlan = False
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Saves the selection at once so the next Load restores it, then shows the copy-and-paste
    ''' steps for that source. An item with no case clears the notes.
    ''' </summary>
    Private Sub cbSourceFormat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbSourceFormat.SelectedIndexChanged
        gAppDataMgr.SetValue(KEY_FPLPasteOptions_FPLSource, CStr(cbSourceFormat.SelectedItem), True)
        Select Case cbSourceFormat.SelectedItem
            Case "FlightAware"
                Me.lblSourceSpecificNotes.Text = "Paste the complete flight plan FROM FlightAware into the Text Box below.  Click 'Copy' in the FLIGHT SUMMARY section of the flight plan details to copy it to your system Clipboard.  Then Paste here."
            Case "SimBrief"
                Me.lblSourceSpecificNotes.Text = "Open your PLAN ON SIMBRIEF and then download the Flight Plan (Example: www.simbrief.com/system/dispatch.php?fpl = ###).  Open the dowloaded file in a TEXT EDITOR.   Copy the contents of that file.  Then Paste here."
            Case "FltPlanGo"
                Me.lblSourceSpecificNotes.Text = "Open your PLAN ON SIMBRIEF and then download the Flight Plan (Example: www.simbrief.com/system/dispatch.php?fpl = ###).  Open the dowloaded file in a TEXT EDITOR.   Copy the contents of that file.  Then Paste here."
            Case "AirwayPackage"
                Me.lblSourceSpecificNotes.Text = "Paste the complete flight plan FROM AirwayPackage into the Text Box below.  You can click the 'Plan' button to show/hide the Flight Plan. From the Flight Plan you also click the 'Send to' button in order to send the Flight Plan to your 'default program.'  MANUALLY Set your default program to Notepad. Then copy the Flight Plan from Notepad. Then Paste here."
            Case "RealWorld"
                Me.lblSourceSpecificNotes.Text = "Flight Plans can be exported from PFPX (PFPX) to a SCV file.  Open the generated SCV file in NOTEPAD. COPY all of the contents of the SCV file.  Then Paste here.  (Aircraft performance data not used for import.)"
            Case "Navigraph"
                Me.lblSourceSpecificNotes.Text = "Open the FLTPLAN FOLDER wihin Navigraph Simulation FMS Data Directory on your system (typically C:\Users\UserName\Documents\Navigraph Simulation FMS Data\fltplan ) and open the most recent .fpl file in TEXT EDITOR or NOTEPAD.  Copy the contents of the file to the TEXT BOX. Then Paste here."
            Case Else
                Me.lblSourceSpecificNotes.Text = ""
        End Select

    End Sub

    ''' <summary>
    ''' Shown runs after Load. An empty box gets a single space before focus and SelectAll, so the
    ''' next paste replaces the whole selected content.
    ''' </summary>
    Private Sub frmFPLPaste_Show(sender As Object, e As EventArgs) Handles MyBase.Shown
        If Me.txtPastedInput.Text = "" Then
            Me.txtPastedInput.Text = " "
        End If
        Me.txtPastedInput.Focus()
        Me.txtPastedInput.SelectAll()
    End Sub

    ''' <summary>
    ''' Fetches the user's latest plan from the SimBrief XML fetcher. The id must be non-empty and
    ''' numeric. The steps run in this order: download, check the fetch status, save options,
    ''' optional call sign, cruise data, airports and runways, a new gGPSFlightPlan, splitting off
    ''' the SID and STAR names, building the route, and publishing. Every early Exit Sub still
    ''' passes through the Finally.
    ''' </summary>
    Private Sub btnImportSimBriefFltPlan_Click(sender As Object, e As EventArgs) Handles btnImportSimBriefFltPlan.Click
        Dim result As DialogResult

        If String.IsNullOrEmpty(Me.txtSimBriefId.Text) OrElse Not IsNumeric(Me.txtSimBriefId.Text) Then
            result = MessageBox.Show(Me, "Import of SimBrief Flight Plan requires your SimBrief Id in the form of numbers")
        Else
            Me.Cursor = Cursors.WaitCursor
            Try
                gImportingFlightPlan = True

                Const sFMT_GetUserPlan = "http://www.simbrief.com/api/xml.fetcher.php?userid="

                ' The id is appended exactly as typed; the numeric check above is the only
                ' validation.
                Dim sFullUrl As String = sFMT_GetUserPlan & Me.txtSimBriefId.Text

                Dim sResopnse As String
                ' This sets the process-wide protocol, so every later ServicePointManager
                ' connection in the process also uses TLS 1.2.
                System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
                Using webClient As New System.Net.WebClient
                    ' DownloadString blocks the UI thread until the response arrives. An HTTP
                    ' error throws a WebException, which the outer Catch handles.
                    sResopnse = webClient.DownloadString(sFullUrl)
                End Using
                If String.IsNullOrEmpty(sResopnse) Then
                    result = MessageBox.Show(Me, "No Response from SimBrief API")
                    Exit Sub
                End If

                ' Try to get the XML for the most recent plan:

                Dim xmlResponse = New XmlDocument
                ' With no resolver, LoadXml does not fetch external DTDs or entities that the
                ' response refers to.
                xmlResponse.XmlResolver = Nothing
                ' Malformed XML throws an XmlException, which the outer Catch reports as a general
                ' import error.
                xmlResponse.LoadXml(sResopnse)

                If xmlResponse Is Nothing OrElse xmlResponse.HasChildNodes = False Then
                    result = MessageBox.Show(Me, "The SimBrief API Response did not contain an XML document")
                    Exit Sub
                End If

                Dim sXMLFetchStatus As String
                ' If this element or any element read below is missing, Item(0) is Nothing and the
                ' access throws. The outer Catch then shows a message and traces it.
                sXMLFetchStatus = xmlResponse.GetElementsByTagName("fetch").Item(0).InnerText

                ' The comparison goes through ToLower, so "Success" or "SUCCESS" also passes.
                If String.IsNullOrEmpty(sXMLFetchStatus) OrElse sXMLFetchStatus.ToLower <> "success" Then
                    ' This response is usually "failed" if there is no recent fight plan on their servers:
                    MessageBox.Show(Me, "No recent Fight Plan was available for import.  Please upload a Fight Plan to SimBrief before using this feature. " &
                    "First Generate your Fight Plan at SimBrief.com then download the Flight Plan in XML format from the DOWNLOADS section of the Flight Brief.")
                    Exit Sub
                End If

                ' Store SimBrief Options:

                Call gAppDataMgr.SetValue(KEY_FPLPasteOptions_SimBriefId, Me.txtSimBriefId.Text, True)
                ' These options and the id saved just above are stored only after the fetch
                ' reports success, so a failed id or request leaves the stored options unchanged.
                Call gAppDataMgr.SetBooleanValue(KEY_FPLPasteOptions_SimBriefImportCallSign, Me.chkSimBriefImportCallSign.Checked, True)
                Call gAppDataMgr.SetBooleanValue(KEY_FPLPasteOptions_SimBriefImportProcedures, Me.chkImportProcedures.Checked, True)

                ' Call Sign:

                If Me.chkSimBriefImportCallSign.Checked Then
                    ' gCallSign is reset before the branches below fill it. Any field the chosen
                    ' branch does not set keeps its Init value.
                    gCallSign.Init()
                    Dim sAirlineIcaoCode As String
                    Dim sAirlineFlightNum As String
                    Dim sAirlineIataCode As String
                    Dim sTailnumber As String

                    sAirlineIcaoCode = xmlResponse.GetElementsByTagName("ICAO_Airline").Item(0).InnerText
                    sAirlineFlightNum = xmlResponse.GetElementsByTagName("FlightNum").Item(0).InnerText
                    sAirlineIataCode = xmlResponse.GetElementsByTagName("IATA_Airline").Item(0).InnerText
                    sTailnumber = xmlResponse.GetElementsByTagName("TailNumber").Item(0).InnerText

                    ' The first matching branch wins. An ICAO airline value longer than three
                    ' characters is split: "ABC123" gives AirlineCode "ABC" and FlightTailNumber
                    ' "123". Otherwise an IATA code plus a flight number are used as given.
                    ' Otherwise an ICAO code is used with a flight number that differs from the
                    ' tail number. Otherwise the plan is treated as GA with the tail number.
                    If Not String.IsNullOrEmpty(sAirlineIcaoCode) AndAlso sAirlineIcaoCode.Length > 3 Then
                        gCallSign.Type = CallSignType.Airline
                        gCallSign.FlightTailNumber = sAirlineIcaoCode.Substring(3)
                        gCallSign.AirlineCode = sAirlineIcaoCode.Substring(0, 3)
                        gCallSign.SetCall_SignFromAirlineCode(sAirlineIataCode)
                    ElseIf Not String.IsNullOrEmpty(sAirlineIataCode) And Not String.IsNullOrEmpty(sAirlineFlightNum) Then
                        gCallSign.Type = CallSignType.Airline
                        gCallSign.FlightTailNumber = sAirlineFlightNum
                        gCallSign.AirlineCode = sAirlineIataCode
                        gCallSign.SetCall_SignFromAirlineCode(sAirlineIataCode)
                    ElseIf Not String.IsNullOrEmpty(sAirlineIcaoCode) AndAlso Not String.IsNullOrEmpty(sAirlineFlightNum) AndAlso sAirlineFlightNum <> sTailnumber Then
                        gCallSign.Type = CallSignType.Airline
                        gCallSign.AirlineCode = ""
                        gCallSign.SetCall_SignFromIcaoCode(sAirlineIcaoCode)
                        gCallSign.FlightTailNumber = sAirlineFlightNum
                    Else
                        gCallSign.Type = CallSignType.GA
                        gCallSign.AirlineCode = ""
                        gCallSign.FlightTailNumber = sTailnumber
                        If Not String.IsNullOrEmpty(sAirlineIcaoCode) Then
                            gCallSign.SetCall_SignFromIcaoCode(sAirlineIcaoCode)
                        End If
                    End If
                    ' After saving, the aircraft call sign is refreshed only when both gSim and
                    ' gAcft exist. Speech grammars are reloaded so recognition uses the new call
                    ' sign, and listeners are told through gOnCallSignChanged.
                    gCallSign.SaveToAppData()
                    If gSim IsNot Nothing AndAlso gAcft IsNot Nothing Then
                        gAcft.InitCallSign()
                    End If

                    If gATCListener IsNot Nothing Then
                        gATCListener.ReloadGrammars(False)
                    End If
                    gOnCallSignChanged(gCallSign)
                End If

                ' Cruise Speed and Altitude

                Dim iXMLNode_CruiseAltitude As String = xmlResponse.GetElementsByTagName("cruise_altitude").Item(0).FirstChild.InnerText
                ' Both values come from the text child of the first matching element. CInt and
                ' CSng below throw on non-numeric text, which ends in the outer Catch.
                Dim sXMLNode_PlanGroundSpeed As String = xmlResponse.GetElementsByTagName("cruise_tas").Item(0).FirstChild.InnerText

                ' Departure and Destination Airports
                Dim sDepartureByICAO As String = xmlResponse.GetElementsByTagName("origin").Item(0).FirstChild.InnerText
                ' The text of the first origin and destination elements is what
                ' FlightData.GetAirport receives.
                Dim sDestinationByICAO As String = xmlResponse.GetElementsByTagName("destination").Item(0).FirstChild.InnerText

                ' Runways
                Dim sDepartureRunway As String = xmlResponse.GetElementsByTagName("origin_runway").Item(0).InnerText
                ' Runway names get an "RW" prefix when they lack one: "27L" becomes "RW27L", while
                ' "rw27L" is left as is. Both runway strings then carry the prefix when passed to
                ' GetRunway, InitSID and STARPlan.
                If Not sDepartureRunway.ToUpper.StartsWith("RW") Then
                    sDepartureRunway = "RW" & sDepartureRunway
                End If

                Dim sDestinationRunway As String = xmlResponse.GetElementsByTagName("origin_runway").Item(1).InnerText
                If Not sDestinationRunway.ToUpper.StartsWith("RW") Then
                    sDestinationRunway = "RW" & sDestinationRunway
                End If

                ' Start with a fresh plan:

                gGPSFlightPlan = New FltPlan

                ' gGPSFlightPlan was replaced by a new FltPlan just above, so nothing from the
                ' previous plan carries over. The global stays replaced even if a later step
                ' fails.
                gGPSFlightPlan.CruiseAltitude = CInt(iXMLNode_CruiseAltitude)
                gGPSFlightPlan.PlanGrndSpeed = CSng(sXMLNode_PlanGroundSpeed)
                ' If GetAirport returns Nothing, the runway lines below throw, and the outer Catch
                ' shows the import error.
                Dim depAirport As Airport = FlightData.GetAirport(sDepartureByICAO, False, True)
                Dim destAirport As Airport = FlightData.GetAirport(sDestinationByICAO, False, True)
                gGPSFlightPlan.DepartureAirport = depAirport
                gGPSFlightPlan.DestinationAirport = destAirport
                ' The runway is stored on the airport and then passed to SetIFRDepartureRunway.
                ' The arrival side follows the same two steps.
                gGPSFlightPlan.DepartureAirport.UserSelectedDepRwy = depAirport.GetRunway(sDepartureRunway)
                gGPSFlightPlan.DepartureAirport.SetIFRDepartureRunway(depAirport.UserSelectedDepRwy, True)
                gGPSFlightPlan.DestinationAirport.UserSelectedArrRwy = destAirport.GetRunway(sDestinationRunway)
                gGPSFlightPlan.DestinationAirport.SetIFRArrivalRunway(destAirport.UserSelectedArrRwy, True)

                ' An empty route stops here, after options and airports are set. gGPSFlightPlan
                ' stays the new partial plan, but it is not published and the dialog stays open.
                Dim sXMLRoute As String = xmlResponse.GetElementsByTagName("route").Item(0).InnerText
                If String.IsNullOrEmpty(sXMLRoute) Then
                    result = MessageBox.Show(Me, "The SimBrief API Response does not contain route data")
                    Exit Sub
                End If

                ' Split the string into waypoints.
                Dim lstRouteWpts As List(Of String) = sXMLRoute.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries).ToList

                Dim oSid As SID = Nothing
                Dim oStar As STAR = Nothing
                Dim sActualSid As String = ""
                Dim sInitialSidWpt As String = ""
                Dim sActualStar As String = ""
                Dim snInitialStarWpt As String = ""
                ' The tokens come from splitting the route on spaces with empties removed. For
                ' example, "ABC1A WPT1 UL9 WPT2 DEF2B" gives five tokens.
                If lstRouteWpts.Count > 0 Then
                    ' A first token other than DCT is tried as a SID at the departure airport.
                    ' When it is found, the next token is kept as the SID's entry waypoint, and
                    ' the SID name is dropped from both the list and the route string. "ABC1A WPT1
                    ' UL9 WPT2" then leaves "WPT1 UL9 WPT2".
                    If lstRouteWpts.First <> "DCT" Then
                        sActualSid = lstRouteWpts.First
                        oSid = FlightData.GetSID(sActualSid, depAirport)
                        If oSid IsNot Nothing Then
                            sInitialSidWpt = lstRouteWpts.Item(1)
                            ' Remove the SID from the route:
                            lstRouteWpts.RemoveRange(0, 1)
                            sXMLRoute = sXMLRoute.Trim.Substring(sXMLRoute.IndexOf(" ") + 1)
                        End If
                    End If
                    ' Likewise, a last token other than DCT is tried as a STAR at the destination.
                    ' When it is found, the token before it is kept as the STAR's first waypoint
                    ' and only the STAR name is removed. The route string is rebuilt from the
                    ' list, so it reflects both removals.
                    If lstRouteWpts.Last <> "DCT" Then
                        sActualStar = lstRouteWpts.Last
                        oStar = FlightData.GetSTAR(sActualStar, destAirport)
                        If oStar IsNot Nothing Then
                            If lstRouteWpts.Count > 1 Then
                                snInitialStarWpt = lstRouteWpts.Item(lstRouteWpts.Count - 2)
                            End If
                            ' Remove the STAR from the route:
                            lstRouteWpts.RemoveRange(lstRouteWpts.Count - 1, 1)
                            sXMLRoute = String.Join(" ", lstRouteWpts)
                        End If
                    End If
                End If
                ' The airports are added around the route for the trace. This string is also what
                ' the fallback path below imports.
                Dim sRawRtePts As String = sDepartureByICAO & " " & sXMLRoute & " " & sDestinationByICAO
                Call Trace.WriteLine("GPS Path:  " & sRawRtePts)

                Try
                    ' BuildRoute fills gGPSFlightPlan from the remaining tokens. Procedures are
                    ' attached only when the box is checked, and a SID also needs its entry
                    ' waypoint to resolve to a fix near the departure airport.
                    Call BuildRoute(gGPSFlightPlan, lstRouteWpts)

                    If Me.chkImportProcedures.Checked Then ' Process the procedures into the flight plan as well.
                        If Not (oSid Is Nothing) Then
                            If FlightData.GetNearestNavFix(sInitialSidWpt, depAirport.Position) IsNot Nothing Then
                                gGPSFlightPlan.ActiveSIDPlan = New SIDPlan
                                Call gGPSFlightPlan.ActiveSIDPlan.InitSID(depAirport, sActualSid, sInitialSidWpt, sDepartureRunway)
                            End If
                        End If
                        If Not (oStar Is Nothing) Then
                            gGPSFlightPlan.ActiveSTARPlan = New STARPlan(destAirport, sDestinationRunway, sActualStar, snInitialStarWpt)
                        End If
                    End If
                Catch ex As Exception
                    ' If the route or procedure step throws, the route_nat element is used instead
                    ' and passed with the airports to FltPlan.ImportFromSimBrief. A second failure
                    ' ends the import with a message and leaves the plan unpublished.
                    sXMLRoute = xmlResponse.GetElementsByTagName("route_nat").Item(0).InnerText
                    sRawRtePts = sDepartureByICAO & " " & sXMLRoute & " " & sDestinationByICAO
                    Call Trace.WriteLine("GPS Path:  " & sRawRtePts)
                    Try
                        gGPSFlightPlan.ImportFromSimBrief(sRawRtePts)
                    Catch exx As Exception
                        result = MessageBox.Show(Me, "Import ERROR!")
                        Exit Sub
                    End Try
                End Try

                ' BuildFPRoute(False) runs after either route path. The plan is then published,
                ' the GPS re-targeted and the dialog closed with OK.
                gGPSFlightPlan.BuildFPRoute(False)
                gOnGPSFlightPlanChanged(gGPSFlightPlan)
                If gGPS IsNot Nothing Then gGPS.SetNearestActiveWaypoint()
                Me.DialogResult = DialogResult.OK
            Catch ex As Exception
                ' A WebException for an HTTP 404 carries "(404)" in its message. All other errors
                ' show a general import message. Every error is traced.
                If ex.Message.Contains("404") Then
                    result = MessageBox.Show(Me, "Error while calling SimBrief API.  Please verify your SimBrief ID.")
                Else
                    result = MessageBox.Show(Me, "Import ERROR!")
                End If
                Call Trace.WriteLine("***** ERROR IMPORTING FLT PLAN *****  " & ex.ToString)
            Finally
                ' This also runs on each Exit Sub inside the Try, so the cursor and the import
                ' flag are restored on every path.
                Me.Cursor = Cursors.Default
                gImportingFlightPlan = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Turns route tokens into FPWpt entries in rGPSFp.ActiveRouteWpts. Each token becomes a navaid
    ''' or fix, an airway name held in fpVia for the next waypoint, a coordinate waypoint, or
    ''' nothing. Tokens of one character are skipped. The caller's list is changed in place when
    ''' slash suffixes are cut.
    ''' </summary>
    Private Sub BuildRoute(ByRef rGPSFp As FltPlan, lstRouteWpts As List(Of String))
        Dim previousWp As GeoPoint
        Dim fpVia As String = Nothing
        Dim curWp As FPWpt
        rGPSFp.Route.Clear()  ' Clear any existing waypoints.

        For iX As Integer = 0 To lstRouteWpts.Count - 1
            curWp = Nothing

            ' Get rid of Conway Notation
            If lstRouteWpts(iX).Length > 1 Then
                If lstRouteWpts(iX).Contains("/") Then 'ex. "IDEEE/N0480F340 OMN4 DCT"
                    lstRouteWpts(iX) = lstRouteWpts(iX).Substring(0, lstRouteWpts(iX).IndexOf("/"))
                End If

                ' grab the position of the last Waypoint, or use the departure airport
                If rGPSFp.ActiveRouteWpts.Count > 0 Then
                    ' previousWp is the reference point for the nearest-fix search and the
                    ' distance checks. If there is neither a waypoint nor a departure airport, it
                    ' keeps the value from an earlier token or stays Nothing.
                    previousWp = rGPSFp.ActiveRouteWpts.Last.Position
                ElseIf rGPSFp.DepartureAirport IsNot Nothing Then
                    previousWp = rGPSFp.DepartureAirport.Position
                End If

                ' Get the nearest navaid with this identifier

                Dim iOldWp As NavFix = FlightData.GetNearestNavFix(lstRouteWpts(iX).Trim.ToUpper, previousWp)

                ' Use the navaid if it is close enough or fits the airway; otherwise check whether it names an airway:

                If iOldWp IsNot Nothing Then
                    ' A found fix is accepted when any one of these holds: its measure from
                    ' previousWp is under 500; the previous token was one character; the measure
                    ' is under 2000 while an airway is pending; it is under 3000 with an airway
                    ' pending, at least two waypoints placed and a turn of under 90 degrees from
                    ' the last leg's course; or fpVia is one of the listed procedure labels. A
                    ' rejected fix becomes the pending airway if an airway has that name;
                    ' otherwise the token is dropped.
                    If previousWp(iOldWp.Position) < 500 OrElse (iX > 0 AndAlso lstRouteWpts(iX - 1).Length = 1) OrElse (previousWp(iOldWp.Position) < 2000 AndAlso fpVia <> Nothing) _
                                    OrElse (previousWp(iOldWp.Position) < 3000 AndAlso fpVia IsNot Nothing AndAlso rGPSFp.ActiveRouteWpts.Count > 1 AndAlso Math.Abs(Geo.GetTurnToCourseDegrees(CInt(Geo.GetTrueCourseDegrees(rGPSFp.ActiveRouteWpts.Item(rGPSFp.ActiveRouteWpts.Count - 2).Position, rGPSFp.ActiveRouteWpts.Last.Position)), CInt(Geo.GetTrueCourseDegrees(rGPSFp.ActiveRouteWpts.Last.Position, iOldWp.Position)))) < 90) OrElse {"STAR TRANSITION", "APPROACH", "APCH TRANS", "IAP"}.Contains(fpVia) Then
                        curWp = New FPWpt(iOldWp)
                    ElseIf FlightData.GetAirway(lstRouteWpts(iX).Trim.ToUpper) IsNot Nothing Then
                        fpVia = lstRouteWpts(iX).Trim.ToUpper
                    End If
                Else
                    ' Tokens with no matching fix are sorted by shape. Seven or more characters
                    ' starting with a digit go to AddWaypoint as text. Five characters that are
                    ' numeric once N, E, S and W are removed, such as "5020N", are converted by
                    ' ConvertWpt. Anything else except DEST and DCT becomes the pending airway.
                    If lstRouteWpts(iX).Length >= 7 AndAlso IsNumeric(lstRouteWpts(iX).Substring(0, 1)) Then
                        curWp = rGPSFp.AddWaypoint(lstRouteWpts(iX).Trim.ToUpper)
                    ElseIf lstRouteWpts(iX).Length = 5 AndAlso IsNumeric(lstRouteWpts(iX).Replace("N", "").Replace("E", "").Replace("S", "").Replace("W", "")) Then

                        ' If we have a lat/long
                        Dim sWpt = lstRouteWpts(iX)
                        Dim wp As GeoPoint = rGPSFp.ConvertWpt(sWpt)
                        ' A failed conversion jumps past the waypoint handling, so nothing is
                        ' added for that token.
                        If wp Is Nothing Then GoTo SkipToNext
                        ' CInt rounds the converted latitude and longitude to whole numbers before
                        ' AddWaypoint.
                        curWp = rGPSFp.AddWaypoint(CInt(wp.Latitude.Value), CInt(wp.Longitude.Value))
                        If FlightData.GetNavFix(curWp.Identifier, "") Is Nothing Then
                            ' No fix by that name: append a (W) to the name.
                            curWp.Identifier &= "(W)"
                        End If
                    ElseIf lstRouteWpts(iX).Trim.ToUpper <> "DEST" Then
                        If lstRouteWpts(iX).Trim.ToUpper <> "DCT" Then
                            fpVia = lstRouteWpts(iX).Trim.ToUpper
                        End If
                    End If
                End If
SkipToNext:
                ' A pending airway becomes this waypoint's Via and is then cleared, so it covers
                ' one leg only. DCT maps to STR_FPDirect. Any other name is looked up between the
                ' last waypoint and this one and, when found, added with AddAirway; lookup errors
                ' are traced and ignored.
                If curWp IsNot Nothing Then
                    ' If an airway exists between these points, use it:
                    If fpVia IsNot Nothing Then
                        curWp.Via = fpVia
                        If curWp.Via = "DCT" Then
                            curWp.Via = STR_FPDirect
                        ElseIf rGPSFp.ActiveRouteWpts.Count > 0 Then
                            Dim lastWpt As FPWpt = rGPSFp.ActiveRouteWpts.Last
                            If lastWpt IsNot Nothing Then
                                Try
                                    Dim routeCode As Airway = FlightData.GetAirway(curWp.Via, lastWpt.Identifier, curWp.Identifier)
                                    If routeCode IsNot Nothing Then
                                        rGPSFp.AddAirway(lastWpt.Fix, curWp.Fix, routeCode)
                                    End If
                                Catch ex As Exception
                                    Call Trace.WriteLine("Airway lookup issue")
                                    Call Trace.WriteLine(ex.ToString)
                                End Try
                            End If
                        End If
                        fpVia = Nothing
                    End If
                    ' A waypoint with the same identifier as the last one is not added again, so
                    ' the tokens "ABC ABC" give a single waypoint.
                    If rGPSFp.ActiveRouteWpts.Count = 0 OrElse (rGPSFp.ActiveRouteWpts.Count > 0 AndAlso curWp.Identifier <> rGPSFp.ActiveRouteWpts.Last.Identifier) Then
                        rGPSFp.ActiveRouteWpts.Add(curWp)
                    End If
                End If
            End If
        Next iX

    End Sub

    ''' <summary>
    ''' Stores the new choice in both the global gHidePilotId and app data, then hides or shows the
    ''' id box to match.
    ''' </summary>
    Private Sub chkHidePilotId_CheckedChanged(sender As Object, e As EventArgs) Handles chkHidePilotId.CheckedChanged
        gHidePilotId = Me.chkHidePilotId.Checked
        Call gAppDataMgr.SetBooleanValue(KEY_FPLPasteOptions_HidePilotId, gHidePilotId, True)
        If gHidePilotId Then
            Me.txtSimBriefId.Visible = False
            Me.txtSimBriefId.Visible = False
        Else
            Me.txtSimBriefId.Visible = True
            Me.txtSimBriefId.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The call sign option is saved as soon as it changes. The procedures option is saved only
    ''' when a SimBrief fetch succeeds.
    ''' </summary>
    Private Sub chkSimBriefImportCallSign_CheckedChanged(sender As Object, e As EventArgs) Handles chkSimBriefImportCallSign.CheckedChanged
        Call gAppDataMgr.SetBooleanValue(KEY_FPLPasteOptions_SimBriefImportCallSign, Me.chkSimBriefImportCallSign.Checked, True)
    End Sub
End Class
