' Offers a set of actions for one flight plan waypoint. Assigning ActiveWaypoint binds it to the
' form and resolves a nav fix id, either the stored one or the nearest fix with the same
' identifier. The load and remove airway buttons appear only when some airway segment touches that
' fix. Every button raises WaypointOptionsButtonClicked with itself, then sets DialogResult.
Imports System.Data.Entity

Public Class frmWptOptions


#Region "Properties"
    Public Property WptHasAirways As Boolean
    Public Property ActiveWaypoint As FPWpt
        Get
            Return _ActiveWaypoint
        End Get
        Set(value As FPWpt)
            _ActiveWaypoint = value

            bsSelectedNavFix.DataSource = value
            dispActiveWpt.RightText = value.Identifier
            Dim FixID As Integer
            WptHasAirways = False
            FixID = 0
            ' A null or zero NavFix_Id means no stored fix, so the nearest-fix lookup needs both
            ' identifier and a non-empty position; if either is missing or no fix is found, FixID
            ' stays 0 and both airway buttons hide.
            If Not value.NavFix_Id.HasValue OrElse value.NavFix_Id = 0 Then
                If value.Identifier IsNot Nothing AndAlso value.Position IsNot Nothing AndAlso Not value.Position.IsEmpty Then
                    Dim tmpFix As NavFix = FlightData.GetNearestNavFix(value.Identifier, value.Position)
                    If tmpFix IsNot Nothing Then
                        FixID = tmpFix.Id
                    End If
                End If
            Else
                FixID = value.NavFix_Id.Value
            End If
            If FixID > 0 Then
                ' A segment counts when the fix is at either end.
                If System.Linq.Enumerable.Where(FlightData.AirwaySegments, Function(X As AirwaySegment) X.NavFix1_Id = FixID OrElse X.NavFix2_Id = FixID).Select(Function(X As AirwaySegment) X.Airway).ToList.Count > 0 Then
                    WptHasAirways = True
                    'ok we have airways to remove.
                End If
            End If
            If WptHasAirways = True Then
                btnLoadAirway.Visible = True
                btnRemoveAirway.Visible = True
            Else
                btnLoadAirway.Visible = False
                btnRemoveAirway.Visible = False
            End If
        End Set
    End Property

    Private _ActiveWaypoint As FPWpt

#End Region

#Region "Events"

    Public Event WaypointOptionsButtonClicked(sender As Button, e As EventArgs)

    Private Sub btnButtonClicked(sender As Object, e As EventArgs) Handles btnWaypointInfo.Click, btnShowOnMap.Click,
        btnRemoveAirway.Click, btnLoadAirway.Click, btnCancel.Click,
        btnRemove.Click, btnInsertAfter.Click, btnInsertBefore.Click

        ' The event is raised before DialogResult is set, so handlers run while the dialog is
        ' still shown.
        RaiseEvent WaypointOptionsButtonClicked(CType(sender, Button), e)
        ' Only hidden, not closed, so this instance can be shown again for another waypoint: setting
        ' DialogResult ends ShowDialog and gives the owner back its input (hiding a modal form does not).
        Me.DialogResult = If(sender Is btnCancel, DialogResult.Cancel, DialogResult.OK)
    End Sub
#End Region

End Class
