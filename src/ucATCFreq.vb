' Shows an air traffic controller's name and frequency in two labels and exposes them as read-only
' properties. Clicking the control or either label raises a single Clicked event. Setting ATCCtlr
' makes the controller the data source of bsATCCtlr.
Imports P2A2021
Imports System.ComponentModel

Public Class ucATCFreq

    Public Sub New(Ctlr As ATCController)
        ' This call is required by the designer.
        InitializeComponent()
        ' This must follow InitializeComponent, because the setter uses bsATCCtlr, which is
        ' created there.
        ATCCtlr = Ctlr
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Event Clicked(sender As Object, e As EventArgs)
    <Bindable(True)>
    Public ReadOnly Property CtlrName() As String
        Get
            Return lblName.Text
        End Get
    End Property
    <Bindable(True)>
    Public ReadOnly Property Frequency As Single
        Get
            ' Val reads the leading numeric part of the text, so "118.5" gives 118.5 and
            ' non-numeric text gives 0.
            Return Val(lblFreq.Text)
        End Get
    End Property

    Public Property ATCCtlr() As ATCController
        Get
            Return _ATCCtlr
        End Get
        Set(ByVal value As ATCController)
            _ATCCtlr = value
            bsATCCtlr.DataSource = _ATCCtlr
        End Set
    End Property
    Dim _ATCCtlr As ATCController

    Private Sub labels_Click(sender As Object, e As EventArgs) Handles lblFreq.Click, lblName.Click
        ' Me is passed as sender, so handlers receive the control rather than the label that was
        ' clicked.
        RaiseEvent Clicked(Me, e)
    End Sub

    Private Sub UserControl1_Click(sender As Object, e As EventArgs) Handles Me.Click
        RaiseEvent Clicked(Me, e)
    End Sub
End Class
