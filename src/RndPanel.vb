''' <summary>
''' Panel that fills itself with its BackColor, clips itself to a rounded-rectangle region and draws
''' a border on each paint. OnPaint fills the client area, calls SetRegion, then DrawBorder, and
''' then the base painting. SetRegion caches the path along with the size and radius it was built
''' for, and rebuilds it only when either of them changes. One Pen field is used for drawing, and
''' the BorderColor and BorderWidth setters update that pen in place; every setter invalidates the
''' panel so the change shows at the next paint.
''' </summary>
Public Class RndPanel
    Inherits Panel

    Public Sub New()

    End Sub
#Region "Members"

    Private _borderColor As Color = Color.White
    Private _cornerRadius As Integer = 15
    Private _borderWidth As Single = 2.0F
    ''' <summary>
    ''' Field initializers run in declaration order, so _borderWidth already holds 2.0 when
    ''' BorderWidth is read here.
    ''' </summary>
    Private _borderPen As New Pen(Me._borderColor, BorderWidth)
    Private _graphicsPath As Drawing2D.GraphicsPath
    ''' <summary>
    ''' These hold the size and radius the current region was built from; SetRegion compares them to
    ''' decide whether to rebuild.
    ''' </summary>
    Private _regionSize As Size
    Private _regionRadius As Integer

#End Region

#Region "Public properties"

    <System.ComponentModel.Browsable(True)>
    Public Property BorderColor() As Color
        Get
            Return Me._borderColor
        End Get
        Set(ByVal value As Color)
            Me._borderColor = value
            Me._borderPen.Color = Me._borderColor
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The gradient uses BackColor at both ends, giving a solid fill. The region is rebuilt on
    ''' a paint after the size or corner radius changes, so a resize takes effect at the next repaint.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim rect As Rectangle = Me.ClientRectangle
        ' The gradient brush constructor rejects a rectangle with zero width or height.
        If rect.Width > 0 AndAlso rect.Height > 0 Then
            Dim gradientBrush As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(rect, Me.BackColor, Me.BackColor, Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(gradientBrush, rect)
            gradientBrush.Dispose()
        End If
        Me.SetRegion(e)
        DrawBorder(e.Graphics)
        MyBase.OnPaint(e)

    End Sub


    <System.ComponentModel.Browsable(True)>
    Public Property CornerRadius() As Integer
        Get
            Return Me._cornerRadius
        End Get
        Set(ByVal value As Integer)
            Me._cornerRadius = value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    Public Property BorderWidth() As Single
        Get
            Return Me._borderWidth
        End Get
        Set(ByVal value As Single)
            Me._borderWidth = value
            Me._borderPen.Width = value
            Me.Invalidate()
        End Set
    End Property
#End Region

#Region "Private methods"

    ''' <summary>
    ''' Each helper returns the bounding square of one arc. Callers pass CornerRadius as the
    ''' diameter, so a radius of 15 gives curves of radius 7.5. For a panel 100 wide,
    ''' TopRightCorner(15) is (85, 0, 15, 15).
    ''' </summary>
    Private Function TopLeftCorner(ByVal diameter As Integer) As Rectangle
        Return New Rectangle(0, 0, diameter, diameter)
    End Function

    Private Function TopRightCorner(ByVal diameter As Integer) As Rectangle
        Return New Rectangle(Me.Width - diameter, 0, diameter, diameter)
    End Function

    ''' <summary>
    ''' This is the square at the bottom-right corner, for example (85, 35, 15, 15) on a 100 by 50
    ''' panel.
    ''' </summary>
    Private Function TopLeftButtom(ByVal diameter As Integer) As Rectangle
        Return New Rectangle(Me.Width - diameter, Me.Height - diameter, diameter, diameter)
    End Function

    Private Function BottomLeftCorner(ByVal diameter As Integer) As Rectangle
        Return New Rectangle(0, Me.Height - diameter, diameter, diameter)
    End Function

#End Region

#Region "Overridden functions"

    Private Sub SetRegion(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Smoothing is set before the early return, so the border drawn afterwards is antialiased
        ' even when the cached region is reused.
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        If _graphicsPath IsNot Nothing AndAlso Me._regionSize = Me.Size AndAlso Me._regionRadius = Me.CornerRadius Then
            Return
        End If
        If _graphicsPath IsNot Nothing Then _graphicsPath.Dispose()
        _graphicsPath = New Drawing2D.GraphicsPath()
        _graphicsPath.StartFigure()

        ' The path runs clockwise from the top-left. For a 100 by 50 panel with radius 15, the top
        ' edge goes from (15,0) to (85,0) and the right edge from (100,15) to (100,35). The path
        ' joins each arc's end to the next segment.
        _graphicsPath.AddArc(TopLeftCorner(Me.CornerRadius), 180, 90)
        _graphicsPath.AddLine(Me.CornerRadius, 0, Width - Me.CornerRadius, 0)

        _graphicsPath.AddArc(TopRightCorner(Me.CornerRadius), 270, 90)
        _graphicsPath.AddLine(Me.Width, Me.CornerRadius, Me.Width, Me.Height - Me.CornerRadius)


        _graphicsPath.AddArc(TopLeftButtom(Me.CornerRadius), 0, 90)
        _graphicsPath.AddLine(Me.Width - Me.CornerRadius, Me.Height, Me.CornerRadius, Me.Height)


        _graphicsPath.AddArc(BottomLeftCorner(Me.CornerRadius), 90, 90)
        _graphicsPath.AddLine(0, Me.Height - Me.CornerRadius, 0, Me.CornerRadius)

        _graphicsPath.CloseFigure()
        ' The old region is disposed only after the new one is assigned, so the control never
        ' refers to a disposed region.
        Dim oldRegion As Region = Me.Region
        Me._regionSize = Me.Size
        Me._regionRadius = Me.CornerRadius
        Me.Region = New Region(_graphicsPath)
        If oldRegion IsNot Nothing Then oldRegion.Dispose()


    End Sub
    Private Sub DrawBorder(ByVal g As Graphics)
        'Draw rounded rectangle
        g.DrawArc(_borderPen, New Rectangle(0, 0, Me.CornerRadius, Me.CornerRadius), 180, 90)
        g.DrawArc(_borderPen, New Rectangle(Me.Width - Me.CornerRadius - 1, -1, Me.CornerRadius, Me.CornerRadius), 270, 90)
        g.DrawArc(_borderPen, New Rectangle(Me.Width - Me.CornerRadius - 1, Me.Height - Me.CornerRadius - 1, Me.CornerRadius, Me.CornerRadius), 0, 90)
        g.DrawArc(_borderPen, New Rectangle(0, Me.Height - Me.CornerRadius - 1, Me.CornerRadius, Me.CornerRadius), 90, 90)
        ' Width - 1 and Height - 1 keep the outline inside the client area, because a rectangle
        ' outline covers one pixel more than its size.
        g.DrawRectangle(_borderPen, 0, 0, Me.Width - 1, Me.Height - 1)

    End Sub

    Private Sub CornerError(ByVal g As Graphics)
    End Sub


    Private Sub DrawComponent(ByVal g As Graphics)
        DrawBorder(g)
    End Sub

#End Region

End Class
