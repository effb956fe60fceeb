' A user control that shows a title and a frequency through the top and bottom parts of btnCom,
' with a name label (lblFreqName) beside them in layoutCom1. Its properties pass colour, font,
' alignment, height and text through to those child controls, so a form or data binding sets them
' on one object. Every text setter goes through txtByInstance so that a write from another thread
' runs on the UI thread. Clicks and double-clicks on btnCom and lblFreqName are raised again as
' this control's own events.
Imports System.ComponentModel

Public Class ucRadioFreqDisplay
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property ForecolorTitle As Color
        Get
            Return Me.btnCom.TopTextColor
        End Get
        Set(value As Color)
            Me.btnCom.TopTextColor = value
        End Set
    End Property

    Public Property FontTitle As Font
        Get
            Return Me.btnCom.TopFont
        End Get
        Set(value As Font)
            Me.btnCom.TopFont = value
        End Set
    End Property


    Public Property HeightPercentTitle As Integer
        Get
            Dim Lg1 As Single = layoutCom1.RowStyles(0).Height
            ' Turns btnCom's top share into a share of the whole layout by scaling it with row 0's
            ' height, e.g. 60 / 100 * 50 = 30; the result is rounded to Integer.
            Return Lg1 / 100 * btnCom.TopHeightPercent
        End Get
        Set(value As Integer)
            Dim Lg1 As Single = (layoutCom1.RowStyles(0).Height / 100)
            ' Inverse of the getter: 30 / (60 / 100) = 50 is stored in btnCom, so the same value
            ' reads back as 30.
            btnCom.TopHeightPercent = value / Lg1
        End Set
    End Property

    Public Property TextAlignTitle As ContentAlignment
        Get
            Return btnCom.TopAlign
        End Get
        Set(value As ContentAlignment)
            btnCom.TopAlign = value
        End Set
    End Property


    ''' <summary>
    ''' If the label belongs to another thread, this re-invokes itself through txtDelegate; the
    ''' second call runs on the label's thread and takes the Else branch. Invoke blocks the caller
    ''' until the text is set.
    ''' </summary>
    Private Sub txtByInstance(ByVal TxtBox As Label, ByVal txt As String)

        'This is a safe call
        If TxtBox.InvokeRequired Then

            'This is a delegate method that could raise the exception
            'so we need to use Invoke not BeginInvoke
            TxtBox.Invoke(New txtDelegate(AddressOf txtByInstance), New Object() {TxtBox, txt})
        Else

            TxtBox.Text = txt

        End If
    End Sub
    <Bindable(True)>
    Public Property TextTitle As String
        Get
            Return btnCom.TopText
        End Get
        Set(value As String)
            ' Writes the label inside btnCom, not TopText, so that the write can be marshalled
            ' through txtByInstance.
            Call txtByInstance(btnCom.Label1, value)
        End Set
    End Property


    Public Property ForecolorFreq As Color
        Get
            Return Me.btnCom.BotTextColor
        End Get
        Set(value As Color)
            Me.btnCom.BotTextColor = value
        End Set
    End Property

    Public Property FontFreq As Font
        Get
            Return Me.btnCom.BotFont
        End Get
        Set(value As Font)
            Me.btnCom.BotFont = value
        End Set
    End Property


    Public Property HeightPercentFreq As Integer
        Get
            Dim Lg1 As Single = layoutCom1.RowStyles(0).Height
            ' Same row 0 scaling as HeightPercentTitle, applied to the bottom share.
            Return Lg1 / 100 * btnCom.BotHeightPercent
        End Get
        Set(value As Integer)
            Dim Lg1 As Single = (layoutCom1.RowStyles(0).Height / 100)
            btnCom.BotHeightPercent = value / Lg1
        End Set
    End Property

    Public Property TextAlignFreq As ContentAlignment
        Get
            Return btnCom.BotAlign
        End Get
        Set(value As ContentAlignment)
            btnCom.BotAlign = value
        End Set
    End Property


    <Bindable(True)>
    Public Property TextFreq As String
        Get
            Return btnCom.BotText
        End Get
        Set(value As String)
            Call txtByInstance(btnCom.Label2, value)
        End Set
    End Property


    Public Property ForecolorFreqName As Color
        Get
            Return Me.lblFreqName.ForeColor
        End Get
        Set(value As Color)
            Me.lblFreqName.ForeColor = value
        End Set
    End Property

    Public Property FontFreqName As Font
        Get
            Return Me.lblFreqName.Font
        End Get
        Set(value As Font)
            Me.lblFreqName.Font = value
        End Set
    End Property

    Public Property HeightPercentFreqName As Integer
        Get
            Return layoutCom1.RowStyles(1).Height
        End Get
        Set(value As Integer)
            ' Row 1's height is stored as given, with no scaling through btnCom.
            layoutCom1.RowStyles(1).Height = value
        End Set
    End Property

    Public Property TextAlignFreqName As ContentAlignment
        Get
            Return lblFreqName.TextAlign
        End Get
        Set(value As ContentAlignment)
            lblFreqName.TextAlign = value
        End Set
    End Property


    <Bindable(True)>
    Public Property TextFreqName As String
        Get
            Return lblFreqName.Text
        End Get
        Set(value As String)
            Call txtByInstance(lblFreqName, value)
        End Set
    End Property


    Private Sub btnCom1_Click(sender As Object, e As EventArgs) Handles btnCom.Click
        ' Re-raises the child's click as this control's Click, passing on the child's event
        ' arguments.
        MyBase.OnClick(e)
    End Sub

    Private Sub lblComName_Click(sender As Object, e As EventArgs) Handles lblFreqName.Click
        MyBase.OnClick(e)
    End Sub
    Private Sub lblComName_2click(sender As Object, e As EventArgs) Handles lblFreqName.DoubleClick
        MyBase.OnDoubleClick(e)
    End Sub

    Private Sub btnCom1_DblClick(sender As Object, e As EventArgs) Handles btnCom.DoubleClick
        MyBase.OnDoubleClick(e)
    End Sub

    ''' <summary>
    ''' Matches txtByInstance's signature so that Invoke can call it.
    ''' </summary>
    Private Delegate Sub txtDelegate(ByVal TxtBox As Label, ByVal txt As String)

End Class
