' Draws a WinForms button with rounded corners, an optional vertical gradient and border, an image
' or a small top caption, and a main caption, and can repeat Click while a non-right mouse button
' is held. OnPaint rebuilds the cached rounded path and window Region only when size or
' CornerRadius change, fills it, and then places the image or top text and the main text. Their
' points come from the area inside the border, split into halves according to TextImageRelation. A
' press starts a timer whose ticks replay the stored mouse arguments as clicks until release stops
' it, while a right press shows HelpText in a popup instead. Resizing after Load scales both fonts
' by the smaller of the width and height ratios to the size recorded at Load.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Drawing.Text
Imports System.Windows.Forms

''' <summary>
''' Marking Click as the default event makes the designer create a Click handler when the control is
''' double-clicked.
''' </summary>
<DefaultEvent("Click")> _
Public Class BtnRoundCorner
    Inherits UserControl

    ''' <summary>
    ''' Drives repeated clicks; its interval is the initial delay after a press and is switched to
    ''' RepeatInterval at the first tick.
    ''' </summary>
    Private _repeattimer As System.Windows.Forms.Timer

    ''' <summary>
    ''' True between a press that started repeating and the matching release; ticks raise clicks
    ''' only while it is set.
    ''' </summary>
    Private _mousedownbutton As Boolean = False
    Private _Pen As Pen
    ''' <summary>
    ''' Set by each timer tick before raising a click; OnClick checks it together with
    ''' _mousedownbutton.
    ''' </summary>
    Private _repeatcountdummy As Boolean = False
    Private _HelpText As String
    Dim _repeatintialinterval As Integer
    ''' <summary>
    ''' Mouse arguments of the press, replayed with each repeated click and cleared on release.
    ''' </summary>
    Private _mclick_e As System.Windows.Forms.MouseEventArgs
    Dim _BorderColor As System.Drawing.Color = Color.AliceBlue
    Dim _topalign As System.Drawing.ContentAlignment
    ''' <summary>
    ''' Starts as the same Font object as the control's Font; Resize later replaces it with its own
    ''' scaled copy.
    ''' </summary>
    Private _TopFont As System.Drawing.Font
    Private _TopText As String
    Private _TopTextColor As System.Drawing.Color = Color.White
    Private _TextColor As System.Drawing.Color = Color.White
    Private _Text As String = ""
    Private _RepeatClickEnabled As Boolean
    Private _PressedDelay As Integer
    Private _Image As System.Drawing.Image
    Private _TextImageRelation As System.Windows.Forms.TextImageRelation
    Private _ImageAlign As System.Drawing.ContentAlignment
    Private _TextAlign As System.Drawing.ContentAlignment
    Private DrawArea As Rectangle
    Private _BackColor As System.Drawing.Color = Color.Black
    Private _GradientBackColor As Boolean
    Private _BorderWidth As Single = 2
    Private _CornerRadius As Integer = 1
    Private _shadeColor As System.Drawing.Color
    Private _DrawBorder As Boolean
    ''' <summary>
    ''' Fill color used by OnPaint; the BackColor setter keeps it equal to BackColor, and the
    ''' constructor copies it from BackColor, which yields Black from the _BackColor initializer.
    ''' </summary>
    Private _basecolor As Color
    ''' <summary>
    ''' Cached rounded outline, shared by the background fill and the window Region; CreateRegion
    ''' rebuilds it only when _regionSize or _regionRadius differ from the current size and radius.
    ''' </summary>
    Private path As GraphicsPath
    Private _regionSize As Size
    Private _regionRadius As Integer
    ''' <summary>
    ''' Fonts created by Resize, kept so the previous scaled font can be disposed once its
    ''' replacement is assigned; fonts set from outside are not disposed here.
    ''' </summary>
    Private _scaledFont As Font
    Private _scaledTopFont As Font
    ''' <summary>
    ''' Baseline size and font sizes captured at Load; typed Object, so Resize does late-bound
    ''' arithmetic on them, and a Nothing font size means Load has not run yet.
    ''' </summary>
    Private _ComponentFontSize As Object
    Private _ComponentTopFontSize As Object
    Private _ComponentHeight As Object
    Private _ComponentWidth As Object

    Public Sub New()
        MyBase.New()
        _ImageAlign = ContentAlignment.TopCenter
        _TextAlign = ContentAlignment.BottomCenter
        _topalign = ContentAlignment.TopCenter
        _TopFont = Me.Font
        '------------------------------
        ' Setup the Timer for Repeating events
        _repeattimer = New System.Windows.Forms.Timer
        ' The timer starts disabled and is enabled only by a press while RepeatEnabled is on.
        AddHandler _repeattimer.Tick, AddressOf OnTimerTick
        _repeattimer.Enabled = False
        ' Default repeat timing: the first repeat comes 400 ms after the press, then one every 200
        ' ms.
        RepeatInterval = 200
        RepeatIntervalInitial = 400
        _basecolor = BackColor
        ' The pen is made after the field defaults are in place, so the BorderColor and
        ' BorderWidth setters have a pen to dispose.
        _Pen = New Pen(BorderColor, _BorderWidth)

    End Sub

#Region "Functions"

    Public Property HelpText As String
        Get
            Return _HelpText
        End Get
        Set(value As String)
            _HelpText = value
        End Set
    End Property

#Region "Click Code"

    ''' <summary>
    ''' Each tick first switches the interval from the initial delay to RepeatInterval, clamped to
    ''' at least 100 ms. With RepeatIntervalInitial 400 and RepeatInterval 50, the first repeat
    ''' comes 400 ms after the press and later ones every 100 ms. It then replays the stored press
    ''' as a click while the button is still down.
    ''' </summary>
    Private Sub OnTimerTick(ByVal sender As Object, ByVal e As System.EventArgs)
        If RepeatEnabled Then
            _repeattimer.Interval = Math.Max(RepeatInterval, 100)
            If _mousedownbutton = True Then
                _repeatcountdummy = True
                Me.OnClick(_mclick_e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Overload taking MouseEventArgs, reached from OnTimerTick; it forwards to the base OnClick,
    ''' which raises Click, when no tick has flagged a repeat yet or the button is still held.
    ''' </summary>
    Protected Overloads Sub OnClick(ByVal e As MouseEventArgs)
        If _repeatcountdummy = False Or _mousedownbutton = True Then
            MyBase.OnClick(e)
        End If
    End Sub

    Public Property RepeatIntervalInitial As Integer
        Get
            Return _repeatintialinterval
        End Get
        Set(value As Integer)
            _repeatintialinterval = value
        End Set
    End Property

    ''' <summary>
    ''' A right press shows HelpText as a popup at the cursor's screen position and skips the base
    ''' call, so the MouseDown event, and with it the repeat handler below, does not run for the
    ''' right button.
    ''' </summary>
    Protected Overloads Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Right Then
            Dim fParent As Form = FindForm()
            Help.ShowPopup(Me, HelpText, PointToScreen(e.Location))
        Else
            MyBase.OnMouseDown(e)
        End If
    End Sub

    ''' <summary>
    ''' Runs from the MouseDown event raised by the base call above. It stores the press for replay
    ''' and starts the timer with the initial delay clamped to at least 200 ms, so the default 400
    ''' waits 400 ms and a setting of 50 waits 200 ms.
    ''' </summary>
    Private Sub BtnRoundCorner_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If RepeatEnabled Then
            _mclick_e = e
            _repeattimer.Interval = Math.Max(_repeatintialinterval, 200)
            _repeattimer.Enabled = True
            _mousedownbutton = True
        End If
    End Sub

    Private Sub BtnRoundCorner_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' The timer is stopped on release even if RepeatEnabled was switched off while the button
        ' was held.
        If RepeatEnabled OrElse _mousedownbutton Then
            ' Clearing the flag here also stops a tick that is already queued from clicking, since
            ' OnTimerTick checks _mousedownbutton.
            _mclick_e = Nothing
            _repeattimer.Enabled = False
            _mousedownbutton = False
        End If
    End Sub

    Public Property BorderColor As System.Drawing.Color
        Get
            Return _BorderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _BorderColor = Value
            ' The pen is recreated with the current BorderWidth rather than changed; the old one
            ' is disposed first.
            _Pen.Dispose()
            _Pen = New Pen(Value, BorderWidth)
            Invalidate()
        End Set
    End Property

    Public Property TopAlign As System.Drawing.ContentAlignment
        Get
            Return _topalign
        End Get
        Set(ByVal Value As System.Drawing.ContentAlignment)
            _topalign = Value
            Invalidate()
        End Set
    End Property

    Public Property TopFont As System.Drawing.Font
        Get
            Return _TopFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            _TopFont = Value
            Invalidate()
        End Set
    End Property

    Public Property TopText As String
        Get
            Return _TopText
        End Get
        Set(ByVal value As String)
            ' Repaints only on a real change; VB string comparison treats Nothing and an empty
            ' string as equal, so switching between them does not repaint.
            If (_TopText <> value) Then
                _TopText = value
                Invalidate()
            End If
        End Set
    End Property

    Public Property TopTextColor As System.Drawing.Color
        Get
            Return _TopTextColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _TopTextColor = Value
            Invalidate()
        End Set
    End Property

    Public Property TextColor As System.Drawing.Color
        Get
            Return _TextColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _TextColor = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The value is kept in _Text and the base Text is not set here; the attributes keep the
    ''' property visible and serialized in the designer.
    ''' </summary>
    <Bindable(True), _
    Browsable(True), _
    EditorBrowsable(EditorBrowsableState.Always), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            If (_Text <> value) Then
                _Text = value
                Invalidate()
            End If
        End Set
    End Property

    Public Property RepeatEnabled As Boolean
        Get
            Return _RepeatClickEnabled
        End Get
        Set(ByVal Value As Boolean)
            ' Read at each press and tick; turning it off while the button is held stops further
            ' clicks, and MouseUp still stops the timer.
            _RepeatClickEnabled = Value
        End Set
    End Property

    Public Property RepeatInterval As Integer
        Get
            Return _PressedDelay
        End Get
        Set(ByVal Value As Integer)
            _PressedDelay = Value
        End Set
    End Property

    Public Property Image As System.Drawing.Image
        Get
            Return Me._Image
        End Get
        Set(ByVal Value As System.Drawing.Image)
            _Image = Value
            Invalidate()
        End Set
    End Property

    Public Property TextImageRelation As System.Windows.Forms.TextImageRelation
        Get
            Return _TextImageRelation
        End Get
        Set(ByVal Value As System.Windows.Forms.TextImageRelation)
            ' This setter and the ImageAlign and TextAlign setters do not invalidate, so a change
            ' appears at the next repaint.
            _TextImageRelation = Value
        End Set
    End Property

    Public Property ImageAlign As System.Drawing.ContentAlignment
        Get
            Return _ImageAlign
        End Get
        Set(ByVal Value As System.Drawing.ContentAlignment)
            _ImageAlign = Value
        End Set
    End Property

    Public Property TextAlign As System.Drawing.ContentAlignment
        Get
            Return _TextAlign
        End Get
        Set(ByVal Value As System.Drawing.ContentAlignment)
            _TextAlign = Value
        End Set
    End Property

    Public Overrides Property BackColor As System.Drawing.Color
        Get
            Return _BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Both fields are set so the fill color follows BackColor; the base BackColor is not
            ' set.
            _BackColor = Value
            _basecolor = Value
            Invalidate()
        End Set
    End Property

    Public Property GradientBackColor As Boolean
        Get
            Return _GradientBackColor
        End Get
        Set(ByVal Value As Boolean)
            _GradientBackColor = Value
            Invalidate()
        End Set
    End Property

    Public Property BorderWidth As Single
        Get
            Return _BorderWidth
        End Get
        Set(ByVal Value As Single)
            _BorderWidth = Value
            _Pen.Dispose()
            _Pen = New Pen(BorderColor, Value)
            Invalidate()
        End Set
    End Property

    <Description("Defines the radius of the controls RoundedCorners."), _
     Category("Appearance"), _
     DefaultValue(1)> _
    Public Property CornerRadius As Integer
        Get
            Return _CornerRadius
        End Get
        Set(value As Integer)
            ' Values below 1 are ignored and the previous radius is kept. The value is the side of
            ' each corner's arc box, so 20 gives corners that curve over 10 pixels.
            If _CornerRadius <> value Then
                If value >= 1 Then
                    _CornerRadius = value
                    Invalidate()
                End If
            End If
        End Set
    End Property

    Public Property ShadeColor As System.Drawing.Color
        Get
            Return _shadeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _shadeColor = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value indicating whether a border is drawn
    ''' </summary>
    Public Property DrawBorder() As Boolean
        Get
            Return _DrawBorder
        End Get
        Set(ByVal value As Boolean)
            ' No Invalidate here, so toggling the border shows at the next repaint.
            _DrawBorder = value
        End Set
    End Property

