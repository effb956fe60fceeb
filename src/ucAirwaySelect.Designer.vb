Partial Class ucAirwaySelect
    Inherits RndUserControl

    Friend WithEvents PanelBtm As Panel
    Friend WithEvents Display2Column2 As Display2Column
    Friend WithEvents listToWaypoints As ListBox
    Friend WithEvents listAirways As ListBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents btnUnload As Button
    Friend WithEvents btnLoad As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents dispFromWpt As Display2Column
    Friend WithEvents bsAirways As BindingSource
    Private components As System.ComponentModel.IContainer
    Friend WithEvents bsToWaypoints As BindingSource
    Friend WithEvents Label1 As Label

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dispFromWpt = New Display2Column()
        Me.PanelBtm = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnUnload = New System.Windows.Forms.Button()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Display2Column2 = New Display2Column()
        Me.listToWaypoints = New System.Windows.Forms.ListBox()
        Me.bsToWaypoints = New System.Windows.Forms.BindingSource(Me.components)
        Me.listAirways = New System.Windows.Forms.ListBox()
        Me.bsAirways = New System.Windows.Forms.BindingSource(Me.components)
        Me.PanelBtm.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.bsToWaypoints, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsAirways, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(15, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(311, 37)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select Airway"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dispFromWpt
        '
        Me.dispFromWpt.Dock = System.Windows.Forms.DockStyle.Top
        Me.dispFromWpt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispFromWpt.LeftAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.dispFromWpt.LeftFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispFromWpt.LeftText = "From Wpt:"
        Me.dispFromWpt.LeftTextColor = System.Drawing.Color.White
        Me.dispFromWpt.LeftWidthPercent = 50
        Me.dispFromWpt.Location = New System.Drawing.Point(15, 52)
        Me.dispFromWpt.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dispFromWpt.Name = "dispFromWpt"
        Me.dispFromWpt.RightAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.dispFromWpt.RightFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispFromWpt.RightText = "-----"
        Me.dispFromWpt.RightTextColor = System.Drawing.Color.PowderBlue
        Me.dispFromWpt.RightWidthPercent = 50
        Me.dispFromWpt.Size = New System.Drawing.Size(311, 36)
        Me.dispFromWpt.TabIndex = 1
        '
        'PanelBtm
        '
        Me.PanelBtm.Controls.Add(Me.TableLayoutPanel1)
        Me.PanelBtm.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBtm.Location = New System.Drawing.Point(15, 460)
        Me.PanelBtm.Name = "PanelBtm"
        Me.PanelBtm.Size = New System.Drawing.Size(311, 42)
        Me.PanelBtm.TabIndex = 2
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnUnload, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnLoad, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancel, 2, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(311, 42)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'btnUnload
        '
        Me.btnUnload.AccessibleName = "Unload Airway"
        Me.btnUnload.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnUnload.FlatAppearance.BorderColor = System.Drawing.Color.Aqua
        Me.btnUnload.FlatAppearance.BorderSize = 3
        Me.btnUnload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUnload.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUnload.ForeColor = System.Drawing.Color.Aqua
        Me.btnUnload.Image = My.Resources.XDeleteTrans16
        Me.btnUnload.Location = New System.Drawing.Point(106, 3)
        Me.btnUnload.Name = "btnUnload"
        Me.btnUnload.Size = New System.Drawing.Size(97, 36)
        Me.btnUnload.TabIndex = 17
        Me.btnUnload.Text = "Unload"
        Me.btnUnload.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnUnload.UseVisualStyleBackColor = True
        '
        'btnLoad
        '
        Me.btnLoad.AccessibleName = "Load Airway"
        Me.btnLoad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnLoad.FlatAppearance.BorderColor = System.Drawing.Color.Aqua
        Me.btnLoad.FlatAppearance.BorderSize = 3
        Me.btnLoad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoad.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLoad.ForeColor = System.Drawing.Color.Aqua
        Me.btnLoad.Image = My.Resources.Checkmark16
        Me.btnLoad.Location = New System.Drawing.Point(3, 3)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(97, 36)
        Me.btnLoad.TabIndex = 15
        Me.btnLoad.Text = "Load"
        Me.btnLoad.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleName = "Cancel Airway Select"
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.Color.Aqua
        Me.btnCancel.FlatAppearance.BorderSize = 3
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.Aqua
        Me.btnCancel.Location = New System.Drawing.Point(209, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(99, 36)
        Me.btnCancel.TabIndex = 16
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Display2Column2
        '
        Me.Display2Column2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Display2Column2.LeftAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Display2Column2.LeftFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Display2Column2.LeftText = "Airway"
        Me.Display2Column2.LeftTextColor = System.Drawing.Color.White
        Me.Display2Column2.LeftWidthPercent = 55
        Me.Display2Column2.Location = New System.Drawing.Point(15, 88)
        Me.Display2Column2.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Display2Column2.Name = "Display2Column2"
        Me.Display2Column2.RightAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Display2Column2.RightFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Display2Column2.RightText = "To Wpt"
        Me.Display2Column2.RightTextColor = System.Drawing.Color.White
        Me.Display2Column2.RightWidthPercent = 45
        Me.Display2Column2.Size = New System.Drawing.Size(311, 41)
        Me.Display2Column2.TabIndex = 3
        '
        'listToWaypoints
        '
        Me.listToWaypoints.BackColor = System.Drawing.Color.Black
        Me.listToWaypoints.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.listToWaypoints.DataSource = Me.bsToWaypoints
        Me.listToWaypoints.DisplayMember = "Identifier"
        Me.listToWaypoints.Dock = System.Windows.Forms.DockStyle.Right
        Me.listToWaypoints.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.listToWaypoints.ForeColor = System.Drawing.Color.PowderBlue
        Me.listToWaypoints.FormattingEnabled = True
        Me.listToWaypoints.ItemHeight = 20
        Me.listToWaypoints.Location = New System.Drawing.Point(193, 129)
        Me.listToWaypoints.Name = "listToWaypoints"
        Me.listToWaypoints.Size = New System.Drawing.Size(133, 331)
        Me.listToWaypoints.TabIndex = 6
        '
        'bsToWaypoints
        '
        Me.bsToWaypoints.DataSource = GetType(NavFix)
        '
        'listAirways
        '
        Me.listAirways.BackColor = System.Drawing.Color.Black
        Me.listAirways.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.listAirways.DataSource = Me.bsAirways
        Me.listAirways.DisplayMember = "Identifier"
        Me.listAirways.Dock = System.Windows.Forms.DockStyle.Left
        Me.listAirways.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.listAirways.ForeColor = System.Drawing.Color.PowderBlue
        Me.listAirways.FormattingEnabled = True
        Me.listAirways.ItemHeight = 20
        Me.listAirways.Location = New System.Drawing.Point(15, 129)
        Me.listAirways.Name = "listAirways"
        Me.listAirways.Size = New System.Drawing.Size(117, 331)
        Me.listAirways.TabIndex = 5
        '
        'ucAirwaySelect
        '
        Me.BackColor = System.Drawing.Color.Black
        Me.BorderColor = System.Drawing.Color.PowderBlue
        Me.BorderWidth = 10.0!
        Me.Controls.Add(Me.listToWaypoints)
        Me.Controls.Add(Me.listAirways)
        Me.Controls.Add(Me.Display2Column2)
        Me.Controls.Add(Me.PanelBtm)
        Me.Controls.Add(Me.dispFromWpt)
        Me.Controls.Add(Me.Label1)
        Me.ForeColor = System.Drawing.Color.PowderBlue
        Me.Name = "ucAirwaySelect"
        Me.Padding = New System.Windows.Forms.Padding(15)
        Me.Size = New System.Drawing.Size(341, 517)
        Me.PanelBtm.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.bsToWaypoints, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsAirways, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
