' Turns map markers into hover labels and click actions. On enter, the handler builds a text from
' the marker's Tag according to its runtime type. Outside the two IFR modes, it adds that text as
' a label marker to MapOverlay. On leave, the handler clears MapOverlay through GMapClearOverlay
' and disposes the label. Left clicks hand the Tag to DoAirportClicked, after resolving NavFix
' tags into the fuller objects FlightData returns.
Imports GMap.NET
Imports GMap.NET.ObjectModel
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET.WindowsForms.ToolTips


Partial Public Class ucMap
    Inherits UserControl

    ''' <summary>
    ''' Receives the hover label; the leave handler passes this whole overlay to GMapClearOverlay,
    ''' not just the label.
    ''' </summary>
    Private MapOverlay As GMapOverlay
    ''' <summary>
    ''' Set on every enter, even when the item or its Tag is Nothing or no text results; reset to
    ''' Nothing on leave.
    ''' </summary>
    Private MouseHoverMarker As GMapMarker
    ''' <summary>
    ''' Keeps referring to the last label after it is disposed, so every later leave takes the
    ''' clearing branch, even when that hover produced no label.
    ''' </summary>
    Private mouseHoverMarkerText As GMapMarkerText

    Private Sub GMap1_OnMarkerEnter(item As GMapMarker) Handles GMap1.OnMarkerEnter
        ' Assigned before the null checks, so a hover over a marker without a label is still
        ' tracked.
        MouseHoverMarker = item

        If item Is Nothing Then Exit Sub
        Dim Tag As Object = item.Tag
        If Tag Is Nothing Then Exit Sub
        Dim txt As String = ""

        ' Select Case True runs only the first Case whose TypeOf test holds, so the order of these
        ' Cases decides which text a Tag gets.
        Select Case True
            Case TypeOf Tag Is String
                txt = Tag

            Case TypeOf Tag Is simAIAcft
                Dim simAcft As simAIAcft = Tag
                ' Any exception while reading the aircraft is traced and swallowed; if it happens
                ' before txt is assigned, txt stays empty and no label is shown.
                Try
                    ' Airborne text shows altitude and ground speed; on-ground text shows the taxi
                    ' path name instead. Without AIInfo both forms drop the identifier, Com1,
                    ' airports and state.
                    If Not simAcft.OnGround Then
                        If simAcft.AIInfo IsNot Nothing Then
                            ' Math.Round uses banker's rounding here, e.g. Distance 12.35 gives
                            ' 12.4 but AltitudeFeet 2500.5 gives 2500.
                            txt = simAcft.ATCIdentifier & "　Alt: " & Math.Round(simAcft.AltitudeFeet, 0) & " Dist: " & Math.Round(simAcft.Distance, 1).ToString & " Com1: " & simAcft.Com1 & " Rel Brg: " & Math.Round(simAcft.RelativeBearingTo, 0) & " Hdg: " & Math.Round(simAcft.HeadingMag, 0) & " GS: " & Math.Round(simAcft.GroundSpeed, 0) & " " & simAcft.DepartureAirportICAO & "-" & simAcft.DestinationAirportICAO & "@" & simAcft.RunwayAssigned & "　" & [Enum].GetName(GetType(FSUIPC.AITrafficStatus), simAcft.State)
                        Else
                            txt = "Alt: " & Math.Round(simAcft.AltitudeFeet, 0) & " Dist: " & Math.Round(simAcft.Distance, 1).ToString & " Rel Brg: " & Math.Round(simAcft.RelativeBearingTo, 0) & " Hdg: " & Math.Round(simAcft.HeadingMag, 0) & "　"
                        End If
                    Else
                        Dim pth As TaxiPath = simAcft.Taxiway
                        If simAcft.AIInfo IsNot Nothing Then
                            ' RelativeBearingTo is wrapped in Decimal, so Math.Round takes its
                            ' Decimal overload before the result is concatenated.
                            txt = simAcft.ATCIdentifier & " " & simAcft.RunwayAssigned & " Taxi on: " & If(pth IsNot Nothing, pth.Name & "　", "") & Math.Round(simAcft.Distance, 1).ToString & "　Com1: " & simAcft.Com1 & "　Rel Brg: " & Math.Round(New Decimal(simAcft.RelativeBearingTo), 0) & "　Hdg: " & Math.Round(simAcft.HeadingMag, 0) & "　" & simAcft.DepartureAirportICAO & "-" & simAcft.DestinationAirportICAO & "　GS: " & Math.Round(simAcft.GroundSpeed, 0) & "　" & [Enum].GetName(GetType(FSUIPC.AITrafficStatus), simAcft.State)
                        Else
                            txt = Math.Round(simAcft.Distance, 1).ToString & " Rel Brg: " & Math.Round(New Decimal(simAcft.RelativeBearingTo), 0) & " Hdg: " & Math.Round(simAcft.HeadingMag, 0) & "　"
                        End If
                    End If
                Catch ex As Exception
                    Trace.WriteLine("ucMap.GMap1_OnMarkerEnter:simAcft")
                    Trace.WriteLine(ex.ToString)
                End Try

            ' Tag is Object, so Name, Identifier and Frequency are bound late, at run time.
            Case TypeOf Tag Is VOR, TypeOf Tag Is NDB
                txt = Tag.Name & "　" & Tag.Identifier & "　" & Tag.Frequency

            Case TypeOf Tag Is Airport
                txt = Tag.Name & "　" & Tag.Identifier & "　"

            Case TypeOf Tag Is NavFix
                ' For VOR and NDB fixes, the full navaid is looked up by identifier near the fix's
                ' GeoLocation. If the lookup returns Nothing, only the identifier is shown.
                Select Case Tag.Type
                    Case NavFixType.VOR
                        Dim nearVor As VOR = FlightData.GetNearbyVOR(Tag.Identifier, Tag.GeoLocation, 5)
                        If nearVor IsNot Nothing Then
                            txt = nearVor.Name & "　" & nearVor.Identifier & "　" & nearVor.Frequency
                        Else
                            txt = Tag.Identifier
                        End If
                    Case NavFixType.NDB
                        Dim nearNdb As NDB = FlightData.GetNearbyNDB(Tag.Identifier, Tag.GeoLocation, 5)
                        If nearNdb IsNot Nothing Then
                            txt = nearNdb.Name & "　" & nearNdb.Identifier & "　" & nearNdb.Frequency
                        Else
                            txt = Tag.Identifier
                        End If
                    Case Else
                        txt = Tag.Identifier
                End Select

            Case Else
                ' Late bound: a Tag type without a Name member raises an exception here that no
                ' Try in this method catches.
                If Tag.Name IsNot Nothing AndAlso Not String.IsNullOrEmpty(Tag.Name) Then
                    txt = Tag.Name
                ElseIf Not String.IsNullOrEmpty(Tag.Identifier) Then
                    txt = Tag.Identifier
                End If

        End Select
        'end select types

        If String.IsNullOrEmpty(txt) Then Exit Sub ' nothing to display

        ' IFR_Hi and IFR_Lo have empty Cases, so no label is added in those modes even when txt is
        ' set.
        Select Case MapMode
            Case GMapMode.IFR_Hi
            Case GMapMode.IFR_Lo
            Case Else
                Dim Brush As SolidBrush
                If MapMode = GMapMode.Satellite Then
                    Brush = Brushes.AliceBlue
                Else
                    Brush = Brushes.Blue
                End If
                Try
                    Dim boldFont As New Font(SystemFonts.CaptionFont, FontStyle.Bold)
                    ' The label sits at the hovered marker's position, with its text drawn above
                    ' that point.
                    mouseHoverMarkerText = New GMapMarkerText(New PointLatLng(item.Position.Lat, item.Position.Lng), txt, boldFont, Brush)
                    mouseHoverMarkerText.DisplayTextAbove = True
                    GMapAddMarkerToOverlay(GMap1, MapOverlay, mouseHoverMarkerText)
                Catch ex As Exception
                    Trace.WriteLine("ucMap.GMap1_OnMarkerEnter:GMapMarkerText(New PointLatLng:")
                    Trace.WriteLine(ex.ToString)
                End Try
        End Select
    End Sub


    Private Sub GMap1_OnMarkerLeave(item As GMapMarker) Handles GMap1.OnMarkerLeave

        MouseHoverMarker = Nothing
        If mouseHoverMarkerText IsNot Nothing Then
            ' Clearing happens before Dispose, so the overlay no longer holds the label when it is
            ' disposed.
            GMapClearOverlay(GMap1, MapOverlay)
            mouseHoverMarkerText.Dispose()
        End If
    End Sub

    Private Sub GMap1_OnMarkerClick(item As GMapMarker, e As MouseEventArgs) Handles GMap1.OnMarkerClick

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' Airport fixes are fetched with GetAirport; VOR and NDB fixes come from the nearby
            ' lookups. A lookup result of Nothing is still passed on to DoAirportClicked.
            If TypeOf (item.Tag) Is NavFix Then
                Select Case item.Tag.Type
                    Case NavFixType.Airport
                        Dim apt As Airport = FlightData.GetAirport(item.Tag.Identifier, True, True)
                        DoAirportClicked(apt)
                    Case NavFixType.VOR
                        Dim vorNear As Object = FlightData.GetNearbyVOR(item.Tag.Identifier, item.Tag.GeoLocation, 5)
                        DoAirportClicked(vorNear)
                    Case NavFixType.NDB
                        Dim ndbNear As Object = FlightData.GetNearbyNDB(item.Tag.Identifier, item.Tag.GeoLocation, 5)
                        DoAirportClicked(ndbNear)
                    Case Else
                        DoAirportClicked(item.Tag)
                End Select
            Else
                DoAirportClicked(item.Tag)

            End If
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
            ' A right click returns early when the item or its Tag is missing; TryCast then yields
            ' Nothing for any Tag that is not an FPWpt.
            If item Is Nothing Then Exit Sub
            If item.Tag Is Nothing Then Exit Sub
            Dim waypoint As FPWpt = TryCast(item.Tag, FPWpt)

        End If

    End Sub

End Class