#End Region

#Region "OnPaint"

    ''' <summary>
    ''' Paints in a fixed order so later layers sit on top: background, border, then the image or
    ''' top text, then the main text.
    ''' </summary>
    Protected Overloads Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        ' This must run first. It builds the path that the background fill below uses, and it
        ' resets the control's Region to the rounded shape after the size or corner radius changes.
        CreateRegion(e)

        'Create new drawing area, based on the ClientRectangle of the
        'Control, reduced by the width of the Border-Pen
        DrawArea = Me.ClientRectangle
        ' Example: a 100x40 control with BorderWidth 2 gives (2,2,96,36). DrawArea is shared state
        ' read by the gradient and by every placement function below, so it must be set before
        ' they run.
        DrawArea.Inflate(CInt(-BorderWidth), CInt(-BorderWidth))

        'Fill Background
        Dim bgBrush As System.Drawing.Drawing2D.LinearGradientBrush
        ' The gradient spans DrawArea vertically but fills the whole path. LinearGradientBrush
        ' rejects an empty rectangle, so the control has to stay larger than twice the border
        ' width. Without a gradient, both ends use the same color, giving a solid fill.
        If Me.GradientBackColor = True Then
            bgBrush = New LinearGradientBrush(DrawArea, Me._basecolor, Me.ShadeColor, LinearGradientMode.Vertical)
        Else
            bgBrush = New LinearGradientBrush(DrawArea, Me._basecolor, Me._basecolor, _
                                                LinearGradientMode.Vertical)
        End If

        e.Graphics.FillPath(bgBrush, path)
        bgBrush.Dispose()

        'draw border pen
        If Me.DrawBorder Then
            DrawRectBorder(e.Graphics)
        End If

        ' Image and top text share one slot: the top text is drawn only when there is no Image.
        If Not Me.Image Is Nothing Then
            e.Graphics.DrawImage(Me.Image, ImagePoint())
        ElseIf Not String.IsNullOrEmpty(_TopText) Then
            Dim drawBrush As New SolidBrush(Me.TopTextColor)
            e.Graphics.DrawString(_TopText, Me.TopFont, drawBrush, TopTextPoint(e.Graphics))
            drawBrush.Dispose()
        End If

        ' The main text uses the control's Font, which Resize may have scaled.
        If Not String.IsNullOrEmpty(_Text) Then
            Dim drawBrush As New SolidBrush(Me.TextColor)
            e.Graphics.DrawString(Me._Text, Me.Font, drawBrush, TextPoint(e.Graphics))
            drawBrush.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' SmoothingMode is set before the cache check so anti-aliasing applies to this paint's fill,
    ''' border and text even when the cached path is reused.
    ''' </summary>
    Private Sub CreateRegion(ByVal e As PaintEventArgs)

        'Paint New Region
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        If Me.path IsNot Nothing AndAlso _regionSize = Me.Size AndAlso _regionRadius = CornerRadius Then Exit Sub

        ' This local shadows the path field until it is stored in Me.path below.
        Dim path As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath()

        ' Builds the outline clockwise from the top-left: each arc's box is a CornerRadius square
        ' at a corner of the full control size, and the straight edges run along x=0, y=0, Width
        ' and Height.
        path.StartFigure()
        path.AddArc(CreateRoundRect(CornerRadius), 180, 90)
        path.AddLine(CornerRadius, 0, Me.Width - CornerRadius, 0)
        path.AddArc(CreateRoundRectTR(CornerRadius), 270, 90)
        path.AddLine(Me.Width, CornerRadius, Me.Width, Me.Height - CornerRadius)
        path.AddArc(CreateRoundRectBR(CornerRadius), 0, 90)
        path.AddLine(Me.Width - CornerRadius, Me.Height, CornerRadius, Me.Height)
        path.AddArc(CreateRoundRectBL(CornerRadius), 90, 90)
        path.AddLine(0, Me.Height - CornerRadius, 0, CornerRadius)
        path.CloseFigure()

        ' The old path and Region are disposed only after their replacements are stored, and the
        ' size and radius are recorded so later paints skip the rebuild.
        If Me.path IsNot Nothing Then Me.path.Dispose()
        Me.path = path
        Dim oldRegion As Region = Me.Region
        _regionSize = Me.Size
        _regionRadius = CornerRadius
        Me.Region = New Region(path)
        If oldRegion IsNot Nothing Then oldRegion.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the four corner arcs, with the right-side arcs one pixel left and the lower and
    ''' top-right arcs one pixel up from the path's boxes. It then draws a rectangle along Width-1
    ''' and Height-1; the window Region cuts away that rectangle's square corners outside the
    ''' rounded shape, leaving the arcs.
    ''' </summary>
    Private Sub DrawRectBorder(graphics As Graphics)

        graphics.DrawArc(_Pen, New Rectangle(0, 0, _
    CornerRadius, CornerRadius), 180, 90)
        graphics.DrawArc(_Pen, New Rectangle(Me.Width - CornerRadius - 1, -1, _
            CornerRadius, CornerRadius), 270, 90)
        graphics.DrawArc(_Pen, New Rectangle(Me.Width - CornerRadius - 1, Me.Height - CornerRadius - 1, _
            CornerRadius, CornerRadius), 0, 90)
        graphics.DrawArc(_Pen, New Rectangle(0, Me.Height - CornerRadius - 1, _
            CornerRadius, CornerRadius), 90, 90)
        graphics.DrawRectangle(_Pen, 0.0F, 0.0F, CSng(Width - 1), CSng(Height - 1))


    End Sub

    ''' <summary>
    ''' Arc boxes for the path corners. Each is a CornerRadius square at one corner of the control,
    ''' so with Width 100 and radius 20 the top-right box is (80,0,20,20).
    ''' </summary>
    Private Function CreateRoundRect(ByVal cornerRadius As Integer) As Rectangle
        Return New Rectangle(0, 0, cornerRadius, cornerRadius)
    End Function

    Private Function CreateRoundRectTR(ByVal cornerRadius As Integer) As Rectangle
        Return New Rectangle(Me.Width - cornerRadius, 0, cornerRadius, cornerRadius)
    End Function

    Private Function CreateRoundRectBR(ByVal cornerRadius As Integer) As Rectangle
        Return New Rectangle(Me.Width - cornerRadius, Me.Height - cornerRadius, cornerRadius, cornerRadius)
    End Function

    Private Function CreateRoundRectBL(ByVal cornerRadius As Integer) As Rectangle
        Return New Rectangle(0, Me.Height - cornerRadius, cornerRadius, cornerRadius)
    End Function

