<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWptOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnShowOnMap = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.btnWaypointInfo = New System.Windows.Forms.Button()
        Me.btnRemoveAirway = New System.Windows.Forms.Button()
        Me.btnLoadAirway = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnInsertAfter = New System.Windows.Forms.Button()
        Me.btnInsertBefore = New System.Windows.Forms.Button()
        Me.dispActiveWpt = New P2A2021.Display2Column()
        Me.bsSelectedNavFix = New System.Windows.Forms.BindingSource(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.bsSelectedNavFix, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnShowOnMap, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancel, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.Button7, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.btnWaypointInfo, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.btnRemoveAirway, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.btnLoadAirway, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.btnRemove, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.btnInsertAfter, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnInsertBefore, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 41)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 9
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(373, 617)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'btnShowOnMap
        '
        Me.btnShowOnMap.BackColor = System.Drawing.Color.Black
        Me.btnShowOnMap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnShowOnMap.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShowOnMap.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShowOnMap.Location = New System.Drawing.Point(3, 3)
        Me.btnShowOnMap.Name = "btnShowOnMap"
        Me.btnShowOnMap.Size = New System.Drawing.Size(367, 62)
        Me.btnShowOnMap.TabIndex = 3
        Me.btnShowOnMap.Text = "Show on Map"
        Me.btnShowOnMap.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Black
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(3, 547)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(367, 67)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.Black
        Me.Button7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.Location = New System.Drawing.Point(3, 479)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(367, 62)
        Me.Button7.TabIndex = 6
        Me.Button7.Text = "Remove Cluster"
        Me.Button7.UseVisualStyleBackColor = False
        Me.Button7.Visible = False
        '
        'btnWaypointInfo
        '
        Me.btnWaypointInfo.BackColor = System.Drawing.Color.Black
        Me.btnWaypointInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnWaypointInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnWaypointInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWaypointInfo.Location = New System.Drawing.Point(3, 411)
        Me.btnWaypointInfo.Name = "btnWaypointInfo"
        Me.btnWaypointInfo.Size = New System.Drawing.Size(367, 62)
        Me.btnWaypointInfo.TabIndex = 5
        Me.btnWaypointInfo.Text = "Waypoint Information"
        Me.btnWaypointInfo.UseVisualStyleBackColor = False
        Me.btnWaypointInfo.Visible = False
        '
        'btnRemoveAirway
        '
        Me.btnRemoveAirway.BackColor = System.Drawing.Color.Black
        Me.btnRemoveAirway.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnRemoveAirway.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemoveAirway.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveAirway.Location = New System.Drawing.Point(3, 343)
        Me.btnRemoveAirway.Name = "btnRemoveAirway"
        Me.btnRemoveAirway.Size = New System.Drawing.Size(367, 62)
        Me.btnRemoveAirway.TabIndex = 4
        Me.btnRemoveAirway.Text = "Remove Airway"
        Me.btnRemoveAirway.UseVisualStyleBackColor = False
        '
        'btnLoadAirway
        '
        Me.btnLoadAirway.BackColor = System.Drawing.Color.Black
        Me.btnLoadAirway.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnLoadAirway.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoadAirway.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLoadAirway.Location = New System.Drawing.Point(3, 275)
        Me.btnLoadAirway.Name = "btnLoadAirway"
        Me.btnLoadAirway.Size = New System.Drawing.Size(367, 62)
        Me.btnLoadAirway.TabIndex = 3
        Me.btnLoadAirway.Text = "Load Airway"
        Me.btnLoadAirway.UseVisualStyleBackColor = False
        '
        'btnRemove
        '
        Me.btnRemove.BackColor = System.Drawing.Color.Black
        Me.btnRemove.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemove.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemove.Location = New System.Drawing.Point(3, 207)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(367, 62)
        Me.btnRemove.TabIndex = 2
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.UseVisualStyleBackColor = False
        '
        'btnInsertAfter
        '
        Me.btnInsertAfter.BackColor = System.Drawing.Color.Black
        Me.btnInsertAfter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnInsertAfter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInsertAfter.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInsertAfter.Location = New System.Drawing.Point(3, 139)
        Me.btnInsertAfter.Name = "btnInsertAfter"
        Me.btnInsertAfter.Size = New System.Drawing.Size(367, 62)
        Me.btnInsertAfter.TabIndex = 1
        Me.btnInsertAfter.Text = "Insert New After"
        Me.btnInsertAfter.UseVisualStyleBackColor = False
        '
        'btnInsertBefore
        '
        Me.btnInsertBefore.BackColor = System.Drawing.Color.Black
        Me.btnInsertBefore.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnInsertBefore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInsertBefore.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInsertBefore.Location = New System.Drawing.Point(3, 71)
        Me.btnInsertBefore.Name = "btnInsertBefore"
        Me.btnInsertBefore.Size = New System.Drawing.Size(367, 62)
        Me.btnInsertBefore.TabIndex = 0
        Me.btnInsertBefore.Text = "Insert New Before"
        Me.btnInsertBefore.UseVisualStyleBackColor = False
        '
        'dispActiveWpt
        '
        Me.dispActiveWpt.Dock = System.Windows.Forms.DockStyle.Top
        Me.dispActiveWpt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispActiveWpt.LeftAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispActiveWpt.LeftFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispActiveWpt.LeftText = "Selected Identifier"
        Me.dispActiveWpt.LeftTextColor = System.Drawing.Color.White
        Me.dispActiveWpt.LeftWidthPercent = 50
        Me.dispActiveWpt.Location = New System.Drawing.Point(0, 0)
        Me.dispActiveWpt.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dispActiveWpt.Name = "dispActiveWpt"
        Me.dispActiveWpt.RightAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispActiveWpt.RightFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispActiveWpt.RightText = "BEGIN"
        Me.dispActiveWpt.RightTextColor = System.Drawing.Color.PowderBlue
        Me.dispActiveWpt.RightWidthPercent = 50
        Me.dispActiveWpt.Size = New System.Drawing.Size(373, 41)
        Me.dispActiveWpt.TabIndex = 4
        '
        'bsSelectedNavFix
        '
        Me.bsSelectedNavFix.DataSource = GetType(P2A2021.NavFix)
        '
        'frmWptOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(373, 658)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.dispActiveWpt)
        Me.ForeColor = System.Drawing.Color.PowderBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MinimumSize = New System.Drawing.Size(375, 660)
        Me.Name = "frmWptOptions"
        Me.Text = "Waypoint Options"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.bsSelectedNavFix, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents btnShowOnMap As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents btnWaypointInfo As Button
    Friend WithEvents btnRemoveAirway As Button
    Friend WithEvents btnLoadAirway As Button
    Friend WithEvents btnRemove As Button
    Friend WithEvents btnInsertAfter As Button
    Friend WithEvents btnInsertBefore As Button
    Friend WithEvents dispActiveWpt As Display2Column
    Friend WithEvents bsSelectedNavFix As BindingSource
End Class
