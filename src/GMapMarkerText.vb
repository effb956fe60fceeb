' Draws a map marker made only of text on a GMap.NET Windows Forms overlay. It draws a main label
' and optional labels above and below it, and each label has its own font, brush, outline switch
' and fill switch. OnRender moves the drawing origin to the marker's local position, then rotates
' by Bearing and scales by Scale. It lays out the main box first, because the boxes above and
' below place themselves relative to it, or relative to the point itself when there is no main
' text. The Scale and Bearing setters clamp or wrap their inputs, so OnRender uses them without
' further checks.
Imports GMap.NET

Public Class GMapMarkerText
    Inherits GMap.NET.WindowsForms.GMapMarker

    ''' <summary>
    ''' Lets RefreshMap re-enter itself through Control.Invoke when it is called off the UI thread.
    ''' </summary>
    Public Delegate Sub RefreshMapCallback()

    Dim _text As String
    Dim _font As Font
    Dim _brush As Brush

    Public Sub New(ByVal pos As PointLatLng, ByVal text As String, ByVal font As Font, ByVal brush As Brush)
        MyBase.New(pos)

        _text = text
        _font = font
        _brush = brush
    End Sub

    ''' <summary>
    ''' Same as the first constructor, and also turns on or off a filled background of the given
    ''' color behind the main text.
    ''' </summary>
    Public Sub New(ByVal pos As PointLatLng, ByVal text As String, ByVal font As Font, ByVal brush As Brush, DrawBkGnd As Boolean, ByVal BackColor As Color)
        MyBase.New(pos)

        _text = text
        _font = font
        _brush = brush
        Me.BackColor = BackColor
        Me.DrawTextBackground = DrawBkGnd
    End Sub

    Public Property Text As String
        Get
            Return _text
        End Get
        Set(value As String)
            _text = value
        End Set
    End Property

    Public Property Font As Font
        Get
            Return _font
        End Get
        Set(value As Font)
            _font = value
        End Set
    End Property

    Public Property Brush As Brush
        Get
            Return _brush
        End Get
        Set(value As Brush)
            _brush = value
        End Set
    End Property

    ''' <summary>
    ''' When true, the main text box is placed with its bottom edge on the point; otherwise it is
    ''' centered on the point.
    ''' </summary>
    Public Property DisplayTextAbove As Boolean

    Protected Property RenderOffset As PointF

    Public Property BackColor As Color

    Public Property DrawTextBackground As Boolean

    Public Property DrawTextRectangle As Boolean

    ''' <summary>
    ''' The Above and Below groups repeat the main label's settings for the extra labels; a label is
    ''' drawn only when its text is non-empty.
    ''' </summary>
    Public Property TextAbove As String

    Public Property FontAbove As Font

    Public Property BrushAbove As Brush

    Public Property BackColorAbove As Color

    Public Property DrawTextBackgroundAbove As Boolean

    Public Property DrawTextRectangleAbove As Boolean

    Public Property TextBelow As String

    Public Property FontBelow As Font

    Public Property BrushBelow As Brush

    Public Property BackColorBelow As Color

    Public Property DrawTextBackgroundBelow As Boolean

    Public Property DrawTextRectangleBelow As Boolean

    Dim _scale As Single = 1.0F
    Public Property Scale() As Single
        Get
            Return _scale
        End Get
        Set(ByVal value As Single)
            ' The stored value is the input divided by 12, so an input of 12 gives a scale of 1.0.
            If Not _scale.Equals(value / 12.0F) Then
                ' Inputs are clamped to the range 1 to 18 before dividing, so the stored scale
                ' stays between 1/12 and 1.5; for example, 24 is clamped to 18 and stored as 1.5.
                If value < 1.0F Then
                    value = 1.0F
                ElseIf value > 18.0F Then
                    value = 18.0F
                End If
                _scale = value / 12.0F
            End If
        End Set
    End Property

    Dim _bearing As Double = 0
    Public Property Bearing() As Double
        Get
            Return _bearing
        End Get
        Set(ByVal value As Double)
            If Not _bearing.Equals(value) Then
                ' Wraps any angle into the range 0 up to 360; for example, 450 becomes 90, and -90
                ' gives -90 Mod 360 = -90, then 270.
                If value >= 360.0 OrElse value < 0 Then
                    value = value Mod 360
                    If value < 0 Then
                        value += 360
                    End If
                End If
                _bearing = value
            End If
        End Set
    End Property

    Private Sub RefreshMap()
        ' Does nothing when the marker has no overlay or control, or when the control is holding
        ' invalidation.
        If Not IsNothing(Overlay) AndAlso Not IsNothing(Overlay.Control) AndAlso Not Overlay.Control.HoldInvalidation Then
            If Overlay.Control.InvokeRequired Then
                Dim d = New RefreshMapCallback(AddressOf RefreshMap)
                Overlay.Control.Invoke(d)
            Else
                Overlay.Control.Refresh()
            End If
        End If
    End Sub

    Public Overrides Sub OnRender(ByVal g As Graphics)
        g.TranslateTransform(LocalPosition.X, LocalPosition.Y)

        Dim textBox As Rectangle
        ' The container captures the transform, so the rotation and scaling below are undone by
        ' EndContainer and do not leak into other markers.
        Dim state As Object = g.BeginContainer()

        g.RotateTransform(Bearing)
        g.ScaleTransform(Scale, Scale)
        If Not String.IsNullOrEmpty(Text) Then
            Dim textSize As Size = TextRenderer.MeasureText(g, Text, Font, New Size(30, 10))
            ' Adds 2 pixels of padding; for example, a measured 40x14 becomes 42x16, and centering
            ' then offsets it by (-21,-8).
            textSize.Width += 2
            textSize.Height += 2
            textBox = New Rectangle(New Point(0, 0), textSize)

            Dim textOffset As Point
            If Not DisplayTextAbove Then
                textOffset = New Point(-textSize.Width / 2, -textSize.Height / 2)
            Else
                textOffset = New Point(-textSize.Width / 2, -textSize.Height)
            End If
            textBox.Offset(textOffset)

            If DrawTextRectangle Then
                Dim pen As New Pen(Brush) With {
                    .Width = 2
                }
                g.DrawRectangle(pen, textBox)
                pen.Dispose()
            End If

            If DrawTextBackground Then
                Dim brush As New SolidBrush(BackColor)
                g.FillRectangle(brush, textBox)
                brush.Dispose()
            End If

            g.DrawString(Text, Font, Brush, textBox.X + 2, textBox.Y + 2)  'Offset by 2 pixels from edge so the text does not touch the edge..
        End If

        ' textBox is still an empty default rectangle when Text is empty; the blocks below test
        ' this to choose where to place their labels.
        Dim textAboveOffset As Point = New Point(0, 0)
        Dim textBelowOffset As Point = New Point(0, 0)

        If Not String.IsNullOrEmpty(TextAbove) Then
            Dim textAboveSize As Size = TextRenderer.MeasureText(g, TextAbove, FontAbove, New Size(30, 10))

            If Not textBox.IsEmpty Then
                ' Centers the label horizontally and puts its bottom edge 2 pixels above the top
                ' of a centered main box.
                textAboveOffset.Offset(New Point(-textAboveSize.Width / 2, -textBox.Height / 2 - textAboveSize.Height - 2))
            Else
                ' Without a main box, the label sits just above the point and is shifted 2 pixels
                ' left and up.
                textAboveOffset.Offset(New Point(-textAboveSize.Width / 2 - 2, -textAboveSize.Height - 2))
            End If

            Dim textAboveBox As Rectangle = New Rectangle(textAboveOffset, textAboveSize)

            If DrawTextRectangleAbove Then
                Dim penAbove As New Pen(BrushAbove) With {
                    .Width = 2
                }
                g.DrawRectangle(penAbove, textAboveBox)
                penAbove.Dispose()
            End If

            If DrawTextBackgroundAbove Then
                Dim brush As New SolidBrush(BackColorAbove)
                g.FillRectangle(brush, textAboveBox)
                brush.Dispose()
            End If

            g.DrawString(TextAbove, FontAbove, BrushAbove, textAboveBox)
        End If

        If Not String.IsNullOrEmpty(TextBelow) Then
            Dim textBelowSize As Size = TextRenderer.MeasureText(g, TextBelow, FontBelow, New Size(30, 10))

            If textBox.IsEmpty Then
                ' Without a main box, the label's top edge is half its own height below the point.
                textBelowOffset.Offset(New Point(-textBelowSize.Width / 2, textBelowSize.Height / 2))
            Else
                ' Puts the label's top edge 2 pixels below the bottom of a centered main box.
                textBelowOffset.Offset(New Point(-textBelowSize.Width / 2, textBox.Height / 2 + 2))
            End If

            Dim textBelowBox As Rectangle = New Rectangle(textBelowOffset, textBelowSize)

            If DrawTextRectangleBelow Then
                Dim penBelow As New Pen(BrushBelow) With {
                    .Width = 2
                }
                g.DrawRectangle(penBelow, textBelowBox)
                penBelow.Dispose()
            End If

            If DrawTextBackgroundBelow Then
                Dim brush As New SolidBrush(BackColorBelow)
                g.FillRectangle(brush, textBelowBox)
                brush.Dispose()
            End If

            g.DrawString(TextBelow, FontBelow, BrushBelow, textBelowBox)
        End If

        g.EndContainer(state)

        g.TranslateTransform(-LocalPosition.X, -LocalPosition.Y)
    End Sub
End Class
