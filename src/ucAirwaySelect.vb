' Lets the user pick an airway that leaves a flight-plan waypoint, and a fix along that airway,
' for either loading or unloading a route. Action must be set before FromWaypoint because both the
' setter and the airway handler read it. Setting FromWaypoint shows the matching button, resolves
' the waypoint's nav fix id and fills the airway list. Each move in that list sets SelectedAirway
' and refills the to-waypoint list. The caller reads SelectedAirway and SelectedToWaypoint after a
' button hides the control.
Imports P2A2021.modP2ADataGlobal

Public Class ucAirwaySelect

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property Action As String
    Public Property FromWaypoint As FPWpt
        Set(value As FPWpt)
            SuspendLayout()
            Dim oldWaypoint As FPWpt = _FromWaypoint
            _FromWaypoint = value
            If Action = "LOAD" Then
                btnUnload.Visible = False
                btnLoad.Visible = True
            ElseIf Action = "UNLOAD" Then
                btnLoad.Visible = False
                btnUnload.Visible = True
            End If
            If value Is Nothing Then
                ' Validate and File may open the dialog before a waypoint was chosen: no airways.
                bsAirways.DataSource = Nothing
                ResumeLayout()
                Exit Property
            End If
            dispFromWpt.RightText = value.Identifier

            Dim fromID As Integer = 0
            ' A missing or zero NavFix_Id falls back to a nav fix looked up by identifier and
            ' position. If none is found, fromID stays 0 and the airway list is emptied below.
            If Not value.NavFix_Id.HasValue OrElse value.NavFix_Id = 0 Then
                Dim fromNF = FlightData.GetNearestNavFix(value.Identifier, value.Position)
                If fromNF IsNot Nothing Then fromID = fromNF.Id
            Else
                fromID = value.NavFix_Id
            End If

            ' This is a reference comparison, so setting the same waypoint again updates the
            ' buttons but keeps the current airway and to-waypoint choices.
            If value IsNot oldWaypoint Then
                If fromID > 0 Then
                    ' An airway appears once for each of its segments that starts at fromID, since
                    ' no Distinct is applied.
                    Dim alist = FlightData.AirwaySegments.Where(
                        Function(asg) asg.NavFix1_Id = fromID).
                        Select(Function(asg) asg.Airway).ToList
                    bsAirways.DataSource = alist
                    ' The handler is called directly so the to-waypoint list is rebuilt for the
                    ' first airway even when the position does not change.
                    bsAirways.Position = 0
                    bsAirways_PositionChanged(bsAirways, EventArgs.Empty)
                Else
                    bsAirways.DataSource = Nothing
                End If
            End If

            ResumeLayout()
        End Set
        Get
            Return _FromWaypoint
        End Get
    End Property
    Private _FromWaypoint As FPWpt
    Public Property SelectedAirway As Airway
    Public Property SelectedToWaypoint As NavFix

    Private Sub bsAirways_PositionChanged(sender As Object, e As EventArgs) Handles bsAirways.PositionChanged
        ' mono raises this while a new list is being set, before the position is valid; it also
        ' cannot take a sorted query as a source (it resets the query), so the lists are made lists.
        If bsAirways.Position < 0 OrElse bsAirways.Position >= bsAirways.Count Then Exit Sub
        SelectedAirway = bsAirways.Current
        Select Case Action
            Case "LOAD"
                ' When NavFix_Id is empty, GetValueOrDefault gives 0, so a fix resolved by the
                ' nearest-fix lookup is not left out of the list.
                Dim nextWpts = SelectedAirway.AirwaySegments.Where(Function(asg) asg.NavFix2_Id <> FromWaypoint.NavFix_Id.GetValueOrDefault).
                                Select(Function(asg) asg.NavFix2).ToList
                bsToWaypoints.DataSource = nextWpts.OrderBy(Function(x) x.Identifier).ToList
                bsToWaypoints.ResetBindings(False)
                ' SelectedToWaypoint is also set here because Position may already be 0 after the
                ' rebind, and then no PositionChanged would follow.
                If bsToWaypoints.Count > 0 Then
                    bsToWaypoints.Position = 0
                    SelectedToWaypoint = bsToWaypoints.Current
                End If

            Case "UNLOAD"
                ' Only fixes the current flight plan reaches via this airway are listed, once
                ' each. SelectedToWaypoint keeps its previous value until the user moves in the
                ' list.
                Dim wlist = gGPSFlightPlan.Route.Where(Function(fp) fp.Via = SelectedAirway.Identifier).
                    Select(Function(fp) fp.Fix)
                bsToWaypoints.DataSource = wlist.Distinct.OrderBy(Function(x) x.Identifier).ToList
                bsToWaypoints.ResetBindings(False)

        End Select
    End Sub

    Private Sub bsToWaypoints_PositionChanged(sender As Object, e As EventArgs) Handles bsToWaypoints.PositionChanged
        If bsToWaypoints.Position < 0 OrElse bsToWaypoints.Position >= bsToWaypoints.Count Then Exit Sub
        SelectedToWaypoint = bsToWaypoints.Current
    End Sub

    Private Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        ClickButton(sender)
        Hide()
    End Sub

    ''' <summary>
    ''' Cancel hides the control like the other buttons and leaves both selections as they were.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ClickButton(sender)
        Hide()
    End Sub

    Private Sub btnUnload_Click(sender As Object, e As EventArgs) Handles btnUnload.Click
        ClickButton(sender)
        Hide()
    End Sub

End Class
