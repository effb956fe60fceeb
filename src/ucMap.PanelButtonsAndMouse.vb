' Runs the map control's toolbar buttons and mouse gestures. These toggle the weather info, zoom
' to an airport's runways and back, show a frequency panel in the split container's second pane,
' and measure distance and course with a Ctrl+right-drag. A black button background means that
' feature is off, and each click checks it to pick a branch. The runway toggle saves the map
' position and zoom before moving so the next click can restore them. bFrqDispShow tracks whether
' the frequency panel is open, and RefreshFreqDisplay updates the panel only while it is.
Imports GMap.NET
Imports GMap.NET.WindowsForms

Partial Public Class ucMap
    Inherits UserControl

    Private MapOverlayControlColl As GMapOverlay
    Private iMinRwyLengthFt As Integer
    Private oCurLatLng As PointLatLng
    ''' <summary>
    ''' Start of a Ctrl+right-drag measurement, set on mouse down; mouse up clears it only if Ctrl
    ''' is still held.
    ''' </summary>
    Private oP2PStart As GeoPoint
    ''' <summary>
    ''' Splitter distance reused when the frequency panel opens; updated whenever the user moves the
    ''' splitter with the panel shown.
    ''' </summary>
    Private iDefaultMapSplitVal As Integer
    Private bFrqDispShow As Boolean

#Region "Button inputs"
    ''' <summary>
    ''' Creates UcMapInfo1 if it is Nothing so the Hide call always has an instance.
    ''' </summary>
    Private Sub HideMapInfo()
        If UcMapInfo1 Is Nothing Then UcMapInfo1 = New ucMapInfo
        UcMapInfo1.Hide()
        btnWx.BackColor = System.Drawing.Color.Black
    End Sub

    Private Sub btnWx_Click(sender As Object, e As EventArgs) Handles btnWx.Click

        ' Black means weather is off, so this branch opens it; otherwise both buttons are reset
        ' and the info panel is hidden.
        If btnWx.BackColor = System.Drawing.Color.Black Then
            btnInfo.BackColor = System.Drawing.Color.Black
            btnShowWxDlg_Click()
        Else
            btnWx.BackColor = System.Drawing.Color.Black
            btnInfo.BackColor = System.Drawing.Color.Black
            UcMapInfo1.Hide()
        End If

    End Sub
#End Region

#Region "buttons"

    ''' <summary>
    ''' This private event handler procedure shows all the runways of a given airport.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnRwys_Click(sender As Object, e As EventArgs) Handles btnRwys.Click

        ' Airport priority: the current info object, then the aircraft's nearest land airport,
        ' then the flight plan's departure airport. The flight plan is used only when gAcft is
        ' Nothing.
        Dim atc As Airport = TryCast(modControlsGlobal.gInfoObject, Airport)

        If atc Is Nothing Then
            If Not (modSimGlobal.gAcft Is Nothing) Then
                atc = modSimGlobal.gAcft.NearestLandAirport
            ElseIf Not (modP2ADataGlobal.gGPSFlightPlan Is Nothing) Then
                atc = modP2ADataGlobal.gGPSFlightPlan.DepartureAirport
            End If
        End If

        ' With no airport found, the button is forced off and the map is left untouched.
        If atc Is Nothing Then
            'local airport information not available
            btnRwys.BackColor = Color.Black
            Return
        End If

        If btnRwys.BackColor = Color.Black Then
            ' Position and zoom are saved before jumping so the off branch can return to them. The
            ' centering buttons go black because the map stops following their targets.
            oCurLatLng = GMapGetPosition(GMap1)
            iCurZoom = GMapGetZoom(GMap1)
            btnCenterAcft.BackColor = Color.Black
            btnCenterRte.BackColor = Color.Black
            btnCenterApt.BackColor = Color.Black
            btnRwys.BackColor = Color.Blue

            GMapSetPosition(GMap1, atc.PositionLatLon)
            GMapSetZoom(GMap1, 14)
            GMapClearOverlay(GMap1, MapOverlayControlColl)

            GMapAddLstAirportRunway(atc)
        Else
            btnRwys.BackColor = Color.Black
            'we need to get back to where we were

            GMapClearOverlay(GMap1, MapOverlayControlColl)
            GMapSetPosition(GMap1, oCurLatLng)
            GMapSetZoom(GMap1, iCurZoom)

        End If
    End Sub

    ''' <summary>
    ''' Zoom saved alongside oCurLatLng by the runway toggle.
    ''' </summary>
    Dim iCurZoom As Integer
