' Declares the controls of a Windows Forms dialog for choosing flight-plan export targets: a check
' box per output format, a base file name box, an overwrite option, and for several formats a
' group holding a path label and a button. The constructor runs InitializeComponent, and Dispose
' releases the component container before handing off to the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmFPExport
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkTFDiExport As System.Windows.Forms.CheckBox
    Friend WithEvents chkTextLineExport As System.Windows.Forms.CheckBox
    Friend WithEvents chkxFMCExport As System.Windows.Forms.CheckBox
    Friend WithEvents chkUFMCExport As System.Windows.Forms.CheckBox
    Friend WithEvents chkAerosoftExport As System.Windows.Forms.CheckBox
    Friend WithEvents chkOverwriteExistingFiles As System.Windows.Forms.CheckBox
    Friend WithEvents txtBaseFileName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

    ''' <summary>
    ''' Each of these groups follows the same pattern: a group box holding a label for a folder
    ''' path, a button beside it, and the check box that enables that format.
    ''' </summary>
    Friend WithEvents GroupBox10 As GroupBox
    Friend WithEvents lblPMDGFltPlanPath As Label
    Friend WithEvents btnPMDGFltPlanPath As Button
    Friend WithEvents chkPMDGExport As CheckBox

    Friend WithEvents GroupBox11 As GroupBox
    Friend WithEvents lblFFA320FltPlanPath As Label
    Friend WithEvents btnFFA3320FltPlanPath As Button
    Friend WithEvents chkFFA320Export As CheckBox
    Friend WithEvents GroupBox12 As GroupBox
    Friend WithEvents lblFS9FltPlanPath As Label
    Friend WithEvents btnFS9FLtPlanPath As Button
    Friend WithEvents chkFS9Export As CheckBox
    Friend WithEvents GroupBox13 As GroupBox
    Friend WithEvents lblFFA320NAVFltPlanPath As Label
    Friend WithEvents btnFFA3320NAVFltPlanPath As Button
    Friend WithEvents chkFFA320NavExport As CheckBox

    Friend WithEvents GroupBox14 As GroupBox
    Friend WithEvents lblFlt1FltPlanPath As Label
    Friend WithEvents btnFlt1FltPlanPath As Button
    Friend WithEvents chkFlt1Export As CheckBox
    Friend WithEvents GroupBox15 As GroupBox
    Friend WithEvents lbliFlyRoutePath As Label
    Friend WithEvents btniFlyRoutePath As Button
    Friend WithEvents chkiFlyRoute As CheckBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents chkExportSIDSTARAppr As CheckBox
    Friend WithEvents chkGTNExcludeLatLon As CheckBox
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents Panel1 As Panel

    ''' <summary>
    ''' Flight plan held by the form; nothing shown here assigns or reads it.
    ''' </summary>
    Private m_fltplan As FltPlan

    ''' <summary>
    ''' InitializeComponent must run first, since every WithEvents control field is Nothing until it
    ''' is assigned.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                ' Stays Nothing when the form has no designer-managed components, so the check
                ' avoids a null call.
                If (components IsNot Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            ' Inside Finally so the base form is disposed even if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
