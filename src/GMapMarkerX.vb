' Map marker that draws an image at its position, optionally scaled and rotated, plus an optional
' text label placed around it. The original image is kept apart from the rendered image. Scale,
' Bearing and MarkerImage each rebuild the rendered copy through UpdateRenderedImage, which sets
' ImageSize, and ImageSize resizes the marker and recentres its offset. The rendered image is
' either the same object as the source or a bitmap this class owns and disposes when it is
' replaced. OnRender draws the rendered image at the local position, then places the label from
' the text position settings.
Imports System.Drawing.Drawing2D

Imports GMap.NET
Public Class GMapMarkerX
    Inherits GMap.NET.WindowsForms.GMapMarker
    ''' <summary>
    ''' Fraction of the source size applied on both axes, equal to Scale / 18; it stays (1, 1), full
    ''' size, until Scale receives a new value.
    ''' </summary>
    Private scaleFactor As PointF = New PointF(1, 1)
    Private textValue As String
    Private textFont As Font = SystemFonts.DefaultFont
    Private textBrush As Brush
    ''' <summary>
    ''' Built the first time the getter runs and then cached, so later Position changes made
    ''' elsewhere do not show in it.
    ''' </summary>
    Private geoPosition As GeoPoint
    Private imageSizeValue As SizeF
    Private disposedValue As Boolean = False
    ' Image Scale Factor (1 to 18)
    Private scaleValue As Single
    ' Image used for the marker display
    Private renderedImage As Image
    ''' <summary>
    ''' The image as supplied; every re-render starts from it, so scaling and rotation never
    ''' compound.
    ''' </summary>
    Private sourceImage As Image
    ''' <summary>
    ''' Kept between 0 and 359 degrees once set through Bearing.
    ''' </summary>
    Private bearingValue As Double
    Private syncObject As Object = New Object()
    Private drawTextRect As Boolean
    Private drawTextBack As Boolean
    Private backColorValue As Color
    Private textOffsetValue As Point
    Private horizontalPosition As HorizontalOffset
    Private verticalPosition As VerticalOffset
    Private renderSync As Object = New Object()

    Public Sub New(Pos As GMap.NET.PointLatLng, b As System.Drawing.Image, scale As Single, bearing As Double)
        Me.New(Pos, b, scale)
        ' The delegated constructor has already stored the image, so this assignment can rotate it
        ' straight away.
        Me.Bearing = bearing
    End Sub


    ''' <summary>
    ''' Both image fields must be set before Scale, because the Scale setter re-renders from
    ''' sourceImage; with no image, scale and size are left at their defaults.
    ''' </summary>
    Public Sub New(pos As GMap.NET.PointLatLng, img As System.Drawing.Image, scale As Single)
        MyBase.New(pos)
        If (img IsNot Nothing) Then
            sourceImage = img
            renderedImage = img
            Me.Scale = scale

            ' Example: a 64 x 48 image at scale 9 gives factor 0.5 and a 32 x 24 size; a scale of
            ' 0 is ignored by the setter, so the full 64 x 48 is kept.
            ImageSize = New SizeF(img.Size.Width * scaleFactor.X, img.Size.Height * scaleFactor.Y)
            MyBase.Offset = New Point(-Math.Round(MyBase.Size.Width / 2, 0), -Math.Round(MyBase.Size.Height / 2, 0))

        End If

    End Sub


    ''' <summary>
    ''' marker text
    ''' </summary>
    Public Property Text As String
        Get
            Return textValue
        End Get
        Set(value As String)
            textValue = value
        End Set
    End Property


    ''' <summary>
    ''' marker text font
    ''' </summary>
    Public Property Font As Font
        Get
            Return textFont
        End Get
        Set(value As Font)
            textFont = value
        End Set
    End Property


    ''' <summary>
    ''' marker text brush
    ''' </summary>
    Public Property Brush As Brush
        Get
            Return textBrush
        End Get
        Set(value As Brush)
            textBrush = value
        End Set
    End Property

    ''' <summary>
    ''' Pos (for databinding)
    ''' </summary>
    Public Property Pos As GeoPoint
        Get
            If geoPosition Is Nothing Then geoPosition = New GeoPoint(Position.Lat, Position.Lng)
            Return geoPosition
        End Get
        Set(value As GeoPoint)
            geoPosition = value
            ' The stored GeoPoint is always replaced, but Position only moves for a non-empty
            ' point.
            If value IsNot Nothing AndAlso Not value.IsEmpty Then
                Position = New PointLatLng(value.Latitude.Value, value.Longitude.Value)
            End If

        End Set
    End Property

    ''' <summary>
    ''' Size of the image
    ''' </summary>
    Public Property ImageSize As SizeF
        Get
            Return imageSizeValue
        End Get
        Set(value As SizeF)
            imageSizeValue = value
            ' Size holds whole pixels, so the fractional size is converted; the offset then shifts
            ' the drawing by half of it so the image is centred on the position, e.g. 32 x 24
            ' gives (-16, -12).
            Size = New Size(imageSizeValue.Width, imageSizeValue.Height)
            MyBase.Offset = New Point(-Math.Round(MyBase.Size.Width / 2, 0), -Math.Round(MyBase.Size.Height / 2, 0))
        End Set
    End Property

    Public Overrides Sub Dispose()
        If (Not disposedValue) Then
            disposedValue = True
            ' MarkerImage is the source image here; assigning Nothing afterwards goes through the
            ' MarkerImage setter, which also disposes a separate rendered copy.
            If (MarkerImage IsNot Nothing) Then
                MarkerImage.Dispose()
                MarkerImage = Nothing
            End If

            MyBase.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Marker Scale Factor (1 to 18, 18 = full image size)
    ''' </summary>
    Public Property Scale As Single
        Get
            Return scaleValue
        End Get
        Set(value As Single)
            ' A value equal to the stored one is ignored, including 0 on a new marker, which keeps
            ' full size; otherwise it is clamped to 1..18 and turned into a factor, e.g. 9 gives
            ' 0.5 and 25 is clamped to 18, giving 1.
            If Not (scaleValue.Equals(value)) Then
                If value < 1 Then value = 1
                If value > 18 Then value = 18
                scaleValue = value
                scaleFactor = New PointF(value / 18, value / 18)
                UpdateRenderedImage()
            End If


        End Set
    End Property

    Public Delegate Sub RefreshMapCallback()
    ''' <summary>
    ''' marker image
    ''' </summary>
    Public Property MarkerImage As Image
        Get
            Return sourceImage
        End Get
        Set(value As Image)
            If Not (Object.ReferenceEquals(sourceImage, value)) Then
                ' Only a derived bitmap is disposed; when the rendered image is the source itself,
                ' it belongs to the caller.
                If renderedImage IsNot Nothing AndAlso Not (Object.ReferenceEquals(sourceImage, renderedImage)) Then
                    renderedImage.Dispose()
                End If
                sourceImage = value
                ' Also set the displayed image to the same
                renderedImage = value

                If Not (sourceImage Is Nothing) Then
                    ' ImageSize first takes the unscaled source size; the re-render below replaces
                    ' it with the scaled size.
                    ImageSize = sourceImage.Size
                    If (Bearing <> 0 OrElse scaleFactor.X <> 1 OrElse scaleFactor.Y <> 1) Then
                        UpdateRenderedImage()
                    End If

                    ' The map control recomputes the marker's screen position because size and
                    ' offset may have changed.
                    If (Overlay IsNot Nothing) Then
                        If (Overlay.Control IsNot Nothing) Then
                            Overlay.Control.UpdateMarkerLocalPosition(Me)
                        End If

                    End If

                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Icon bearing (clockwise, in degrees)
    ''' </summary>
    Public Property Bearing As Double
        Get
            Return bearingValue
        End Get
        Set(value As Double)
            If Not (bearingValue.Equals(value)) Then
                ' One step of this formula maps anything from -360 up to below 720 into range,
                ' e.g. -90 becomes 270 and 450 becomes 90.
                If (value >= 360 OrElse value < 0) Then
                    ' Make sure Bearing stays between 0...359 degrees
                    value = (value + 360) Mod 360
                End If
                bearingValue = value
                ' A zero bearing still re-renders when a derived copy exists, so turning back to 0
                ' redraws it unrotated; with the plain source showing, nothing needs redrawing.
                If (bearingValue <> 0 OrElse Not Object.ReferenceEquals(sourceImage, renderedImage)) Then
                    UpdateRenderedImage()
                End If

            End If
        End Set
    End Property

    ''' <summary>
    ''' Makes a bitmap of source size times scaleFactor, rotates the drawing about its centre by the
    ''' bearing, and stretches the whole source into it. The canvas is not enlarged, so rotated
    ''' corners fall outside it. Exceptions are swallowed; one raised before the old image is
    ''' replaced, such as from a missing source, leaves the marker unchanged.
    ''' </summary>
    Private Sub UpdateRenderedImage()
        Try
            Dim width As Integer = sourceImage.Width * scaleFactor.X
            Dim height As Integer = sourceImage.Height * scaleFactor.Y

            Dim newImage As New Bitmap(width, height)
            ' The old rendered image is disposed only when it is a derived copy, never the
            ' caller's source.
            If Not (Object.ReferenceEquals(sourceImage, renderedImage)) Then
                renderedImage.Dispose()
            End If

            renderedImage = newImage
            Using gr As Graphics = Graphics.FromImage(renderedImage)
                ' Translate, rotate, translate back composes a rotation about the bitmap centre
                ' instead of its top-left corner.
                gr.TranslateTransform(width / 2, height / 2)
                gr.RotateTransform(bearingValue)
                gr.TranslateTransform(-width / 2, -height / 2)
                gr.DrawImage(sourceImage, 0, 0, renderedImage.Width + 1, renderedImage.Height + 1)
            End Using
            ' The new bitmap's size feeds ImageSize, which resizes and recentres the marker.
            ImageSize = renderedImage.Size
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Draws a TextRectangle around the text
    ''' </summary>
    Public Property DrawTextRectangle As Boolean
        Get
            Return drawTextRect
        End Get
        Set(value As Boolean)
            drawTextRect = value
        End Set
    End Property
    ''' <summary>
    ''' Fill the Text Rectangle with the BackColor
    ''' </summary>
    Public Property DrawTextBackground As Boolean
        Get
            Return drawTextBack
        End Get
        Set(value As Boolean)
            drawTextBack = value
        End Set
    End Property

    ''' <summary>
    ''' Text Rectangle Background
    ''' </summary>
    Public Property BackColor As Color
        Get
            Return backColorValue
        End Get
        Set(value As Color)
            backColorValue = value
        End Set
    End Property

    ''' <summary>
    ''' extra Offset for the Text
    ''' </summary>
    Public Property TextOffset As Point
        Get
            Return textOffsetValue
        End Get
        Set(value As Point)
            textOffsetValue = value
        End Set
    End Property

    ''' <summary>
    ''' Horizontal Text Position
    ''' </summary>
    Public Property HorizontalTextPosition As HorizontalOffset
        Get
            Return horizontalPosition
        End Get
        Set(value As HorizontalOffset)
            horizontalPosition = value
        End Set
    End Property

    ''' <summary>
    ''' Vertical Text Position
    ''' </summary>
    Public Property VerticalTextPosition As VerticalOffset
        Get
            Return verticalPosition
        End Get
        Set(value As VerticalOffset)
            verticalPosition = value
        End Set
    End Property

    ''' <summary>
    ''' Draws the rendered image over the marker's local rectangle; when Text is not empty, it
    ''' measures the text, positions a box relative to the marker's top-left point, and draws the
    ''' optional outline, the optional fill and the text. Any exception skips the rest of this
    ''' marker's drawing for the frame.
    ''' </summary>
    Public Overrides Sub OnRender(g As System.Drawing.Graphics)
        Try
            Dim center As New Point(Overlay.Control.Width / 2, Overlay.Control.Height / 2)
            Dim markerPoint As Point = New Point(LocalPosition.X, LocalPosition.Y)

            g.DrawImage(renderedImage, markerPoint.X, markerPoint.Y, Size.Width, Size.Height)

            If Not String.IsNullOrEmpty(Me.Text) Then
                Dim format As New StringFormat()
                Dim textPoint As New Point(markerPoint.X, markerPoint.Y)
                Dim textSize As System.Drawing.Size = System.Windows.Forms.TextRenderer.MeasureText(g, Text, Font, New Size(30, 12))

                ' The label box is placed left of, centred on or right of the point, and the
                ' text starts inside it.
                Select Case HorizontalTextPosition
                    ' Example: text measuring 40 x 14 under Left moves the box start 44 pixels
                    ' left, so its right edge meets the marker point; Center moves it 22 pixels;
                    ' Right leaves it at the point.
                    Case HorizontalOffset.Left
                        format.Alignment = StringAlignment.Near
                        textPoint.Offset(-(textSize.Width + 4), 0)
                    Case HorizontalOffset.Center
                        format.Alignment = StringAlignment.Near
                        textPoint.Offset(-(textSize.Width + 4) / 2, 0)
                    Case HorizontalOffset.Right
                        format.Alignment = StringAlignment.Near
                    ' Without a listed position, TextOffset.X is used, or half the source width
                    ' when TextOffset is (0, 0).
                    Case Else
                        format.Alignment = StringAlignment.Near
                        If TextOffset.IsEmpty Then
                            textPoint.Offset(sourceImage.Size.Width / 2, 0)
                        Else
                            textPoint.Offset(TextOffset.X, 0)
                        End If

                End Select

                ' Above leaves a 2-pixel gap over the point, Center aligns the text's middle with
                ' the rendered image's middle, and Below starts 2 pixels under the image.
                Select Case VerticalTextPosition
                    Case VerticalOffset.Above
                        textPoint.Offset(0, -textSize.Height - 2)
                    Case VerticalOffset.Center
                        textPoint.Offset(0, (-textSize.Height / 2) + (renderedImage.Height / 2))
                    Case VerticalOffset.Below
                        textPoint.Offset(0, renderedImage.Height + 2)
                    Case Else
                        ' As in the horizontal case, an empty TextOffset falls back to half the
                        ' source height.
                        If TextOffset.IsEmpty Then
                            textPoint.Offset(0, sourceImage.Size.Height / 2)
                        Else
                            textPoint.Offset(0, TextOffset.Y)
                        End If

                End Select

                ' The box grows by 4 pixels each way and the text is drawn 2 pixels in from its
                ' corner, giving an even margin.
                textSize.Width = textSize.Width + 4
                textSize.Height = textSize.Height + 4

                Dim textRect As New Rectangle(textPoint, textSize)

                If DrawTextRectangle Then
                    ' The outline takes its colour from the text brush.
                    Dim rectPen As New Pen(Brush)
                    rectPen.Width = 2

                    g.DrawRectangle(rectPen, textRect)

                    rectPen.Dispose()
                End If

                ' The fill is painted after the outline, so it covers the inner half of the
                ' 2-pixel line.
                If DrawTextBackground Then
                    Dim backBrush As New SolidBrush(Me.BackColor)
                    g.FillRectangle(backBrush, textRect)
                    backBrush.Dispose()
                End If

                g.DrawString(Text, Font, Brush, textRect.X + 2, textRect.Y + 2, format)
                format.Dispose()
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