#End Region


    Dim ucFreqDisplay As ucFreqDisplay

    Private Sub btnFreq_Click(sender As Object, e As EventArgs) Handles btnFreq.Click

        ' Created once and reused across toggles.
        If ucFreqDisplay Is Nothing Then ucFreqDisplay = New ucFreqDisplay

        If bFrqDispShow Then
            btnFreq.BackColor = Color.Transparent
            ucFreqDisplay.Hide()
            splitMain.Panel2Collapsed = True
            bFrqDispShow = False
        Else
            ' Opening needs a sim and aircraft; if either is missing, nothing changes and the flag
            ' stays False.
            If gSim Is Nothing OrElse gAcft Is Nothing Then
                Return
            End If

            'CASE: New simAIAcft used where position not set
            If gAcft.Position Is Nothing OrElse gAcft.Position.IsEmpty Then
                MessageBox.Show(Me, sMsgAcftPositionNotInitialized, sCAP_ACFT_POSITION, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Return
            End If

            ucFreqDisplay.Position = gAcft.Position
            splitMain.Panel2.Controls.Clear()
            ' Keeps at least 200 pixels for the panel; for example, a saved 900 in a 1000-wide
            ' split gives Min(900, 800) = 800.
            splitMain.SplitterDistance = Math.Min(iDefaultMapSplitVal, splitMain.Width - 200)
            splitMain.Panel2Collapsed = False

            splitMain.Panel2.Controls.Add(ucFreqDisplay)
            ucFreqDisplay.Dock = DockStyle.Fill
            bFrqDispShow = True

            ucFreqDisplay.Show()
            ucFreqDisplay.DisplayFrequencies()
        End If

    End Sub

    Public Sub RefreshFreqDisplay()

        If gSim Is Nothing OrElse gAcft Is Nothing Then
            Return
        End If

        'CASE: New simAIAcft used where position not set
        If gAcft.Position Is Nothing OrElse gAcft.Position.IsEmpty Then
            ' These checks run before bFrqDispShow, so the error box can appear even when the
            ' panel is hidden.
            Dim dresult As DialogResult = MessageBox.Show(Me, sMsgAcftPositionNotInitialized, sCAP_ACFT_POSITION, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return
        End If

        If bFrqDispShow Then
            ucFreqDisplay.Position = gAcft.Position
            ucFreqDisplay.DisplayFrequencies()
        End If
    End Sub

    Private Sub GMap1_OnRouteClick(ByVal route As GMapRoute, ByVal e As MouseEventArgs) Handles GMap1.OnRouteClick
        ' Route names are reported only in the two IFR map modes.
        If MapMode = GMapMode.IFR_Hi OrElse MapMode = GMapMode.IFR_Lo Then
            Dim window1 As MsgBoxResult = MsgBox(sRouteName & route.Name, MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle))
        End If
    End Sub

#Region "Mouse Tooltips and Routing"
    Private Sub GMap1_MouseDown(sender As Object, e As MouseEventArgs) Handles GMap1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' An exact match, so Ctrl combined with another modifier starts no measurement.
            If Control.ModifierKeys = Windows.Forms.Keys.Control Then
                Cursor = Cursors.Cross
                Dim ptStart As PointLatLng = GMapFromLocalXYToPtLatLng(GMap1, e.X, e.Y)
                oP2PStart = New GeoPoint(CSng(ptStart.Lat), CSng(ptStart.Lng))
            End If
        End If
    End Sub

    Private Sub GMap1_MouseUp(sender As Object, e As MouseEventArgs) Handles GMap1.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If oP2PStart IsNot Nothing Then
                If Control.ModifierKeys = Windows.Forms.Keys.Control Then
                    Cursor = Cursors.Default
                    Dim ptEnd As PointLatLng = GMapFromLocalXYToPtLatLng(GMap1, e.X, e.Y)
                    Dim p0 As GeoPoint = New GeoPoint(CSng(ptEnd.Lat), CSng(ptEnd.Lng))
                    ' Distance in nautical miles and true course in degrees, from the press point
                    ' to the release point; zero distance means no drag, so no box is shown.
                    Dim d As Double = Geo.GetDistanceNM(oP2PStart, p0)
                    Dim tc As Single = Geo.GetTrueCourseDegrees(oP2PStart, p0)

                    If d <> 0 Then
                        Dim window1 As MsgBoxResult = MsgBox(sDistTC & d & sAt & tc, MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle))
                    End If
                    oP2PStart = Nothing
                End If
            End If
        End If
    End Sub

    Private Sub splitMain_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles splitMain.SplitterMoved
        If Not splitMain.Panel2Collapsed Then
            ' Saved only while the panel is visible, so collapsing it doesn't overwrite the stored
            ' width.
            iDefaultMapSplitVal = splitMain.SplitterDistance
            'store this into AppData for subsequent recall
            modP2ADataGlobal.gAppDataMgr.SetValue(sddefaultMapSplitVal, CStr(iDefaultMapSplitVal), True)
        End If
    End Sub
#End Region

End Class
