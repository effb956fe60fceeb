' Draws a text label as a GMap.NET map marker, optionally over a filled background box. The
' constructors measure the text with TextRenderer to set the marker's Size and turn on hit
' testing. The properties hold the text, font, brush, background colour and drawing flags, and
' OnRender reads them each time the map redraws the marker. Separate groups of properties keep
' their own text and styling for "above" and "below" labels, alongside the main label.
Imports GMap.NET
Imports GMap.NET.WindowsForms

Public Class GMapTextRectangle
    Inherits GMap.NET.WindowsForms.GMapMarker

    ''' <summary>
    ''' Sets Font and Brush through their properties, while the fields for background drawing keep
    ''' their defaults: DrawTextBackground is False and BackColor is an empty Color, so OnRender
    ''' takes the plain text branch.
    ''' </summary>
    Public Sub New(ByVal Location As PointLatLng, ByVal text As String, ByVal font As Font, ByVal brush As Brush)
        MyBase.New(Location)
        ' Size is assigned only in the constructors, from the text and font passed here, so later
        ' changes to Text or Font leave the marker's Size as it was.
        Dim PendingSize As Size = System.Windows.Forms.TextRenderer.MeasureText(text, font)
        MyBase.Size = PendingSize
        ' Hit testing uses the Size assigned just above, so the clickable area matches the text as
        ' first measured.
        IsHitTestVisible = True
        m_text = text
        Me.Font = font
        Me.Brush = brush
    End Sub
    ''' <summary>
    ''' Unlike the first constructor, this one writes the font and brush fields directly, which has
    ''' the same effect because those setters only store the value.
    ''' </summary>
    Public Sub New(ByVal Location As PointLatLng, ByVal text As String, ByVal font As Font, ByVal brush As Brush, ByVal DrawBkGnd As Boolean, ByVal BackColor As Color)
        MyBase.New(Location)
        Dim PendingSize As Size = System.Windows.Forms.TextRenderer.MeasureText(text, font)
        MyBase.Size = PendingSize
        IsHitTestVisible = True
        m_text = text
        m_font = font
        m_brush = brush
        ' Me is required because the BackColor parameter hides the property of the same name, so a
        ' bare BackColor would assign the parameter to itself.
        Me.BackColor = BackColor
        ' This flag chooses which branch OnRender takes.
        DrawTextBackground = DrawBkGnd
    End Sub

    Private m_text As String
    Private m_font As Font
    Private m_brush As Brush
    Private m_DisplayTextAbove As Boolean
    Private m_BackColor As Color
    Private m_DrawTextBackground As Boolean
    Private m_DrawTextRectangle As Boolean

    Public Property Text As String
        Get
            Return m_text
        End Get
        Set(ByVal value As String)
            m_text = value
            Dim PendingSize As Size = System.Windows.Forms.TextRenderer.MeasureText(Me.Text, Me.Font)
        End Set
    End Property

    Public Property Font As Font
        Get
            Return m_font
        End Get
        Set(ByVal value As Font)
            m_font = value
        End Set
    End Property

    Public Property Brush As Brush
        Get
            Return m_brush
        End Get
        Set(ByVal value As Brush)
            m_brush = value
        End Set
    End Property
    Public Property DisplayTextAbove As Boolean
        Get
            Return m_DisplayTextAbove
        End Get
        Set(value As Boolean)
            m_DisplayTextAbove = value
        End Set
    End Property

    ''' <summary>
    ''' Protected so derived markers can read and set it; its backing field is declared at the end
    ''' of the class and defaults to (0, 0).
    ''' </summary>
    Protected Property RenderOffset As PointF
        Get
            Return m_RenderOffset
        End Get
        Set(value As PointF)
            m_RenderOffset = value
        End Set
    End Property

    Public Property BackColor As Color
        Get
            Return m_BackColor
        End Get
        Set(value As Color)
            m_BackColor = value
        End Set
    End Property

    Public Property DrawTextBackground As Boolean
        Get
            Return m_DrawTextBackground
        End Get
        Set(value As Boolean)
            m_DrawTextBackground = value
        End Set
    End Property

    Public Property DrawTextRectangle As Boolean
        Get
            Return m_DrawTextRectangle
        End Get
        Set(value As Boolean)
            m_DrawTextRectangle = value
        End Set
    End Property

    ''' <summary>
    ''' Backing fields for a second label with its own text, font, brush, background colour and
    ''' flags, one field per setting of the main label.
    ''' </summary>
    Private m_textabove As String
    Private m_fontabove As Font
    Private m_brushabove As Brush
    Private m_backcolorabove As Color
    Private m_drawtextbackgroundabove As Boolean
    Private m_drawtextrectangleabove As Boolean

    Public Property TextAbove As String
        Get
            Return m_textabove
        End Get
        Set(value As String)
            m_textabove = value
        End Set
    End Property

    Public Property FontAbove As Font
        Get
            Return m_fontabove
        End Get
        Set(value As Font)
            m_fontabove = value
        End Set
    End Property

    Public Property BrushAbove As Brush
        Get
            Return m_brushabove
        End Get
        Set(value As Brush)
            m_brushabove = value
        End Set
    End Property
    Public Property BackColorAbove As Color
        Get
            Return m_backcolorabove
        End Get
        Set(value As Color)
            m_backcolorabove = value
        End Set
    End Property

    Public Property DrawTextBackgroundAbove As Boolean
        Get
            Return m_drawtextbackgroundabove
        End Get
        Set(value As Boolean)
            m_drawtextbackgroundabove = value
        End Set
    End Property

    Public Property DrawTextRectangleAbove As Boolean
        Get
            Return m_drawtextrectangleabove
        End Get
        Set(value As Boolean)
            m_drawtextrectangleabove = value
        End Set
    End Property

    ''' <summary>
    ''' Backing fields for a third label, mirroring the above group setting for setting.
    ''' </summary>
    Private m_textbelow As String
    Private m_fontbelow As Font
    Private m_brushbelow As Brush
    Private m_backcolorbelow As Color
    Private m_drawtextbackgroundbelow As Boolean
    Private m_drawtextrectanglebelow As Boolean

    Public Property TextBelow As String
        Get
            Return m_textbelow
        End Get
        Set(value As String)
            m_textbelow = value
        End Set
    End Property

    Public Property FontBelow As Font
        Get
            Return m_fontbelow
        End Get
        Set(value As Font)
            m_fontbelow = value
        End Set
    End Property

    Public Property BrushBelow As Brush
        Get
            Return m_brushbelow
        End Get
        Set(value As Brush)
            m_brushbelow = value
        End Set
    End Property
    Public Property BackColorBelow As Color
        Get
            Return m_backcolorbelow
        End Get
        Set(value As Color)
            m_backcolorbelow = value
        End Set
    End Property

    Public Property DrawTextBackgroundBelow As Boolean
        Get
            Return m_drawtextbackgroundbelow
        End Get
        Set(value As Boolean)
            m_drawtextbackgroundbelow = value
        End Set
    End Property

    Public Property DrawTextRectangleBelow As Boolean
        Get
            Return m_drawtextrectanglebelow
        End Get
        Set(value As Boolean)
            m_drawtextrectanglebelow = value
        End Set
    End Property

    ''' <summary>
    ''' Both branches draw the text with its top-left corner at the marker's LocalPosition; the
    ''' background branch first fills a box with that same origin.
    ''' </summary>
    Public Overrides Sub OnRender(ByVal g As Graphics)
        If DrawTextBackground Then
            ' Measured on the render Graphics at every redraw, so the filled box follows the
            ' current Text and Font even when Size does not.
            Dim measuredtextsize = System.Windows.Forms.TextRenderer.MeasureText(g, Me.Text, Me.Font, New Size(30, 10))
            Dim textrectangle As New Rectangle(MyBase.LocalPosition, measuredtextsize)
            ' Creates a new brush on each render and disposes it right after filling, so no GDI
            ' brush outlives the call.
            Dim backColorBrsh As New SolidBrush(BackColor)
            g.FillRectangle(backColorBrsh, textrectangle)
            backColorBrsh.Dispose()
            ' Drawn after the fill so the text sits on top of the background box; swapping these
            ' two steps would hide the text.
            g.DrawString(m_text, Font, Brush, New PointF(MyBase.LocalPosition.X, MyBase.LocalPosition.Y))
        Else
            g.DrawString(m_text, Font, Brush, New PointF(MyBase.LocalPosition.X, MyBase.LocalPosition.Y))
        End If
    End Sub

    ''' <summary>
    ''' Backing field for RenderOffset.
    ''' </summary>
    Private m_RenderOffset As PointF

End Class
