' A user control drawn as a rounded button, with its text shown by Label1; clicks on the label are
' passed on as the control's own Click. BackColor drives the derived border and fill colours,
' which are set in the constructor and again in the BackColor setter. OnPaintBackground first
' paints the parent behind the control and then fills and outlines a rounded path in colours
' chosen from ButtonState. Load records the original size, position and font size, and Resize
' compares later sizes with them so the control and its font can only shrink below those values,
' never grow past them.
Imports System.Drawing.Drawing2D

<System.ComponentModel.DefaultEvent("Click")> Public Class BtnSingleLine
    ''' <summary>
    ''' Derived from BackColor: c_BorderColor2 is the normal border colour and c_BorderColor1 the
    ''' fill for the pressed and disabled states.
    ''' </summary>
    Dim c_GradientColor1, c_GradientColor2, c_BorderColor1, c_BorderColor2 As Drawing.Color
    ''' <summary>
    ''' Set at the end of each background paint to the client rectangle after it has been shrunk
    ''' until its corners fall inside the rounded path.
    ''' </summary>
    Dim c_ButtonVisibleArea As New Drawing.Rectangle
    Dim m_gradientBackColor As Boolean
    Dim m_borderwidth As Integer
    ''' <summary>
    ''' Matches the DefaultValue(8) declared on CornerRadius.
    ''' </summary>
    Dim m_RoundCorners As Integer = 8
    Dim m_ButtonState As CustomButtonState
    Dim m_ShadeColor As Color
    ''' <summary>
    ''' Typed Object so they start as Nothing, which lets Resize skip scaling until Load has stored
    ''' the originals; arithmetic on them is late-bound.
    ''' </summary>
    Dim bounds_old_media, bounds_old_width, bounds_old_top, bounds_old_left, bounds_old_font_size As Object

    Public Sub New()
        'Denne konstruktion påkræves af Windows Form Designer.
        c_GradientColor1 = ColorDarkerPerc(BackColor, 10)
        ' Example: a red channel of 200 at 25 percent loses 50 and becomes 150.
        c_GradientColor2 = ColorDarkerPerc(BackColor, 25)
        c_BorderColor1 = ColorLightertPerc(BackColor, 25)
        c_BorderColor2 = ColorLightertPerc(BackColor, 60)
        m_ButtonState = CustomButtonState.Normal
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Forwards to Label1 and carries attributes that show the property in the designer and
    ''' serialize it.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Always)><System.ComponentModel.Bindable(True)><System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)><System.ComponentModel.Browsable(True)> Public Overrides Property Text As String
        Get
            Return Label1.Text
        End Get
        Set(value As String)
            Label1.Text = value
        End Set
    End Property
    Public Overrides Property BackColor As Drawing.Color
        ' Den følgende kode afslører den nedarvede egenskab BackColor på brugerkontrolelementet.
        Get
            Return MyBase.BackColor
        End Get
        Set(value As Drawing.Color)
            ' Recomputes the four derived colours so the border and the pressed and disabled fills
            ' follow the new BackColor.
            MyBase.BackColor = value

            c_GradientColor1 = ColorDarkerPerc(BackColor, 10)
            c_GradientColor2 = ColorDarkerPerc(BackColor, 25)
            c_BorderColor1 = ColorLightertPerc(BackColor, 25)
            c_BorderColor2 = ColorLightertPerc(BackColor, 60)
        End Set
    End Property
    Public Property GradientBackColor As Boolean
        Get
            Return m_gradientBackColor
        End Get
        Set(value As Boolean)
            m_gradientBackColor = value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Raises this control's Click when the label, which sits over the control, is clicked.
    ''' </summary>
    Private Sub Label1_Click(sender As System.Object, e As System.EventArgs) Handles Label1.Click
        'Proxy
        OnClick(e)
    End Sub
    Public Property TextAlign As ContentAlignment
        Get
            Return Label1.TextAlign
        End Get
        Set(value As ContentAlignment)
            Label1.TextAlign = value

        End Set
    End Property
    Private Function ColorDarkerPerc(ByVal baseColor As Drawing.Color, ByVal percent As Integer) As Drawing.Color

        ' Only 0 to 100 is accepted, which keeps every channel within 0 to its own value.
        If (percent < 0) OrElse (percent > 100) Then Throw New ArgumentOutOfRangeException("percent")


        ' Calculate darkening factor based on the percentage.
        ' convert percentage into pixel value

        Dim nAlpha As Byte = baseColor.A
        ' Each channel loses percent of its own value while alpha is kept; at 10 percent a channel
        ' of 200 drops 20 to 180.
        Dim nRed As Integer = baseColor.R - CInt(baseColor.R / 100 * percent)
        Dim nGreen As Integer = baseColor.G - CInt(baseColor.G / 100 * percent)
        Dim nBlue As Integer = baseColor.B - CInt(baseColor.B / 100 * percent)

        Dim col As Color = Color.FromArgb(nAlpha, nRed, nGreen, nBlue)
        Return col
    End Function
    Private Function ColorLightertPerc(ByVal baseColor As Color, ByVal percent As Integer) As Drawing.Color

        ' Only 0 to 100 is accepted, which keeps every channel between its value and 255.
        If (percent < 0) OrElse (percent > 100) Then Throw New ArgumentOutOfRangeException("percent")


        ' Calculate lighting factor based on the percentage.
        ' convert percentage into pixel value
        Dim nAlpha As Byte = baseColor.A
        ' Each channel moves percent of the way toward 255; at 60 percent a channel of 100 gains
        ' 93 (155 times 0.6) and becomes 193.
        Dim nRed As Integer = baseColor.R + CInt((255 - baseColor.R) / 100 * percent)
        Dim nGreen As Integer = baseColor.G + CInt((255 - baseColor.G) / 100 * percent)
        Dim nBlue As Integer = baseColor.B + CInt((255 - baseColor.B) / 100 * percent)

        Dim col As Color = Color.FromArgb(nAlpha, nRed, nGreen, nBlue)
        Return col
    End Function

    Private Function GetRoundedRectPath(ByVal rect As Rectangle, ByVal radius As Integer, ByVal roundCorners As Corners) As GraphicsPath
        ' Shrinking by one pixel keeps the right and bottom edges inside the control when the path
        ' is stroked.
        rect.Width -= 1
        rect.Height -= 1

        ' The radius is capped at the width and the height, and it is passed to AddArc as the
        ' arc's diameter.
        If (radius > rect.Width) Then
            radius = rect.Width
        End If
        If (radius > rect.Height) Then
            radius = rect.Height
        End If

        Dim path As GraphicsPath = New GraphicsPath()

        ' A radius of zero or less gives a plain rectangle.
        If (radius <= 0) Then
            path.AddRectangle(rect)
        Else
            If ((roundCorners And Corners.TopLeft) = Corners.TopLeft) Then
                path.AddArc(rect.Left, rect.Top, radius, radius, 180, 90)
            Else
                ' A zero-length line at the corner point leaves that corner square.
                path.AddLine(rect.Left, rect.Top, rect.Left, rect.Top)
            End If

            If ((roundCorners And Corners.TopRight) = Corners.TopRight) Then
                path.AddArc(rect.Right - radius, rect.Top, radius, radius, 270, 90)
            Else
                path.AddLine(rect.Right, rect.Top, rect.Right, rect.Top)
            End If

            If ((roundCorners And Corners.BottomRight) = Corners.BottomRight) Then
                path.AddArc(rect.Right - radius, rect.Bottom - radius, radius, radius, 0, 90)
            Else
                path.AddLine(rect.Right, rect.Bottom, rect.Right, rect.Bottom)
            End If

            If ((roundCorners And Corners.BottomLeft) = Corners.BottomLeft) Then
                path.AddArc(rect.Left, rect.Bottom - radius, radius, radius, 90, 90)
            Else
                path.AddLine(rect.Left, rect.Bottom, rect.Left, rect.Bottom)
            End If

            path.CloseFigure()
        End If

        Return path
    End Function
    Public Property BorderWidth As Integer
        Get
            Return m_borderwidth
        End Get
        Set(value As Integer)
            m_borderwidth = value
            Invalidate()
        End Set
    End Property
    <System.ComponentModel.Description("Defines the radius of the controls RoundedCorners."), System.ComponentModel.Category("Appearance"), System.ComponentModel.DefaultValue(8)> Public Property CornerRadius As Integer
        Get
            Return m_RoundCorners
        End Get
        Set(value As Integer)
            ' An unchanged value skips the repaint.
            If m_RoundCorners = value Then
                Return
            End If

            m_RoundCorners = value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Read-only; the paint code picks the fill, text and border colours from it.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public ReadOnly Property ButtonState As CustomButtonState
        Get
            Return m_ButtonState
        End Get

    End Property
    Public Property ShadeColor As Color
        Get
            Return m_ShadeColor
        End Get
        Set(value As Color)
            ' Used only as the gradient's second colour; setting it does not repaint.
            m_ShadeColor = value
        End Set
    End Property
    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        ' Shifting the origin by minus Left and minus Top makes the parent's background and Paint
        ' output for this area land under the control, so the control looks see-through.
        Dim container As GraphicsContainer = e.Graphics.BeginContainer()

        Dim r As Rectangle = Bounds

        'Flyt origo til controllens op venstre
        e.Graphics.TranslateTransform(-Left, -Top)

        Dim pe As New PaintEventArgs(e.Graphics, r)
        InvokePaintBackground(Parent, pe) 'Laver baggrunden
        InvokePaint(Parent, pe) 'laver Tegn-eventen, for at sikre at andre transparente elementer renderes korrekt (gennemskinnelig label)

        'Nulstil Graphic container
        e.Graphics.ResetTransform()
        ' Restores the control's own coordinates before the button shape is drawn.
        e.Graphics.EndContainer(container)


        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        'Først hente den visuelle region
        Dim rect As Rectangle = ClientRectangle

        'Hent den rounded buttons rectangle-path
        Dim path As GraphicsPath = GetRoundedRectPath(rect, CornerRadius, Corners.All)

        ' Stays the empty colour if ButtonState matches none of the cases below.
        Dim backColor1 As Color = Nothing
        Dim textColor As Color = ForeColor
        Dim borderColor As Color = c_BorderColor2

        ' Vis knappens tilstand
        Select Case ButtonState
            'Mus over en knap
            Case CustomButtonState.Hot
                backColor1 = BackColor
                ' Hover shows lime text and a lime border.
                textColor = Drawing.Color.Lime
                borderColor = Drawing.Color.Lime
                'Klikket på en knap
            Case CustomButtonState.Pressed
                backColor1 = c_BorderColor1
                'Tastefokus på knap
            Case CustomButtonState.Focused
                ' Focus swaps the colours: ForeColor fills and BackColor becomes the text colour.
                backColor1 = ForeColor
                textColor = BackColor
            Case CustomButtonState.Disabled
                'Knap Disabled
                backColor1 = c_BorderColor1
            Case CustomButtonState.Normal
                'Knappen er ikke focusered, musen er ikke hot, og knappen er ikke disabled.
                'Normal-tilstand
                backColor1 = BackColor
        End Select
        ' The text is drawn by Label1, so only its colour is set here.
        Label1.ForeColor = textColor


        Dim fillBrush As LinearGradientBrush = Nothing

        'Skaber knappens gradient.
        If (GradientBackColor) Then
            ' A vertical gradient from the state colour down to ShadeColor; the else branch uses
            ' one colour at both ends, giving a solid fill.
            fillBrush = New LinearGradientBrush(rect, backColor1, ShadeColor, LinearGradientMode.Vertical)
        Else
            fillBrush = New LinearGradientBrush(rect, backColor1, backColor1, LinearGradientMode.Vertical)
        End If

        'Udfylder den Rounded button-sti ved hjælp af de ovenfor angivne farver.
        e.Graphics.FillPath(fillBrush, path)
        'Disposing gradients-penslen
        fillBrush.Dispose()

        'Tegn den Rounded button-grænse
        Dim borderPen As New Pen(borderColor, BorderWidth)
        ' The border is stroked along the same path with a pen BorderWidth wide.
        e.Graphics.DrawPath(borderPen, path)


        borderPen.Dispose()

        'Vi er færdige med at tegne stien.
        'Nu skal vi finde ud af, hvor meget origo skal "indrykkes" for at tegne tekst, så den altid er indenfor rammen, uanset den rundede kant.

        Dim fits As Boolean
        ' Each pass tests the four corners against the path and then shrinks the rectangle by one
        ' pixel per side, so the stored rectangle is one pixel smaller per side than the first one
        ' that fitted; the loop also ends once the width or height falls below 1.
        Do Until fits = True OrElse (rect.Width < 1) OrElse (rect.Height < 1)
            Dim bColorIsVisibleAtLeftTop As Boolean = path.IsVisible(rect.Left, rect.Top)

            Dim bColorIsVisibleAtRightTop As Boolean = path.IsVisible(rect.Right, rect.Top)

            Dim bColorIsVisibleAtLeftBottom As Boolean = path.IsVisible(rect.Left, rect.Bottom)

            Dim bColorIsVisibleAtRightBottom As Boolean = path.IsVisible(rect.Right, rect.Bottom)

            fits = bColorIsVisibleAtLeftTop AndAlso bColorIsVisibleAtRightTop AndAlso bColorIsVisibleAtLeftBottom AndAlso bColorIsVisibleAtRightBottom

            rect.Inflate(-1, -1)
        Loop

        'Gem udvidelse.
        c_ButtonVisibleArea = rect

        ' The path is disposed here because it is rebuilt on every paint.
        path.Dispose()

    End Sub
    Private Sub btnSingleLine_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        ' The size, position and font size at load time become the reference for every later
        ' resize.
        bounds_old_media = Height
        bounds_old_width = Width
        bounds_old_top = Top
        bounds_old_left = Left
        bounds_old_font_size = Label1.Font.Size
        ' Applies the resize rules once at load.
        btnSingleLine_Resize(sender, e)

    End Sub

    Private Sub btnSingleLine_Resize(sender As Object, e As System.EventArgs) Handles MyBase.Resize
        'fra: http://stackoverflow.com/questions/152344/how-to-resize-controls-in-an-windows-form-to-fit-the-size-of-resizing-form
        If Not bounds_old_media Is Nothing Then
            ' Ratios of the current size to the loaded size; a control loaded 100 wide and now 80
            ' wide gives 0.8.
            Dim media_x = Me.Height / bounds_old_media
            Dim width_x = Me.Width / bounds_old_width

            Dim resize_control_inside As Object = Math.Min(media_x, width_x)

            ' Only shrinking scales the position and size; a ratio of 1 or more puts the height
            ' back to its loaded value.
            If media_x < 1 Then
                Me.Top = bounds_old_top * media_x
                Me.Height = bounds_old_media * media_x
            Else
                Me.Height = bounds_old_media
            End If

            ' Same rule as for height: below 1 scales Left and Width, otherwise the loaded width
            ' is restored.
            If width_x < 1 Then
                Me.Left = bounds_old_left * width_x
                Me.Width = bounds_old_width * width_x
            Else
                Me.Width = bounds_old_width
            End If


            ' The font scales by the smaller ratio, so ratios of 0.8 and 0.9 turn a 10 point font
            ' into 8 points; a ratio of 0 skips it, since a font size must be above zero.
            If resize_control_inside < 1 Then
                If resize_control_inside > 0 Then
                    ' Only the family name and size are passed, so the new font is built in the
                    ' regular style.
                    Label1.Font = New Font(Label1.Font.FontFamily.Name, bounds_old_font_size * resize_control_inside)
                End If
            ElseIf Label1.Font.Size <> bounds_old_font_size Then
                ' At a ratio of 1 or more, the loaded font size comes back only if the size has
                ' changed.
                Label1.Font = New Font(Label1.Font.FontFamily.Name, bounds_old_font_size)
            End If

        End If

    End Sub

End Class
