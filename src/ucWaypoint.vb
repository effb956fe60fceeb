' A user control that shows one flight-plan waypoint held in a BindingSource, with a rounded,
' optionally gradient background. Assigning FPWayPt binds the waypoint, copies it to Tag and runs
' SetControls, which picks the icon, the frequency labels' visibility, the name's column span and
' the speed and altitude titles. Painting first draws the parent's pixels underneath, then fills a
' rounded path built by GetPath and may stroke a border. Clicks on most child controls are
' forwarded to this control's own Click, and some also raise a more specific event; double-clicks
' and the edit button raise only their own events.
Imports P2A2021
Imports System.ComponentModel

Public Class ucWaypoint

    Public Event IconClicked(ByVal sender As Object, ByVal e As EventArgs)
    Public Event EditClicked(ByVal sender As Object, ByVal e As EventArgs)
    Public Event AltitudeClicked(ByVal sender As Object, ByVal e As EventArgs)
    Public Event NameClicked(ByVal sender As Object, ByVal e As EventArgs)
    Public Event IdentifierClicked(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ViaClicked(ByVal sender As Object, ByVal e As EventArgs)
    Public Event PlanGSClicked(ByVal sender As Object, ByVal e As EventArgs)

    Public Property Image As Image
        Get
            Return Me.pic1.Image
        End Get
        Set(value As Image)
            Me.pic1.Image = value
        End Set
    End Property

    ''' <summary>
    ''' The setter fills the BindingSource before calling SetControls, because SetControls reads the
    ''' waypoint back through bsFPWpt.Current rather than from value.
    ''' </summary>
    Public Property FPWayPt() As FPWpt
        Get
            Return CType(Me.bsFPWpt.DataSource, FPWpt)
        End Get
        Set(value As FPWpt)
            Me.bsFPWpt.DataSource = value
            Tag = value
            SetControls()
        End Set
    End Property


    ''' <summary>
    ''' The column span is reset to 1 first, so a span of 2 left by an Airport or Runway waypoint
    ''' does not remain after a waypoint of another type is assigned.
    ''' </summary>
    Private Sub SetControls()

        TableLayoutPanel1.SetColumnSpan(lblName, 1)
        Select Case CType(bsFPWpt.Current, FPWpt).Type

            Case FPWaypointType.VOR
                pic1.Image = My.Resources.VORTACLiteBlue16
                lblFreq.Visible() = True
                labelFreq.Visible() = True
            Case FPWaypointType.NDB
                pic1.Image = My.Resources.NDBBlue16LtBlue
                lblFreq.Visible() = True
                labelFreq.Visible() = True
            ' Airport and Runway hide both frequency labels and let lblName span two columns;
            ' every type not listed falls to Case Else and gets the arrow icon.
            Case FPWaypointType.Airport, FPWaypointType.Runway
                pic1.Image = My.Resources.AirportVFRMultiRWLiteBlue161
                lblFreq.Visible() = False
                labelFreq.Visible() = False
                TableLayoutPanel1.SetColumnSpan(lblName, 2)
            Case Else
                pic1.Image = My.Resources.UpArrow16TransLtBlue
                lblFreq.Visible() = False
                labelFreq.Visible() = False
        End Select

        Dim wpt As FPWpt = CType(bsFPWpt.Current, FPWpt)

        ' A positive TargetSpeed gives "SPD", or "SPD*" when it was calculated, so 250 calculated
        ' shows "SPD*"; zero or a negative speed always shows "SPEED" whatever the calculated flag
        ' says.
        If wpt.TargetSpeed > 0 Then
            If Not wpt.TargetSpeedCalculated() Then
                lblSpeedTitle.Text = "SPD"
            Else
                lblSpeedTitle.Text = "SPD*"
            End If
        Else
            lblSpeedTitle.Text = "SPEED"
        End If

        ' Unlike speed, the altitude title depends only on the calculated flag, not on whether a
        ' target altitude is set.
        If wpt.TargetAltitudeCalculated() Then
            lblAltTitle.Text = "ALT*"
        Else
            lblAltTitle.Text = "ALTITUDE"
        End If
    End Sub


    ''' <summary>
    ''' Used as the lower gradient stop only when GradientBackColor is True.
    ''' </summary>
    Property GradientShadeColor As Color

    ''' <summary>
    ''' Each appearance setter calls Invalidate so the next paint uses the new value.
    ''' </summary>
    Property BorderColor As Drawing.Color
        Get
            Return _BorderColor
        End Get
        Set(value As Drawing.Color)
            _BorderColor = value
            Invalidate()
        End Set
    End Property

    Private _BorderColor As Drawing.Color

    Property BorderWidth As Integer
        Get
            Return _BorderWidth
        End Get
        Set(value As Integer)
            _BorderWidth = value
            Invalidate()
        End Set
    End Property

    Private _BorderWidth As Integer

    <Category("Appearance")>
    <Description("Defines the radius of the controls RoundedCorners.")>
    <DefaultValue(8)>
    Public Property CornerRadius As Integer
        Get
            Return _CornerRadius
        End Get
        Set(value As Integer)
            ' Invalidates only on a real change, which avoids repaints when the same radius is
            ' assigned again.
            If _CornerRadius <> value Then
                _CornerRadius = value
                Invalidate()
            End If
        End Set
    End Property

    Private _CornerRadius As Integer

    Property GradientBackColor As Boolean
        Get
            Return _GradientBackColor
        End Get
        Set(value As Boolean)
            _GradientBackColor = value
            Invalidate()
        End Set
    End Property

    Private _GradientBackColor As Boolean

    ''' <summary>
    ''' Paints the parent's background and content into this control's graphics so that the areas
    ''' outside the rounded corners show what lies behind the control.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)

        Dim g As Drawing.Drawing2D.GraphicsContainer = e.Graphics.BeginContainer()

        Dim r As Drawing.Rectangle = Me.Bounds
        ' The shift by minus Left and Top maps parent coordinates onto this control, and r (the
        ' control's Bounds in parent coordinates) limits the parent's paint to the area this
        ' control covers.
        e.Graphics.TranslateTransform(-Me.Left, -Me.Top)

        Dim args As PaintEventArgs = New PaintEventArgs(e.Graphics, r)

        Me.InvokePaintBackground(Me.Parent, args)
        Me.InvokePaint(Me.Parent, args)

        ' EndContainer restores the graphics state saved by BeginContainer; SmoothingMode is set
        ' only afterwards so that the restore does not discard it.
        e.Graphics.ResetTransform()
        e.Graphics.EndContainer(g)
        e.Graphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias

        'Draw the background gradient
        Dim bg As Color = Me.BackColor
        Dim fr As Drawing.Color = Me.ForeColor
        Dim bd As Drawing.Color = Me.BorderColor
        Dim r0 As Drawing.Rectangle = Me.ClientRectangle
        Dim ph As Drawing.Drawing2D.GraphicsPath = GetPath(r0, Me.CornerRadius, Corners.All)
        Dim gb As Drawing.Drawing2D.LinearGradientBrush
        If Me.GradientBackColor Then
            gb = New Drawing.Drawing2D.LinearGradientBrush(r0, bg, Me.GradientShadeColor, Drawing.Drawing2D.LinearGradientMode.Vertical)
        Else
            ' With both stops set to BackColor the gradient brush gives a solid fill, so the same
            ' FillPath call serves both cases.
            gb = New Drawing.Drawing2D.LinearGradientBrush(r0, bg, bg, Drawing.Drawing2D.LinearGradientMode.Vertical)
        End If

        e.Graphics.FillPath(gb, ph)
        gb.Dispose()

        ' BorderStyle is the inherited UserControl property; 0 is None, so any other style draws a
        ' border with a pen BorderWidth wide along the same path.
        If Not (BorderStyle = 0) Then
            Dim pen As Pen = New Pen(bd, BorderWidth)
            e.Graphics.DrawPath(pen, ph)
            pen.Dispose()
        End If
        ph.Dispose()
    End Sub

    ''' <summary>
    ''' Builds a closed path from the given rectangle, with a quarter arc of diameter d at each
    ''' corner whose flag is set in c.
    ''' </summary>
    Private Function GetPath(r As Drawing.Rectangle, d As Integer, c As Corners) As Drawing.Drawing2D.GraphicsPath
        ' The rectangle is shrunk by BorderWidth so the right and bottom edges of the border stay
        ' inside the client area.
        r.Width -= Me.BorderWidth
        r.Height -= Me.BorderWidth

        ' The diameter is clamped to the smaller side; for a 200x40 client with BorderWidth 2 and
        ' radius 8, r becomes 198x38 and the top-right arc starts at x 190.
        If d > r.Width Then d = r.Width
        If d > r.Height Then d = r.Height

        Dim path As Drawing.Drawing2D.GraphicsPath = New Drawing.Drawing2D.GraphicsPath

        ' A diameter of zero or less, as from CornerRadius 0, gives a plain rectangle.
        If (d <= 0) Then
            path.AddRectangle(r)
        Else
            '      
            If (c And Corners.TopLeft) = Corners.TopLeft Then
                path.AddArc(r.Left, r.Top, d, d, 180, 90)
            Else
                ' An unflagged corner adds a zero-length line at the corner point, so CloseFigure
                ' joins the corners with straight edges.
                path.AddLine(r.Left, r.Top, r.Left, r.Top)
            End If
            '
            If (c And Corners.TopRight) = Corners.TopRight Then
                path.AddArc(r.Right - d, r.Top, d, d, 270, 90)
            Else
                path.AddLine(r.Right, r.Top, r.Right, r.Top)
            End If
            '
            If (c And Corners.BottomRight) = Corners.BottomRight Then
                path.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
            Else
                path.AddLine(r.Right, r.Bottom, r.Right, r.Bottom)
            End If
            '
            If (c And Corners.BottomLeft) = Corners.BottomLeft Then
                path.AddArc(r.Left, r.Bottom - d, d, d, 90, 90)
            Else
                path.AddLine(r.Left, r.Bottom, r.Left, r.Bottom)
            End If
            '
            path.CloseFigure()
        End If

        Return path
    End Function

    ''' <summary>
    ''' Forwarding to OnClick makes a click on a child raise this control's Click event as if the
    ''' control itself had been clicked.
    ''' </summary>
    Private Sub TableLayoutPanel1_Click(sender As Object, e As EventArgs) Handles TableLayoutPanel1.Click
        Me.OnClick(e)
    End Sub

    Private Sub lblICAO_Click(sender As Object, e As EventArgs) Handles lblICAO.Click
        Me.OnClick(e)
    End Sub

    ''' <summary>
    ''' The plain Click event is raised before AltitudeClicked, so handlers of Click run first.
    ''' </summary>
    Private Sub lblAltitude_Click(sender As Object, e As EventArgs) Handles lblAltitude.Click
        Me.OnClick(e)
        RaiseEvent AltitudeClicked(Me, New EventArgs())
    End Sub

    Private Sub lblPlanGS_Click(sender As Object, e As EventArgs) Handles lblPlanGS.Click
        Me.OnClick(e)
        RaiseEvent PlanGSClicked(Me, New EventArgs())
    End Sub

    Private Sub lblAltTitle_Click(sender As Object, e As EventArgs) Handles lblAltTitle.Click
        Me.OnClick(e)
        RaiseEvent AltitudeClicked(Me, New EventArgs())
    End Sub

    Private Sub lblTrack_Click(sender As Object, e As EventArgs) Handles lblTrack.Click
        Me.OnClick(e)
    End Sub

    Private Sub lblETE_Click(sender As Object, e As EventArgs)
        Me.OnClick(e)
    End Sub

    Private Sub lblFreq_Click(sender As Object, e As EventArgs) Handles lblFreq.Click
        Me.OnClick(e)
    End Sub

    Private Sub lblDistance_Click(sender As Object, e As EventArgs) Handles lblDistance.Click
        Me.OnClick(e)
    End Sub

    Private Sub lblName_Click(sender As Object, e As EventArgs) Handles lblName.Click
        Me.OnClick(e)
    End Sub

    Private Sub pic1_Click1(sender As Object, e As EventArgs) Handles pic1.Click
        Me.OnClick(e)
        RaiseEvent IconClicked(Me, e)
    End Sub

    ''' <summary>
    ''' Unlike the other handlers this does not call OnClick, so pressing the edit button raises
    ''' only EditClicked.
    ''' </summary>
    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        RaiseEvent EditClicked(Me, e)
    End Sub

    Private Sub lblVia_Click(sender As Object, e As EventArgs) Handles lblVia.Click
        Me.OnClick(e)
        RaiseEvent ViaClicked(Me, e)
    End Sub

    Private Sub lblViaTitle_Click(sender As Object, e As EventArgs) Handles lblViaTitle.Click
        Me.OnClick(e)
        RaiseEvent ViaClicked(Me, e)
    End Sub

    ''' <summary>
    ''' A single click on lblName has already raised Click; the double-click adds only NameClicked.
    ''' </summary>
    Private Sub lblName_DoubleClick(sender As Object, e As EventArgs) Handles lblName.DoubleClick
        RaiseEvent NameClicked(Me, New EventArgs())
    End Sub

    Private Sub lblICAO_DoubleClick(sender As Object, e As EventArgs) Handles lblICAO.DoubleClick
        RaiseEvent IdentifierClicked(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' Runs once when the control loads; the icon tooltip is always added, while the other tooltips
    ''' are added only if a waypoint that is neither Airport nor Runway is already assigned at that
    ''' moment.
    ''' </summary>
    Private Sub _OnLoad(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim tip As ToolTip = New ToolTip()
        tip.SetToolTip(pic1, "Click to focus map")

        If FPWayPt IsNot Nothing Then
            Select Case FPWayPt.Type
                Case FPWaypointType.Airport, FPWaypointType.Runway

                Case Else

                    Dim tipName As ToolTip = New ToolTip()
                    tipName.SetToolTip(lblName, "Double click to rename")
                    Dim tipAlt As ToolTip = New ToolTip()
                    tipAlt.SetToolTip(lblAltitude, "Click to edit target alt")
                    Dim tipGS As ToolTip = New ToolTip()
                    tipGS.SetToolTip(lblPlanGS, "Click to edit target alt")
            End Select
        End If

    End Sub

End Class
