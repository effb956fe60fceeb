Imports P2A2021
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmFPLPaste
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFPLPaste))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblSourceSpecificNotes = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbSourceFormat = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.chkHidePilotId = New System.Windows.Forms.CheckBox()
        Me.chkImportProcedures = New System.Windows.Forms.CheckBox()
        Me.chkSimBriefImportCallSign = New System.Windows.Forms.CheckBox()
        Me.btnFPLImport = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnImportSimBriefFltPlan = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtSimBriefId = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPastedInput = New System.Windows.Forms.TextBox()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblSourceSpecificNotes)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.cbSourceFormat)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(508, 193)
        Me.Panel1.TabIndex = 0
        '
        'lblSourceSpecificNotes
        '
        Me.lblSourceSpecificNotes.ForeColor = System.Drawing.Color.White
        Me.lblSourceSpecificNotes.Location = New System.Drawing.Point(154, 39)
        Me.lblSourceSpecificNotes.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSourceSpecificNotes.Name = "lblSourceSpecificNotes"
        Me.lblSourceSpecificNotes.Size = New System.Drawing.Size(305, 151)
        Me.lblSourceSpecificNotes.TabIndex = 23
        Me.lblSourceSpecificNotes.Text = "Label2"
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(129, 193)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select the source of the flight plan to be imported and paste the flight plan (pl" &
    "eases specify if the source has additional requirements):"
        '
        'cbSourceFormat
        '
        Me.cbSourceFormat.BackColor = System.Drawing.Color.Black
        Me.cbSourceFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSourceFormat.ForeColor = System.Drawing.Color.DarkTurquoise
        Me.cbSourceFormat.FormattingEnabled = True
        Me.cbSourceFormat.Items.AddRange(New Object() {"FlightAware", "SimBrief", "FltPlanGo", "RealWorld", "AirwayPackage", "Navigraph"})
        Me.cbSourceFormat.Location = New System.Drawing.Point(263, 10)
        Me.cbSourceFormat.Margin = New System.Windows.Forms.Padding(2)
        Me.cbSourceFormat.Name = "cbSourceFormat"
        Me.cbSourceFormat.Size = New System.Drawing.Size(197, 21)
        Me.cbSourceFormat.TabIndex = 22
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.TableLayoutPanel2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 459)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(508, 53)
        Me.Panel2.TabIndex = 1
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 7
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0207!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 1.815916!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 18.93603!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.95949!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.20368!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 13.04348!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0207!))
        Me.TableLayoutPanel2.Controls.Add(Me.Panel3, 4, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnFPLImport, 6, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnCancel, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnImportSimBriefFltPlan, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel1, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(508, 53)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.chkHidePilotId)
        Me.Panel3.Controls.Add(Me.chkImportProcedures)
        Me.Panel3.Controls.Add(Me.chkSimBriefImportCallSign)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(265, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(96, 47)
        Me.Panel3.TabIndex = 3
        '
        'chkHidePilotId
        '
        Me.chkHidePilotId.AutoSize = True
        Me.chkHidePilotId.ForeColor = System.Drawing.Color.AliceBlue
        Me.chkHidePilotId.Location = New System.Drawing.Point(0, 33)
        Me.chkHidePilotId.Name = "chkHidePilotId"
        Me.chkHidePilotId.Size = New System.Drawing.Size(80, 17)
        Me.chkHidePilotId.TabIndex = 35
        Me.chkHidePilotId.Text = "Hide Pilot Id"
        Me.chkHidePilotId.UseVisualStyleBackColor = True
        '
        'chkImportProcedures
        '
        Me.chkImportProcedures.AutoSize = True
        Me.chkImportProcedures.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkImportProcedures.ForeColor = System.Drawing.Color.AliceBlue
        Me.chkImportProcedures.Location = New System.Drawing.Point(0, 17)
        Me.chkImportProcedures.Name = "chkImportProcedures"
        Me.chkImportProcedures.Size = New System.Drawing.Size(96, 17)
        Me.chkImportProcedures.TabIndex = 26
        Me.chkImportProcedures.Text = "Import Procedures"
        Me.chkImportProcedures.UseVisualStyleBackColor = True
        '
        'chkSimBriefImportCallSign
        '
        Me.chkSimBriefImportCallSign.AutoSize = True
        Me.chkSimBriefImportCallSign.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkSimBriefImportCallSign.ForeColor = System.Drawing.Color.AliceBlue
        Me.chkSimBriefImportCallSign.Location = New System.Drawing.Point(0, 0)
        Me.chkSimBriefImportCallSign.Name = "chkSimBriefImportCallSign"
        Me.chkSimBriefImportCallSign.Size = New System.Drawing.Size(96, 17)
        Me.chkSimBriefImportCallSign.TabIndex = 25
        Me.chkSimBriefImportCallSign.Text = "ImportCallSign"
        Me.chkSimBriefImportCallSign.UseVisualStyleBackColor = True
        '
        'btnFPLImport
        '
        Me.btnFPLImport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnFPLImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFPLImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFPLImport.ForeColor = System.Drawing.Color.White
        Me.btnFPLImport.Image = CType(resources.GetObject("btnFPLImport.Image"), System.Drawing.Image)
        Me.btnFPLImport.Location = New System.Drawing.Point(432, 2)
        Me.btnFPLImport.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFPLImport.Name = "btnFPLImport"
        Me.btnFPLImport.Size = New System.Drawing.Size(74, 49)
        Me.btnFPLImport.TabIndex = 21
        Me.btnFPLImport.Text = "Import"
        Me.btnFPLImport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnFPLImport.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.Location = New System.Drawing.Point(2, 2)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 49)
        Me.btnCancel.TabIndex = 19
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnImportSimBriefFltPlan
        '
        Me.btnImportSimBriefFltPlan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnImportSimBriefFltPlan.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnImportSimBriefFltPlan.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnImportSimBriefFltPlan.ForeColor = System.Drawing.Color.White
        Me.btnImportSimBriefFltPlan.Image = CType(resources.GetObject("btnImportSimBriefFltPlan.Image"), System.Drawing.Image)
        Me.btnImportSimBriefFltPlan.Location = New System.Drawing.Point(183, 2)
        Me.btnImportSimBriefFltPlan.Margin = New System.Windows.Forms.Padding(2)
        Me.btnImportSimBriefFltPlan.Name = "btnImportSimBriefFltPlan"
        Me.btnImportSimBriefFltPlan.Size = New System.Drawing.Size(77, 49)
        Me.btnImportSimBriefFltPlan.TabIndex = 22
        Me.btnImportSimBriefFltPlan.Text = "SimBrief"
        Me.btnImportSimBriefFltPlan.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnImportSimBriefFltPlan.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.txtSimBriefId, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(88, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(90, 47)
        Me.TableLayoutPanel1.TabIndex = 23
        '
        'txtSimBriefId
        '
        Me.txtSimBriefId.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSimBriefId.Location = New System.Drawing.Point(3, 26)
        Me.txtSimBriefId.Name = "txtSimBriefId"
        Me.txtSimBriefId.Size = New System.Drawing.Size(84, 20)
        Me.txtSimBriefId.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.ForeColor = System.Drawing.Color.Aqua
        Me.Label2.Location = New System.Drawing.Point(3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 23)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "SimBrief Id"
        '
        'txtPastedInput
        '
        Me.txtPastedInput.BackColor = System.Drawing.SystemColors.MenuBar
        Me.txtPastedInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPastedInput.Location = New System.Drawing.Point(0, 193)
        Me.txtPastedInput.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPastedInput.Multiline = True
        Me.txtPastedInput.Name = "txtPastedInput"
        Me.txtPastedInput.Size = New System.Drawing.Size(508, 266)
        Me.txtPastedInput.TabIndex = 2
        '
        'frmFPLPaste
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(508, 512)
        Me.Controls.Add(Me.txtPastedInput)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmFPLPaste"
        Me.Text = "Paste a Flight Plan to be imported"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents txtPastedInput As TextBox
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnFPLImport As Button
    Friend WithEvents cbSourceFormat As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents lblSourceSpecificNotes As Label
    Friend WithEvents btnImportSimBriefFltPlan As Button
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents txtSimBriefId As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents chkImportProcedures As CheckBox
    Friend WithEvents chkSimBriefImportCallSign As CheckBox
    Friend WithEvents chkHidePilotId As CheckBox
End Class
