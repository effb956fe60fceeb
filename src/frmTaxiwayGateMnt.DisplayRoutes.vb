Imports GMap.NET.WindowsForms
Imports System.Data.Entity
Imports System.IO
Imports Microsoft.Win32

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    Private DEPArr As GeoPoint
    Private showAllTaxiways As Boolean
    Friend dbContainer As P2ADataModelContainer
    Private pntMarker As GMapMarker
    Private bDragInProgress As Boolean
    Private bMarkerClicked As Boolean
    Private STRPoint As TaxiPoint
    Private FromRwy As Runway
    Private ToGate As GeoPoint
    Private CurFileType As String
    Private MaxFolder As String
    Private IFRFolder As String
    Private ICAO_Folder As String

#Region "New point addition"
    ''' <summary>
    ''' Splits curPath at gPos. A path from A to B becomes curPath from A to the new point N, plus a
    ''' new path from N to B. The new path copies the name, surface, type, weight limit and width.
    ''' Returns N.
    ''' </summary>
    Private Function AddNewTaxiPoint(ByVal curPath As TaxiPath, ByVal gPos As GeoPoint, ByVal _TaxiPointType As TaxiPointType) As TaxiPoint
        ' Creating a new point in the middle of selected path
        Dim newPoint As TaxiPoint = mBaseDb.TaxiPoints.Create()
        newPoint.Airport = CurAirport
        newPoint.Position = gPos
        newPoint.Reverse = False
        newPoint.Type = _TaxiPointType
        bsTaxiPoints.Add(newPoint)
        CurAirport.TaxiPoints.Add(newPoint)

        ' Remove the last Path from both ends
        Dim LastPoint As TaxiPoint = curPath.TaxiPoints.Last
        ' B is unlinked from both sides so the path and point collections stay in step. The new
        ' point then takes B's place as the end of curPath.
        LastPoint.TaxiPaths.Remove(curPath)
        curPath.TaxiPoints.Remove(LastPoint)

        ' Replace Destination with new point
        curPath.TaxiPoints.Add(newPoint)
        newPoint.TaxiPaths.Add(curPath)

        ' Add new segment path between previously last point and new added point
        Dim newPath As Object = bsTaxiPaths.AddNew
        bsTaxiPaths.Position = bsTaxiPaths.IndexOf(newPath)

        newPath.Airport = CurAirport
        newPath.Name = curPath.Name
        newPath.SurfaceType = curPath.SurfaceType
        newPath.Type = curPath.Type
        newPath.WeightLimit = curPath.WeightLimit
        newPath.Width = curPath.Width

        ' Link the new path to points as their origin
        newPath.TaxiPoints.Add(newPoint)
        newPath.TaxiPoints.Add(LastPoint)

        ' Now add path to points as a way stop
        CurAirport.TaxiPaths.Add(newPath)
        newPoint.TaxiPaths.Add(newPath)
        LastPoint.TaxiPaths.Add(newPath)

        ' Save changes
        bsTaxiPaths.EndEdit()
        bsTaxiPoints.EndEdit()

        ' Let's go to the new added point
        bsTaxiPoints.Position = bsTaxiPoints.IndexOf(newPoint)

        ' Adding all the paths segments and points
        MakeAllPaths()
        MakeAllPoints()

        ' finally! send back the added TP
        Return newPoint

    End Function
#End Region

#Region "Right-clicking the Route: Removing points"

    Private Sub tsmiRemovePath_Click(sender As Object, e As EventArgs)

        If MouseHasEnteredARoute Is Nothing Then
            Return
        End If

        Try
            Dim SelPath As TaxiPath = MouseHasEnteredARoute.Tag
            If SelPath Is Nothing Then
                Return
            End If

            ' Counting down keeps the lower indices valid if unlinking a point also drops it from
            ' SelPath.TaxiPoints.
            For pi = SelPath.TaxiPoints.Count - 1 To 0 Step -1
                Dim tp As TaxiPoint = SelPath.TaxiPoints.ElementAtOrDefault(pi)
                ' A point whose only path is the one being removed would be left isolated. It is
                ' deleted from the binding source, the airport and the context. A shared point
                ' only loses its link to this path.
                If tp.TaxiPaths.Count < 2 Then
                    bsTaxiPoints.Remove(tp)
                    CurAirport.TaxiPoints.Remove(tp)
                    mBaseDb.TaxiPoints.Remove(tp)
                Else
                    tp.TaxiPaths.Remove(SelPath)
                End If
            Next

            bsTaxiPaths.Remove(SelPath)
            CurAirport.TaxiPaths.Remove(SelPath)
            mBaseDb.TaxiPaths.Remove(SelPath)

            bsTaxiPoints.EndEdit()
            bsTaxiPaths.EndEdit()
            ' Cleared so a later click returns early at the check above instead of acting on the
            ' deleted path.
            MouseHasEnteredARoute = Nothing
            MakeAllPaths()
            MakeAllPoints()

        Catch ex As Exception
            Trace.WriteLine("Software error in tsmiRemovePath_Click: " & ex.ToString)
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub
#End Region


#Region "Display Route with right click and wizard buttons"
    Private Sub btnDisplayRoute_Click(sender As Object, e As EventArgs) Handles btnDisplayRoute.Click
        DisplayRouteToRunway()
    End Sub

    Private Sub DisplayRouteToRunway()
        GMapClearOverlay(GMap1, GMap1MarkersOverlay)
        SetCursor(Cursors.WaitCursor, Me)
        ' Each target is tried first within its own parking network and only then with networks
        ' merged. The message appears only when both attempts fail.
        Try
            ' A selected gate takes precedence; the runway branch runs only while ToGate is
            ' Nothing.
            If ToGate Is Nothing Then
                ' With no runway chosen, the airport's IFR departure runway is used. If the
                ' airport has none and DEPArr is set, the active departure runway is first set to
                ' the runway nearest DEPArr.
                If FromRwy Is Nothing Then ' Let's go with Departure/Arrival runway selected from Airport
                    If CurAirport.IFRDepartureRunway Is Nothing Then
                        If Not DEPArr Is Nothing Then
                            ' For airports created from runways scratch
                            CurAirport.ActiveDepartureRunway = CurAirport.GetNearestRunway(DEPArr)
                        End If
                    End If
                    FromRwy = CurAirport.IFRDepartureRunway
                End If
                ' First let's see if the runway is in the same assoc parking position networks
                If Not FindAndDisplayRoute(CurAirport, FromRwy, False) Then
                    ' If not, let's check if we can merge to parking position networks 
                    If Not FindAndDisplayRoute(CurAirport, FromRwy, True) Then
                        MsgBox("Where can we find a route ?", MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Not linked")
                    End If
                End If
            Else
                ' First let's see if the gate is in the same assoc parking position networks
                If Not FindAndDisplayRoute(CurAirport, ToGate, False) Then
                    ' If not, let's check if we can merge to parking position networks 
                    If Not FindAndDisplayRoute(CurAirport, ToGate, True) Then
                        Dim msgRet As MsgBoxResult = MsgBox("Where can we find a route ?", CType(&H40000, MsgBoxStyle), "Not linked")
                    End If
                End If
            End If
        Catch ex As Exception
            Trace.WriteLine("Software error in DisplayRouteToRunway: " & ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "No route")
        Finally
            ' Restores the cursor on every path, including errors reported by the Catch.
            SetCursor(Cursors.Default, Me)
        End Try

    End Sub

    Private Sub tsmiRouteToRwyPosition_Click(sender As Object, e As EventArgs) Handles tsmiRouteToRwyPosition.Click
        DisplayRouteToRunway()

    End Sub

    Private Sub btnDisplayRouteToGate_Click(sender As Object, e As EventArgs) Handles btnDisplayRouteToGate.Click
        DisplayRouteToGate()
    End Sub

    Private Sub tsmiRouteToGate_Click(sender As Object, e As EventArgs) Handles tsmiRouteToGate.Click
        DisplayRouteToGate()

    End Sub

    Private Sub DisplayRouteToGate()
        If bsGates.Current IsNot Nothing Then
            ' ToGate is cleared once the gate route is shown, so afterwards DisplayRouteToRunway
            ' follows the runway branch.
            ToGate = bsGates.Current.Position
        End If

        ' Tries the gate's own parking network first, then allows networks to be merged. When both
        ' fail, no message is shown here, unlike the runway route.
        If Not FindAndDisplayRoute(CurAirport, ToGate, False) Then
            FindAndDisplayRoute(CurAirport, ToGate, True)
        End If
        ToGate = Nothing
    End Sub
#End Region





    ''' <summary>
    ''' Returns True at the first subkey whose named value contains the searched text, and False
    ''' when none does.
    ''' </summary>
    Private Function IsSoftwareInstalled() As Boolean
        Using regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("REGISTRY_KEY_PATH")
            If regKey Is Nothing Then
                Return False
            End If
            Dim subKeyNames As List(Of String) = regKey.GetSubKeyNames.ToList
            For Each subKeyName As String In subKeyNames
                Using subKey As RegistryKey = regKey.OpenSubKey(subKeyName)
                    If subKey IsNot Nothing Then
                        Dim keyValue As Object = subKey.GetValue("VALUE_NAME")
                        If keyValue IsNot Nothing AndAlso keyValue.Contains("PRODUCT_NAME") Then
                            Return True
                        End If
                    End If
                End Using
            Next
        End Using
        Return False
    End Function

End Class
