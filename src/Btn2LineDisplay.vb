Imports System.ComponentModel

''' <summary>
''' A two-line display button: a caption (TopText) above a value (BotText), each in its own row of
''' a table that fills the control. Clicks on either line surface as this control's own Click and
''' DoubleClick; a click on the bottom line also raises BottomClick. ToolTipHint is shown as the
''' tool tip of both lines.
''' </summary>
<DefaultEvent("Click")>
Public Class Btn2LineDisplay
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Event BottomClick(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Can be called from any thread. Off the UI thread it re-enters itself through Invoke, which
    ''' waits until the label's thread has set the text.
    ''' </summary>
    Private Sub SetText(ByVal Lbl As Label, ByVal txt As String)
        If Lbl.InvokeRequired Then
            Dim d As New Btn2LineDisplaySetTextCallback(AddressOf SetText)
            Lbl.Invoke(d, New Object() {Lbl, txt})
        Else
            Lbl.Text = txt
        End If
    End Sub

    Private Delegate Sub Btn2LineDisplaySetTextCallback(ByVal Lbl As Label, ByVal txt As String)

    ''' <summary>
    ''' Height of the top line as a percentage of the control's height.
    ''' </summary>
    Public Property TopHeightPercent() As Integer
        Get
            Return CType(TableLayout.RowStyles(0).Height, Integer)
        End Get
        Set(ByVal value As Integer)
            TableLayout.RowStyles(0).Height = CType(value, Single)
        End Set
    End Property

    ''' <summary>
    ''' Height of the bottom line as a percentage of the control's height.
    ''' </summary>
    Public Property BotHeightPercent() As Integer
        Get
            Return CType(TableLayout.RowStyles(1).Height, Integer)
        End Get
        Set(ByVal value As Integer)
            TableLayout.RowStyles(1).Height = CType(value, Single)
        End Set
    End Property

    Public Property TopAlign() As ContentAlignment
        Get
            Return Label1.TextAlign
        End Get
        Set(ByVal value As ContentAlignment)
            Label1.TextAlign = value
            Me.Invalidate()
        End Set
    End Property

    Public Property TopFont() As Font
        Get
            Return Label1.Font
        End Get
        Set(ByVal value As Font)
            Label1.Font = value
            Me.Invalidate()
        End Set
    End Property

    <Bindable(True)>
    Public Property TopText() As String
        Get
            Return Label1.Text
        End Get
        Set(ByVal value As String)
            ' Unchanged text is skipped, so repeated updates cost no Invoke or repaint.
            If Label1.Text <> value Then
                SetText(Label1, value)
                Me.Invalidate()
            End If
        End Set
    End Property

    Public Property TopTextColor() As Color
        Get
            Return Label1.ForeColor
        End Get
        Set(ByVal value As Color)
            Label1.ForeColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Property BotAlign() As ContentAlignment
        Get
            Return Label2.TextAlign
        End Get
        Set(ByVal value As ContentAlignment)
            Label2.TextAlign = value
            Me.Invalidate()
        End Set
    End Property

    Public Property BotFont() As Font
        Get
            Return Label2.Font
        End Get
        Set(ByVal value As Font)
            Label2.Font = value
            Me.Invalidate()
        End Set
    End Property

    <Bindable(True)>
    Public Property BotText() As String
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

    Public Property BotTextColor() As Color
        Get
            Return Label2.ForeColor
        End Get
        Set(ByVal value As Color)
            Label2.ForeColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Tool tip text of the whole button (both lines). An empty text shows no tool tip.
    ''' </summary>
    <Bindable(True)>
    Public Property ToolTipHint() As String
        Get
            Return _ToolTipHint
        End Get
        Set(ByVal value As String)
            _ToolTipHint = value
            ToolTip1.SetToolTip(Label1, value)
            ToolTip1.SetToolTip(Label2, value)
            ToolTip1.SetToolTip(Me, value)
        End Set
    End Property
    Private _ToolTipHint As String = ""

    ''' <summary>
    ''' Both labels are docked to fill their rows and cover the whole control, so without
    ''' forwarding its Click would never fire.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        MyBase.OnClick(e)
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        MyBase.OnClick(e)
        RaiseEvent BottomClick(Me, e)
    End Sub

    Private Sub Label1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.DoubleClick
        MyBase.OnDoubleClick(e)
    End Sub

    Private Sub Label2_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.DoubleClick
        MyBase.OnDoubleClick(e)
    End Sub
End Class
