' Declares the controls of an airport information form: a grid of ILS entries bound through a
' binding source, a second binding source for final approaches, and labels in a table layout. It
' also holds fields for map overlays, an airport marker, gate and parking lists, loading flags and
' the current airport ID. Construction builds the controls, and disposal releases the component
' container before the base form.
Imports GMap
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports Equin.ApplicationFramework

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAptInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Container released by Dispose; it can be Nothing, so Dispose checks it first.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgvILSs As System.Windows.Forms.DataGridView
    Friend WithEvents bsFinalApproaches As System.Windows.Forms.BindingSource
    Friend WithEvents bsILSs As System.Windows.Forms.BindingSource
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FrequencyDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BearingDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IdentifierDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' This column shows a checkbox rather than text, despite its name.
    ''' </summary>
    Friend WithEvents LocalizerOnlyDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn

    Dim loadingForm As Boolean
    Dim markerOverlay As GMapOverlay
    Dim groupRunwayOVerlay As GMapOverlay
    Dim allRunwayOverlay As GMapOverlay
    Dim curGates As BindingListView(Of Gate)
    Dim freshLoad As Boolean
    Dim apMarker As GMarkerGoogle
    Dim curPAraking As List(Of ParkingAreaType)
    Dim sCurAirportID As String = ""

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                ' Select Case False takes the branch whose expression is False, and Not disposing
                ' is False only when disposing is True, so this repeats the outer If.
                Select Case False
                    Case Not disposing
                        Select Case False
                            ' The same pattern calls components.Dispose only when components IsNot
                            ' Nothing.
                            Case Not (components IsNot Nothing)
                                components.Dispose()
                        End Select
                End Select
            End If
        Finally
            ' Placed in Finally so the base form is disposed even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
