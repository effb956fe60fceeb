''' <summary>
''' Shows two labels side by side in a two-column table layout and exposes each label's text, font,
''' color and alignment as Left (Label1) and Right (Label2) properties. Each width property sets
''' both column widths together so that they total 100. The text setters go through SetText, which
''' moves the assignment onto the label's UI thread, so text can be set from a worker thread. Clicks
''' and double-clicks on either label are raised again as the control's own events.
''' </summary>
Public Class Display2Column
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Invoke runs the callback on the label's creating thread, where InvokeRequired is false, so
    ''' that second pass takes the Else branch and assigns; Invoke blocks the caller until it
    ''' finishes.
    ''' </summary>
    Private Sub SetText(ByVal Lbl As Label, ByVal txt As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Lbl.InvokeRequired Then
            Dim d As New Display2ColumnSetTextCallback(AddressOf SetText)
            Lbl.Invoke(d, New Object() {Lbl, txt})
        Else
            Lbl.Text = txt
        End If
    End Sub

    Private Delegate Sub Display2ColumnSetTextCallback(ByVal Lbl As Label, ByVal txt As String)

    Public Property LeftWidthPercent() As Integer
        Get
            ' The Single width is rounded to the nearest integer, so 33.6 reads back as 34.
            Return CType(TableLayout.ColumnStyles(0).Width, Integer)
        End Get
        Set(ByVal value As Integer)
            ' Setting 30 makes the left column 30 and the right column 70, so the pair always
            ' totals 100.
            TableLayout.ColumnStyles(0).Width = CType(value, Single)
            TableLayout.ColumnStyles(1).Width = CType(100 - value, Single)
        End Set
    End Property
    Public Property LeftAlign() As ContentAlignment
        Get
            Return Label1.TextAlign
        End Get
        Set(ByVal value As ContentAlignment)
            ' This setter assigns the label directly instead of going through SetText, so it runs
            ' on the caller's thread.
            Label1.TextAlign = value
            Me.Invalidate()
        End Set
    End Property

    Public Property LeftFont() As Font
        Get
            Return Label1.Font
        End Get
        Set(ByVal value As Font)
            Label1.Font = value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Bindable(True)>
    Public Property LeftText() As String
        Get
            Return Label1.Text
        End Get
        Set(ByVal value As String)
            ' Skipping unchanged text avoids an unneeded Invoke and repaint.
            If Label1.Text <> value Then
                SetText(Label1, value)
                Me.Invalidate()
            End If
        End Set
    End Property

    Public Property LeftTextColor() As Color
        Get
            Return Label1.ForeColor
        End Get
        Set(ByVal value As Color)
            Label1.ForeColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Property RightWidthPercent() As Integer
        Get
            Return CType(TableLayout.ColumnStyles(1).Width, Integer)
        End Get
        Set(ByVal value As Integer)
            ' This mirrors LeftWidthPercent: setting 70 leaves the left column at 30.
            TableLayout.ColumnStyles(1).Width = CType(value, Single)
            TableLayout.ColumnStyles(0).Width = CType(100 - value, Single)
        End Set
    End Property
    Public Property RightAlign() As ContentAlignment
        Get
            Return Label2.TextAlign
        End Get
        Set(ByVal value As ContentAlignment)
            Label2.TextAlign = value
            Me.Invalidate()
        End Set
    End Property

    Public Property RightFont() As Font
        Get
            Return Label2.Font
        End Get
        Set(ByVal value As Font)
            Label2.Font = value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Bindable(True)>
    Public Property RightText() As String
        Get
            Return Label2.Text
        End Get
        Set(ByVal value As String)
            If Label2.Text <> value Then
                SetText(Label2, value)
                Me.Invalidate()
            End If
        End Set
    End Property

    Public Property RightTextColor() As Color
        Get
            Return Label2.ForeColor
        End Get
        Set(ByVal value As Color)
            Label2.ForeColor = value
            Me.Invalidate()
        End Set
    End Property

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        ' Raises the control's own Click, so handlers attached to this control also fire when the
        ' label covering that area takes the mouse input.
        MyBase.OnClick(e)
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        MyBase.OnClick(e)
    End Sub

    Private Sub Label1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.DoubleClick
        MyBase.OnDoubleClick(e)
    End Sub

    Private Sub Label2_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.DoubleClick
        MyBase.OnDoubleClick(e)
    End Sub
End Class
