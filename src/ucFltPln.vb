Imports System.ComponentModel
Imports System.Threading
Imports P2A2021.MySharedFunctions

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ucFltPln
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base class is still disposed even if disposing the component
        ' list throws.
        Try
            ' The component list is only touched on an explicit Dispose, not from a finalizer,
            ' when the managed objects it holds may already be gone.
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents IdentifierDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ViaDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TrackStringDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TrackDistanceDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TargetSpeedStringDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TrackETEStringDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AltitudeConstraintStringDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TargetAltitudeDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' These dialogs are built once with the control and reused on every open, so values set on
    ''' them stay set between uses unless something resets them.
    ''' </summary>
    Public dlgNumPad1 As New dlgNumPad
    Private dlgAlphaPad As New dlgAlphaPad
    Private SelectSTAR As frmSTARs
    Private SelectAPPR As frmAPPRs
    Private SelectSID As frmSIDs
    'this points to the waypoint associated with the clicked row. Careful - this can be a waypoint control or a navaid from the database and many other things
    Private pContextMenuFPWpt As FPWpt
    ''' <summary>
    ''' This is created once here like the pads above and reused for every waypoint whose options
    ''' are shown.
    ''' </summary>
    Private dlgWaypointOptions As New frmWptOptions

    Private dlgAirwaySelect As New frmAirwaySelect
    'Row colors for user entered flight plan
    Private fpUserColor As DataGridViewCellStyle
    Private fpAirwayColor As DataGridViewCellStyle
    Private fpIFRColor As DataGridViewCellStyle
    Private fpVFRColor As DataGridViewCellStyle



    'this boolean is used to validate that the user entered data using the dlgNumPad
    Dim UserEnteredValue As Boolean
    Dim splitFltPlan As SplitContainer
    'this points to the waypoint last selected using the button
    Dim LastFPWpt As FPWpt
    'this points to the List control object that contains the last FPWpt
    Dim lastObjectWithFPWpt As Object
    Dim lastUCWithFPWpt As ucWaypoint
    Dim lastFltPlnRowIndex As Integer
    'Last selected CONTROL in the Flight Plan
    Dim lastFltPlnGUIObject As Object
    'Last Object that had a FPWpt in the Flight Plan
    Dim lastFltPlnObjectWithFPWpt As FPWpt
    Private SplitFltPlnArea As SplitContainer
    Private splitFltPlnPanel As SplitterPanel
    'Last Object that had a FPWpt in the Flight Plan - this is used by several routines to store the object w/o changing it
    Dim lastFltPlnObjectWithFPWptTemp As FPWpt

    Private pfltplnSidPln As SIDPlan

    'This boolean varible is used in timer programs to alternate changes
    Private LampFlash As Boolean

    Public Sub New()
        InitializeComponent()
        ' Each style sets its selection colors equal to its normal colors, so a selected row keeps
        ' the look of its kind instead of switching to the grid's default highlight.
        fpUserColor = New DataGridViewCellStyle() With {.BackColor = Color.Black, .ForeColor = Color.Gold, .SelectionBackColor = Color.Black, .SelectionForeColor = Color.Gold}
        fpAirwayColor = New DataGridViewCellStyle() With {.BackColor = Color.Black, .ForeColor = Color.Aqua, .SelectionBackColor = Color.Black, .SelectionForeColor = Color.Aqua}
        ' IFR and VFR rows use an aqua background, which sets them apart from the black user and
        ' airway rows. IFR text is black and VFR text is blue.
        fpIFRColor = New DataGridViewCellStyle() With {.BackColor = Color.Aqua, .ForeColor = Color.Black, .SelectionBackColor = Color.Aqua, .SelectionForeColor = Color.Black}
        fpVFRColor = New DataGridViewCellStyle() With {.BackColor = Color.Aqua, .ForeColor = Color.Blue, .SelectionBackColor = Color.Aqua, .SelectionForeColor = Color.Blue}
        ' This runs after InitializeComponent because the grid columns only exist once it has
        ' built them. Marking the first column as holding icons makes the grid draw Icon values
        ' there rather than Image values. The cast throws if a column that is not an image column
        ' ever sits at index 0.
        CType(dgvFltPln.Columns(0), DataGridViewImageColumn).ValuesAreIcons = True
    End Sub

End Class