#End Region

#Region "Get new Point"

    ''' <summary>
    ''' Returns the top-left point for the main text. It shrinks DrawArea by 2 pixels per side,
    ''' halves it according to TextImageRelation with the text taking the half opposite the image,
    ''' and then aligns the measured string inside it.
    ''' </summary>
    Protected Function TextPoint(ByVal graphic As Graphics) As Point
        'This function gives back the Point for the text
        Dim newRect As New Rectangle
        newRect.Location = DrawArea.Location
        newRect.Size = DrawArea.Size
        newRect.Inflate(-2, -2)

        '--- Resize the rectangle corresponding to the Image-Text-Relation 
        Select Case TextImageRelation
            ' Offsets use half of DrawArea, not of the shrunk rectangle, and Double results are
            ' rounded to whole pixels on assignment. Example: DrawArea (2,2,96,36) shrinks to
            ' (4,4,92,32), and ImageAboveText then makes it (4,22,92,16).
            Case System.Windows.Forms.TextImageRelation.ImageAboveText
                newRect.Height = newRect.Height / 2
                newRect.Offset(0, DrawArea.Height / 2)
            Case System.Windows.Forms.TextImageRelation.ImageBeforeText
                newRect.Width = newRect.Width / 2
                newRect.Offset(DrawArea.Width / 2, 0)
            Case System.Windows.Forms.TextImageRelation.TextAboveImage
                newRect.Height = newRect.Height / 2
            Case System.Windows.Forms.TextImageRelation.TextBeforeImage
                newRect.Width = newRect.Width / 2
            ' Overlay and any other value keep the whole shrunk area for the text.
            Case Else

        End Select

        Dim newPoint As Point = newRect.Location
        Dim stringSize As SizeF = graphic.MeasureString(_Text, Me.Font)

        ' TopLeft has no case and leaves the point at the rectangle's corner. Text wider or taller
        ' than the area gets negative offsets, so centred text overhangs both sides. Example: a
        ' 40x13 string at MiddleCenter in (4,22,92,16) offsets by 26 and 1.5, which is rounded to
        ' 2, giving (30,24).
        Select Case Me.TextAlign
            '----------------------------------------------------------------
            Case ContentAlignment.TopCenter
                newPoint.Offset((newRect.Width / 2) - (stringSize.Width / 2), 0)
            Case ContentAlignment.TopRight
                newPoint.Offset(newRect.Width - stringSize.Width, 0)
                '----------------------------------------------------------------
            Case ContentAlignment.MiddleLeft
                newPoint.Offset(0, (newRect.Height / 2) - (stringSize.Height / 2))
            Case ContentAlignment.MiddleCenter
                newPoint.Offset((newRect.Width / 2) - (stringSize.Width / 2), (newRect.Height / 2) - (stringSize.Height / 2))
            Case ContentAlignment.MiddleRight
                newPoint.Offset(newRect.Width - stringSize.Width, (newRect.Height / 2) - (stringSize.Height / 2))
                '----------------------------------------------------------------
            Case ContentAlignment.BottomLeft
                newPoint.Offset(0, newRect.Height - stringSize.Height)
            Case ContentAlignment.BottomCenter
                newPoint.Offset((newRect.Width / 2) - (stringSize.Width / 2), newRect.Height - stringSize.Height)
            Case ContentAlignment.BottomRight
                newPoint.Offset(newRect.Width - stringSize.Width, newRect.Height - stringSize.Height)
        End Select

        Return newPoint
    End Function

    ''' <summary>
    ''' Places the top text in the same half as the image, the opposite of TextPoint, inside
    ''' DrawArea shrunk by 1 pixel per side and measured with TopFont. TopCenter, MiddleLeft and
    ''' BottomLeft add one more pixel of inset from the top or left edge.
    ''' </summary>
    Protected Function TopTextPoint(ByVal graphic As Graphics) As Point
        'This function gives back the Point for the text
        Dim newRect As New Rectangle
        newRect.Location = DrawArea.Location
        newRect.Size = DrawArea.Size
        newRect.Inflate(-1, -1)

        '--- Resize the rectangle corresponding to the Image-Text-Relation 
        Select Case TextImageRelation
            Case System.Windows.Forms.TextImageRelation.ImageAboveText
                newRect.Height = newRect.Height / 2
            Case System.Windows.Forms.TextImageRelation.ImageBeforeText
                newRect.Width = newRect.Width / 2
            Case System.Windows.Forms.TextImageRelation.TextAboveImage
                newRect.Height = newRect.Height / 2
                newRect.Offset(0, DrawArea.Height / 2)
            Case System.Windows.Forms.TextImageRelation.TextBeforeImage
                newRect.Width = newRect.Width / 2
                newRect.Offset(DrawArea.Width / 2, 0)
            Case Else

        End Select

        Dim newPoint As Point = newRect.Location
        Dim stringSize As SizeF = graphic.MeasureString(_TopText, TopFont)

        Select Case Me.TopAlign
            '----------------------------------------------------------------
            Case ContentAlignment.TopCenter
                newPoint.Offset((newRect.Width / 2) - (stringSize.Width / 2), 1)
            Case ContentAlignment.TopRight
                newPoint.Offset(newRect.Width - stringSize.Width, 0)
                '----------------------------------------------------------------
            Case ContentAlignment.MiddleLeft
                newPoint.Offset(1, (newRect.Height / 2) - (stringSize.Height / 2))
            Case ContentAlignment.MiddleCenter
                newPoint.Offset((newRect.Width / 2) - (stringSize.Width / 2), (newRect.Height / 2) - (stringSize.Height / 2))
            Case ContentAlignment.MiddleRight
                newPoint.Offset(newRect.Width - stringSize.Width, (newRect.Height / 2) - (stringSize.Height / 2))
                '----------------------------------------------------------------
            Case ContentAlignment.BottomLeft
                newPoint.Offset(1, newRect.Height - stringSize.Height)
            Case ContentAlignment.BottomCenter
                newPoint.Offset((newRect.Width / 2) - (stringSize.Width / 2), newRect.Height - stringSize.Height)
            Case ContentAlignment.BottomRight
                newPoint.Offset(newRect.Width - stringSize.Width, newRect.Height - stringSize.Height)
        End Select

        Return newPoint
    End Function

    ''' <summary>
    ''' Places the image in the half chosen by TextImageRelation, inside DrawArea less 2 pixels per
    ''' side, aligned by the image's pixel size. It reads Image.Width and Image.Height, so it needs
    ''' a non-null Image, which OnPaint checks before calling it.
    ''' </summary>
    Protected Function ImagePoint() As Point
        'This function gives back the Point for the image
        Dim newRect As New Rectangle
        newRect.Location = DrawArea.Location
        newRect.Size = DrawArea.Size
        newRect.Inflate(-2, -2)

        '--- Resize the rectangle corresponding to the Image-Text-Relation 
        Select Case TextImageRelation
            Case System.Windows.Forms.TextImageRelation.ImageAboveText
                newRect.Height = newRect.Height / 2
            Case System.Windows.Forms.TextImageRelation.ImageBeforeText
                newRect.Width = newRect.Width / 2
            Case System.Windows.Forms.TextImageRelation.TextAboveImage
                newRect.Height = newRect.Height / 2
                newRect.Offset(0, DrawArea.Height / 2)
            Case System.Windows.Forms.TextImageRelation.TextBeforeImage
                newRect.Width = newRect.Width / 2
                newRect.Offset(DrawArea.Width / 2, 0)
            Case Else

        End Select

        Dim newPoint As Point = newRect.Location

        ' Uses the same alignment arithmetic as TextPoint, with the image size in place of the
        ' measured string; TopLeft again keeps the corner.
        Select Case ImageAlign
            '----------------------------------------------------------------
            Case ContentAlignment.TopCenter
                newPoint.Offset((newRect.Width / 2) - (Me.Image.Width / 2), 0)
            Case ContentAlignment.TopRight
                newPoint.Offset(newRect.Width - Me.Image.Width, 0)
                '----------------------------------------------------------------
            Case ContentAlignment.MiddleLeft
                newPoint.Offset(0, (newRect.Height / 2) - (Me.Image.Height / 2))
            Case ContentAlignment.MiddleCenter
                newPoint.Offset((newRect.Width / 2) - (Me.Image.Width / 2), (newRect.Height / 2) - (Me.Image.Height / 2))
            Case ContentAlignment.MiddleRight
                newPoint.Offset(newRect.Width - Me.Image.Width, (newRect.Height / 2) - (Me.Image.Height / 2))
                '----------------------------------------------------------------
            Case ContentAlignment.BottomLeft
                newPoint.Offset(0, newRect.Height - Me.Image.Height)
            Case ContentAlignment.BottomCenter
                newPoint.Offset((newRect.Width / 2) - (Me.Image.Width / 2), newRect.Height - Me.Image.Height)
            Case ContentAlignment.BottomRight
                newPoint.Offset(newRect.Width - Me.Image.Width, newRect.Height - Me.Image.Height)
        End Select

        Return newPoint
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Records the size and font sizes that Resize treats as scale 1; until this runs,
    ''' _ComponentFontSize is Nothing and Resize does nothing.
    ''' </summary>
    Private Sub BtnRoundCorner_Load(sender As Object, e As EventArgs) Handles Me.Load
        _ComponentHeight = Me.Height
        _ComponentWidth = Me.Width
        _ComponentFontSize = Me.Font.Size
        ' Without a TopFont, the top baseline falls back to the control's font size.
        If Not TopFont Is Nothing Then
            _ComponentTopFontSize = TopFont.Size
        Else
            _ComponentTopFontSize = Me.Font.Size
        End If
    End Sub

    ''' <summary>
    ''' Outside the designer and after Load, rescales Font and TopFont by the smaller of the height
    ''' and width ratios to the Load size, so text fits the tighter dimension. Example: with a Load
    ''' size of 100x40 and a 12-point font, 150x40 gives ratios 1.5 and 1 and keeps 12 points, 50x40
    ''' gives 6, and 40x20 gives 4.8, which is raised to the 6-point floor.
    ''' </summary>
    Private Sub BtnRoundCorner_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        If Not Me.DesignMode Then

            If Not _ComponentFontSize Is Nothing Then


                Dim newHeigt As Object = Me.Height / _ComponentHeight
                Dim newWidth As Object = Me.Width / _ComponentWidth
                Dim newMinimum As Object = Math.Min(newHeigt, newWidth)

                ' A zero ratio, as when a dimension shrinks to 0, skips scaling and keeps the
                ' current fonts.
                If newMinimum > 0 Then
                    Dim oldFont As Font = _scaledFont
                    ' Each font is rebuilt from its family name and size alone, so style and unit
                    ' take the Font constructor's defaults; the previous scaled font is disposed
                    ' only after the new one is assigned.
                    _scaledFont = New Font(Me.Font.FontFamily.Name, Math.Max(_ComponentFontSize * newMinimum, 6))
                    Me.Font = _scaledFont
                    If oldFont IsNot Nothing Then oldFont.Dispose()

                    If Not TopFont Is Nothing Then
                        Dim oldTopFont As Font = _scaledTopFont
                        _scaledTopFont = New Font(TopFont.FontFamily.Name, Math.Max(_ComponentTopFontSize * newMinimum, 6))
                        ' Assigning through the TopFont property also invalidates the control.
                        TopFont = _scaledTopFont
                        If oldTopFont IsNot Nothing Then oldTopFont.Dispose()
                    End If


                End If
            End If
        End If

    End Sub

End Class
