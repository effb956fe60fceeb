''' <summary>
''' Carries one grid cell's drawing surface, bounds, style and row and column to a drawing handler.
''' The constructor always starts Handled at False, and every field is public so a handler can
''' change it.
''' </summary>
Public Class DGVCellDrawingEventArgs
    Inherits EventArgs
    Public g As System.Drawing.Graphics
    Public DrawingBounds As System.Drawing.RectangleF
    Public CellStyle As System.Windows.Forms.DataGridViewCellStyle
    Public row, column As Integer
    Public Handled As Boolean
    Public Sub New(ByVal g As System.Drawing.Graphics, _
    ByVal bounds As System.Drawing.RectangleF, _
    ByVal style As System.Windows.Forms.DataGridViewCellStyle, _
    ByVal row As Integer, _
    ByVal column As Integer)

        Me.g = g
        Me.DrawingBounds = bounds
        Me.CellStyle = style
        Me.row = row
        Me.column = column
        Me.Handled = False
    End Sub

End Class
