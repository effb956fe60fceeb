<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmComFreq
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmComFreq))
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnVolumeUp = New System.Windows.Forms.Button()
        Me.btnVolumeDn = New System.Windows.Forms.Button()
        Me.btnMute = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btn4 = New P2A2021.BtnRoundCorner()
        Me.btn7 = New P2A2021.BtnRoundCorner()
        Me.btn0 = New P2A2021.BtnRoundCorner()
        Me.btn1 = New P2A2021.BtnRoundCorner()
        Me.btn2 = New P2A2021.BtnRoundCorner()
        Me.btn3 = New P2A2021.BtnRoundCorner()
        Me.btn9 = New P2A2021.BtnRoundCorner()
        Me.btn8 = New P2A2021.BtnRoundCorner()
        Me.btnBackspace = New P2A2021.BtnRoundCorner()
        Me.btn6 = New P2A2021.BtnRoundCorner()
        Me.btn5 = New P2A2021.BtnRoundCorner()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCom1 = New P2A2021.BtnRoundCorner()
        Me.btnCom2 = New P2A2021.BtnRoundCorner()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblComChnl = New System.Windows.Forms.Label()
        Me.PanelBot = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnSearchICAO = New System.Windows.Forms.Button()
        Me.btnSearchNearest = New System.Windows.Forms.Button()
        Me.btnGoSearch = New P2A2021.BtnRoundCorner()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtICAO = New System.Windows.Forms.TextBox()
        Me.numRange = New System.Windows.Forms.NumericUpDown()
        Me.cbFreqType = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnNextComFreq = New P2A2021.BtnRoundCorner()
        Me.btnPrevComFreq = New P2A2021.BtnRoundCorner()
        Me.dispSearchFreq = New P2A2021.Btn2LineDisplay()
        Me.bsControllers = New System.Windows.Forms.BindingSource(Me.components)
        Me.btnSetFreq = New System.Windows.Forms.Button()
        Me.panelTop = New System.Windows.Forms.Panel()
        Me.lblFreqEntry = New System.Windows.Forms.Label()
        Me.freqDisplayActive = New P2A2021.Btn2LineDisplay()
        Me.bsRadioStack = New System.Windows.Forms.BindingSource(Me.components)
        Me.freqDisplaySTBY = New P2A2021.Btn2LineDisplay()
        Me.btnOK = New P2A2021.BtnRoundCorner()
        Me.btnSwap = New P2A2021.BtnRoundCorner()
        Me.btnFind = New P2A2021.BtnRoundCorner()
        Me.btnBack = New P2A2021.BtnRoundCorner()
        Me.pbVolume = New System.Windows.Forms.ProgressBar()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PanelBot.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        CType(Me.numRange, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel11.SuspendLayout()
        CType(Me.bsControllers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelTop.SuspendLayout()
        CType(Me.bsRadioStack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(200, 7)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 21)
        Me.Label5.TabIndex = 38
        Me.Label5.Text = "Frequency"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel3)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(9, 148)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(135, 86)
        Me.GroupBox2.TabIndex = 36
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Vol (50)"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.Controls.Add(Me.btnVolumeUp, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btnVolumeDn, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btnMute, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.pbVolume, 0, 1)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(2, 15)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(131, 69)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'btnVolumeUp
        '
        Me.btnVolumeUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnVolumeUp.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnVolumeUp.Image = Global.P2A2021.My.Resources.ImageResources.sound_add
        Me.btnVolumeUp.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnVolumeUp.Location = New System.Drawing.Point(88, 2)
        Me.btnVolumeUp.Margin = New System.Windows.Forms.Padding(2)
        Me.btnVolumeUp.Name = "btnVolumeUp"
        Me.btnVolumeUp.Size = New System.Drawing.Size(41, 40)
        Me.btnVolumeUp.TabIndex = 2
        Me.btnVolumeUp.Text = "Vol" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Up"
        Me.btnVolumeUp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnVolumeUp.UseVisualStyleBackColor = True
        '
        'btnVolumeDn
        '
        Me.btnVolumeDn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnVolumeDn.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnVolumeDn.Image = Global.P2A2021.My.Resources.ImageResources.sound_delete
        Me.btnVolumeDn.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnVolumeDn.Location = New System.Drawing.Point(45, 2)
        Me.btnVolumeDn.Margin = New System.Windows.Forms.Padding(2)
        Me.btnVolumeDn.Name = "btnVolumeDn"
        Me.btnVolumeDn.Size = New System.Drawing.Size(39, 40)
        Me.btnVolumeDn.TabIndex = 1
        Me.btnVolumeDn.Text = "Vol" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Down"
        Me.btnVolumeDn.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnVolumeDn.UseVisualStyleBackColor = True
        '
        'btnMute
        '
        Me.btnMute.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnMute.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnMute.Image = Global.P2A2021.My.Resources.ImageResources.sound_mute
        Me.btnMute.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnMute.Location = New System.Drawing.Point(2, 2)
        Me.btnMute.Margin = New System.Windows.Forms.Padding(2)
        Me.btnMute.Name = "btnMute"
        Me.btnMute.Size = New System.Drawing.Size(39, 40)
        Me.btnMute.TabIndex = 0
        Me.btnMute.Text = "Mute"
        Me.btnMute.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnMute.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel2.Controls.Add(Me.btn4, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btn7, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.btn0, 1, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.btn1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btn2, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btn3, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btn9, 2, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.btn8, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.btnBackspace, 2, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.btn6, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btn5, 1, 1)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(148, 120)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 4
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(148, 181)
        Me.TableLayoutPanel2.TabIndex = 30
        '
        'btn4
        '
        Me.btn4.BorderColor = System.Drawing.Color.Teal
        Me.btn4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btn4.BorderWidth = 2.0!
        Me.btn4.CornerRadius = 12
        Me.btn4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn4.DrawBorder = False
        Me.btn4.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn4.ForeColor = System.Drawing.Color.White
        Me.btn4.GradientBackColor = False
        Me.btn4.HelpText = Nothing
        Me.btn4.Image = Nothing
        Me.btn4.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn4.Location = New System.Drawing.Point(4, 50)
        Me.btn4.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btn4.Name = "btn4"
        Me.btn4.RepeatEnabled = False
        Me.btn4.RepeatInterval = 200
        Me.btn4.RepeatIntervalInitial = 400
        Me.btn4.ShadeColor = System.Drawing.Color.Empty
        Me.btn4.Size = New System.Drawing.Size(41, 35)
        Me.btn4.TabIndex = 9
        Me.btn4.Text = "4"
        Me.btn4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn4.TextColor = System.Drawing.Color.White
        Me.btn4.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btn4.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn4.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn4.TopText = Nothing
        Me.btn4.TopTextColor = System.Drawing.Color.White
        '
        'btn7
        '
        Me.btn7.BorderColor = System.Drawing.Color.Teal
        Me.btn7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btn7.BorderWidth = 2.0!
        Me.btn7.CornerRadius = 12
        Me.btn7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn7.DrawBorder = False
        Me.btn7.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn7.ForeColor = System.Drawing.Color.White
        Me.btn7.GradientBackColor = False
        Me.btn7.HelpText = Nothing
        Me.btn7.Image = Nothing
        Me.btn7.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn7.Location = New System.Drawing.Point(4, 95)
        Me.btn7.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btn7.Name = "btn7"
        Me.btn7.RepeatEnabled = False
        Me.btn7.RepeatInterval = 200
        Me.btn7.RepeatIntervalInitial = 400
        Me.btn7.ShadeColor = System.Drawing.Color.Empty
        Me.btn7.Size = New System.Drawing.Size(41, 35)
        Me.btn7.TabIndex = 5
        Me.btn7.Text = "7"
        Me.btn7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn7.TextColor = System.Drawing.Color.White
        Me.btn7.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btn7.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn7.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn7.TopText = Nothing
        Me.btn7.TopTextColor = System.Drawing.Color.White
        '
        'btn0
        '
        Me.btn0.BorderColor = System.Drawing.Color.Teal
        Me.btn0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btn0.BorderWidth = 2.0!
        Me.btn0.CornerRadius = 12
        Me.btn0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn0.DrawBorder = False
        Me.btn0.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn0.ForeColor = System.Drawing.Color.White
        Me.btn0.GradientBackColor = False
        Me.btn0.HelpText = Nothing
        Me.btn0.Image = Nothing
        Me.btn0.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn0.Location = New System.Drawing.Point(53, 140)
        Me.btn0.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btn0.Name = "btn0"
        Me.btn0.RepeatEnabled = False
        Me.btn0.RepeatInterval = 200
        Me.btn0.RepeatIntervalInitial = 400
        Me.btn0.ShadeColor = System.Drawing.Color.Empty
        Me.btn0.Size = New System.Drawing.Size(41, 36)
        Me.btn0.TabIndex = 2
        Me.btn0.Text = "0"
        Me.btn0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn0.TextColor = System.Drawing.Color.White
        Me.btn0.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btn0.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn0.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn0.TopText = Nothing
        Me.btn0.TopTextColor = System.Drawing.Color.White
        '
        'btn1
        '
        Me.btn1.BorderColor = System.Drawing.Color.Teal
        Me.btn1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btn1.BorderWidth = 2.0!
        Me.btn1.CornerRadius = 12
        Me.btn1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn1.DrawBorder = False
        Me.btn1.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn1.ForeColor = System.Drawing.Color.White
        Me.btn1.GradientBackColor = False
        Me.btn1.HelpText = Nothing
        Me.btn1.Image = Nothing
        Me.btn1.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn1.Location = New System.Drawing.Point(4, 5)
        Me.btn1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btn1.Name = "btn1"
        Me.btn1.RepeatEnabled = False
        Me.btn1.RepeatInterval = 200
        Me.btn1.RepeatIntervalInitial = 400
        Me.btn1.ShadeColor = System.Drawing.Color.Empty
        Me.btn1.Size = New System.Drawing.Size(41, 35)
        Me.btn1.TabIndex = 6
        Me.btn1.Text = "1"
        Me.btn1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn1.TextColor = System.Drawing.Color.White
        Me.btn1.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btn1.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn1.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn1.TopText = Nothing
        Me.btn1.TopTextColor = System.Drawing.Color.White
        '
        'btn2
        '
        Me.btn2.BorderColor = System.Drawing.Color.Teal
        Me.btn2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btn2.BorderWidth = 2.0!
        Me.btn2.CornerRadius = 12
        Me.btn2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn2.DrawBorder = False
        Me.btn2.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn2.ForeColor = System.Drawing.Color.White
        Me.btn2.GradientBackColor = False
        Me.btn2.HelpText = Nothing
        Me.btn2.Image = Nothing
        Me.btn2.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn2.Location = New System.Drawing.Point(53, 5)
        Me.btn2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btn2.Name = "btn2"
        Me.btn2.RepeatEnabled = False
        Me.btn2.RepeatInterval = 200
        Me.btn2.RepeatIntervalInitial = 400
        Me.btn2.ShadeColor = System.Drawing.Color.Empty
        Me.btn2.Size = New System.Drawing.Size(41, 35)
        Me.btn2.TabIndex = 3
        Me.btn2.Text = "2"
        Me.btn2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn2.TextColor = System.Drawing.Color.White
        Me.btn2.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btn2.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn2.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn2.TopText = Nothing
        Me.btn2.TopTextColor = System.Drawing.Color.White
        '
        'btn3
        '
        Me.btn3.BorderColor = System.Drawing.Color.Teal
        Me.btn3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btn3.BorderWidth = 2.0!
        Me.btn3.CornerRadius = 12
        Me.btn3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn3.DrawBorder = False
        Me.btn3.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn3.ForeColor = System.Drawing.Color.White
        Me.btn3.GradientBackColor = False
        Me.btn3.HelpText = Nothing
        Me.btn3.Image = Nothing
        Me.btn3.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn3.Location = New System.Drawing.Point(102, 5)
        Me.btn3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btn3.Name = "btn3"
        Me.btn3.RepeatEnabled = False
        Me.btn3.RepeatInterval = 200
        Me.btn3.RepeatIntervalInitial = 400
        Me.btn3.ShadeColor = System.Drawing.Color.Empty
        Me.btn3.Size = New System.Drawing.Size(42, 35)
        Me.btn3.TabIndex = 4
        Me.btn3.Text = "3"
        Me.btn3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn3.TextColor = System.Drawing.Color.White
        Me.btn3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btn3.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btn3.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn3.TopText = Nothing
        Me.btn3.TopTextColor = System.Drawing.Color.White
        '
        'btn9
        '
        Me.btn9.BorderColor = System.Drawing.Color.Teal
        Me.btn9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btn9.BorderWidth = 2.0!
        Me.btn9.CornerRadius = 12
        Me.btn9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn9.DrawBorder = False
        Me.btn9.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn9.ForeColor = System.Drawing.Color.White
        Me.btn9.GradientBackColor = False
        Me.btn9.HelpText = Nothing
        Me.btn9.Image = Nothing
        Me.btn9.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn9.Location = New System.Drawing.Point(102, 95)
        Me.btn9.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btn9.Name = "btn9"
        Me.btn9.RepeatEnabled = False
        Me.btn9.RepeatInterval = 200
        Me.btn9.RepeatIntervalInitial = 400
        Me.btn9.ShadeColor = System.Drawing.Color.Empty
        Me.btn9.Size = New System.Drawing.Size(42, 35)
        Me.btn9.TabIndex = 11
        Me.btn9.Text = "9"
        Me.btn9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn9.TextColor = System.Drawing.Color.White
        Me.btn9.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btn9.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn9.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn9.TopText = Nothing
        Me.btn9.TopTextColor = System.Drawing.Color.White
        '
        'btn8
        '
        Me.btn8.BorderColor = System.Drawing.Color.Teal
        Me.btn8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btn8.BorderWidth = 2.0!
        Me.btn8.CornerRadius = 12
        Me.btn8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn8.DrawBorder = False
        Me.btn8.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn8.ForeColor = System.Drawing.Color.White
        Me.btn8.GradientBackColor = False
        Me.btn8.HelpText = Nothing
        Me.btn8.Image = Nothing
        Me.btn8.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn8.Location = New System.Drawing.Point(53, 95)
        Me.btn8.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btn8.Name = "btn8"
        Me.btn8.RepeatEnabled = False
        Me.btn8.RepeatInterval = 200
        Me.btn8.RepeatIntervalInitial = 400
        Me.btn8.ShadeColor = System.Drawing.Color.Empty
        Me.btn8.Size = New System.Drawing.Size(41, 35)
        Me.btn8.TabIndex = 10
        Me.btn8.Text = "8"
        Me.btn8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn8.TextColor = System.Drawing.Color.White
        Me.btn8.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btn8.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn8.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn8.TopText = Nothing
        Me.btn8.TopTextColor = System.Drawing.Color.White
        '
        'btnBackspace
        '
        Me.btnBackspace.BorderColor = System.Drawing.Color.Teal
        Me.btnBackspace.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnBackspace.BorderWidth = 2.0!
        Me.btnBackspace.CornerRadius = 12
        Me.btnBackspace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnBackspace.DrawBorder = False
        Me.btnBackspace.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBackspace.ForeColor = System.Drawing.Color.White
        Me.btnBackspace.GradientBackColor = False
        Me.btnBackspace.HelpText = Nothing
        Me.btnBackspace.Image = Global.P2A2021.My.Resources.ImageResources.LeftArrow16TransLtBlue
        Me.btnBackspace.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBackspace.Location = New System.Drawing.Point(102, 140)
        Me.btnBackspace.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnBackspace.Name = "btnBackspace"
        Me.btnBackspace.RepeatEnabled = False
        Me.btnBackspace.RepeatInterval = 200
        Me.btnBackspace.RepeatIntervalInitial = 400
        Me.btnBackspace.ShadeColor = System.Drawing.Color.Empty
        Me.btnBackspace.Size = New System.Drawing.Size(42, 36)
        Me.btnBackspace.TabIndex = 11
        Me.btnBackspace.Text = "Del"
        Me.btnBackspace.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnBackspace.TextColor = System.Drawing.Color.White
        Me.btnBackspace.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnBackspace.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnBackspace.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBackspace.TopText = Nothing
        Me.btnBackspace.TopTextColor = System.Drawing.Color.White
        '
        'btn6
        '
        Me.btn6.BorderColor = System.Drawing.Color.Teal
        Me.btn6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btn6.BorderWidth = 2.0!
        Me.btn6.CornerRadius = 12
        Me.btn6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn6.DrawBorder = False
        Me.btn6.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn6.ForeColor = System.Drawing.Color.White
        Me.btn6.GradientBackColor = False
        Me.btn6.HelpText = Nothing
        Me.btn6.Image = Nothing
        Me.btn6.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn6.Location = New System.Drawing.Point(102, 50)
        Me.btn6.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btn6.Name = "btn6"
        Me.btn6.RepeatEnabled = False
        Me.btn6.RepeatInterval = 200
        Me.btn6.RepeatIntervalInitial = 400
        Me.btn6.ShadeColor = System.Drawing.Color.Empty
        Me.btn6.Size = New System.Drawing.Size(42, 35)
        Me.btn6.TabIndex = 7
        Me.btn6.Text = "6"
        Me.btn6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn6.TextColor = System.Drawing.Color.White
        Me.btn6.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btn6.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn6.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn6.TopText = Nothing
        Me.btn6.TopTextColor = System.Drawing.Color.White
        '
        'btn5
        '
        Me.btn5.BorderColor = System.Drawing.Color.Teal
        Me.btn5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btn5.BorderWidth = 2.0!
        Me.btn5.CornerRadius = 12
        Me.btn5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn5.DrawBorder = False
        Me.btn5.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn5.ForeColor = System.Drawing.Color.White
        Me.btn5.GradientBackColor = False
        Me.btn5.HelpText = Nothing
        Me.btn5.Image = Nothing
        Me.btn5.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn5.Location = New System.Drawing.Point(53, 50)
        Me.btn5.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btn5.Name = "btn5"
        Me.btn5.RepeatEnabled = False
        Me.btn5.RepeatInterval = 200
        Me.btn5.RepeatIntervalInitial = 400
        Me.btn5.ShadeColor = System.Drawing.Color.Empty
        Me.btn5.Size = New System.Drawing.Size(41, 35)
        Me.btn5.TabIndex = 8
        Me.btn5.Text = "5"
        Me.btn5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn5.TextColor = System.Drawing.Color.White
        Me.btn5.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btn5.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn5.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn5.TopText = Nothing
        Me.btn5.TopTextColor = System.Drawing.Color.White
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(10, 239)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(95, 63)
        Me.GroupBox1.TabIndex = 29
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Active Com:"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnCom1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnCom2, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(2, 14)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(91, 47)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'btnCom1
        '
        Me.btnCom1.BorderColor = System.Drawing.Color.Teal
        Me.btnCom1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnCom1.BorderWidth = 2.0!
        Me.btnCom1.CornerRadius = 12
        Me.btnCom1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCom1.DrawBorder = False
        Me.btnCom1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCom1.ForeColor = System.Drawing.Color.White
        Me.btnCom1.GradientBackColor = False
        Me.btnCom1.HelpText = Nothing
        Me.btnCom1.Image = Global.P2A2021.My.Resources.ImageResources.Indicator_Green
        Me.btnCom1.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCom1.Location = New System.Drawing.Point(2, 2)
        Me.btnCom1.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCom1.Name = "btnCom1"
        Me.btnCom1.RepeatEnabled = False
        Me.btnCom1.RepeatInterval = 200
        Me.btnCom1.RepeatIntervalInitial = 400
        Me.btnCom1.ShadeColor = System.Drawing.Color.Empty
        Me.btnCom1.Size = New System.Drawing.Size(41, 43)
        Me.btnCom1.TabIndex = 3
        Me.btnCom1.Text = "COM1"
        Me.btnCom1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCom1.TextColor = System.Drawing.Color.White
        Me.btnCom1.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnCom1.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCom1.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCom1.TopText = Nothing
        Me.btnCom1.TopTextColor = System.Drawing.Color.White
        '
        'btnCom2
        '
        Me.btnCom2.BorderColor = System.Drawing.Color.Teal
        Me.btnCom2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnCom2.BorderWidth = 2.0!
        Me.btnCom2.CornerRadius = 12
        Me.btnCom2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCom2.DrawBorder = False
        Me.btnCom2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCom2.ForeColor = System.Drawing.Color.White
        Me.btnCom2.GradientBackColor = False
        Me.btnCom2.HelpText = Nothing
        Me.btnCom2.Image = CType(resources.GetObject("btnCom2.Image"), System.Drawing.Image)
        Me.btnCom2.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCom2.Location = New System.Drawing.Point(47, 2)
        Me.btnCom2.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCom2.Name = "btnCom2"
        Me.btnCom2.RepeatEnabled = False
        Me.btnCom2.RepeatInterval = 200
        Me.btnCom2.RepeatIntervalInitial = 400
        Me.btnCom2.ShadeColor = System.Drawing.Color.Empty
        Me.btnCom2.Size = New System.Drawing.Size(42, 43)
        Me.btnCom2.TabIndex = 2
        Me.btnCom2.Text = "COM2"
        Me.btnCom2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCom2.TextColor = System.Drawing.Color.White
        Me.btnCom2.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnCom2.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCom2.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCom2.TopText = Nothing
        Me.btnCom2.TopTextColor = System.Drawing.Color.White
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(17, 6)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 21)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "Radio Stack"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblComChnl
        '
        Me.lblComChnl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComChnl.ForeColor = System.Drawing.Color.White
        Me.lblComChnl.Location = New System.Drawing.Point(107, 0)
        Me.lblComChnl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblComChnl.Name = "lblComChnl"
        Me.lblComChnl.Size = New System.Drawing.Size(82, 24)
        Me.lblComChnl.TabIndex = 26
        Me.lblComChnl.Text = "COM1"
        Me.lblComChnl.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PanelBot
        '
        Me.PanelBot.Controls.Add(Me.TableLayoutPanel4)
        Me.PanelBot.Controls.Add(Me.TableLayoutPanel11)
        Me.PanelBot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBot.Location = New System.Drawing.Point(0, 363)
        Me.PanelBot.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelBot.Name = "PanelBot"
        Me.PanelBot.Size = New System.Drawing.Size(309, 162)
        Me.PanelBot.TabIndex = 0
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel5, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel6, 0, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(0, 56)
        Me.TableLayoutPanel4.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 2
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(309, 106)
        Me.TableLayoutPanel4.TabIndex = 9
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 4
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.btnSearchICAO, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btnSearchNearest, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btnGoSearch, 3, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(2, 76)
        Me.TableLayoutPanel5.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(305, 28)
        Me.TableLayoutPanel5.TabIndex = 0
        '
        'btnSearchICAO
        '
        Me.btnSearchICAO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSearchICAO.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSearchICAO.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearchICAO.ForeColor = System.Drawing.Color.Aqua
        Me.btnSearchICAO.Location = New System.Drawing.Point(78, 2)
        Me.btnSearchICAO.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSearchICAO.Name = "btnSearchICAO"
        Me.btnSearchICAO.Size = New System.Drawing.Size(72, 24)
        Me.btnSearchICAO.TabIndex = 1
        Me.btnSearchICAO.Text = "ICAO:"
        Me.btnSearchICAO.UseVisualStyleBackColor = True
        '
        'btnSearchNearest
        '
        Me.btnSearchNearest.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSearchNearest.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSearchNearest.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearchNearest.ForeColor = System.Drawing.Color.Aqua
        Me.btnSearchNearest.Location = New System.Drawing.Point(2, 2)
        Me.btnSearchNearest.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSearchNearest.Name = "btnSearchNearest"
        Me.btnSearchNearest.Size = New System.Drawing.Size(72, 24)
        Me.btnSearchNearest.TabIndex = 0
        Me.btnSearchNearest.Text = "Nearest"
        Me.btnSearchNearest.UseVisualStyleBackColor = True
        '
        'btnGoSearch
        '
        Me.btnGoSearch.BorderColor = System.Drawing.Color.Teal
        Me.btnGoSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnGoSearch.BorderWidth = 2.0!
        Me.btnGoSearch.CornerRadius = 12
        Me.btnGoSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnGoSearch.DrawBorder = False
        Me.btnGoSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGoSearch.ForeColor = System.Drawing.Color.White
        Me.btnGoSearch.GradientBackColor = False
        Me.btnGoSearch.HelpText = Nothing
        Me.btnGoSearch.Image = Global.P2A2021.My.Resources.ImageResources.magnifier
        Me.btnGoSearch.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnGoSearch.Location = New System.Drawing.Point(230, 2)
        Me.btnGoSearch.Margin = New System.Windows.Forms.Padding(2)
        Me.btnGoSearch.Name = "btnGoSearch"
        Me.btnGoSearch.RepeatEnabled = False
        Me.btnGoSearch.RepeatInterval = 200
        Me.btnGoSearch.RepeatIntervalInitial = 400
        Me.btnGoSearch.ShadeColor = System.Drawing.Color.Empty
        Me.btnGoSearch.Size = New System.Drawing.Size(73, 24)
        Me.btnGoSearch.TabIndex = 28
        Me.btnGoSearch.Text = "Search"
        Me.btnGoSearch.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnGoSearch.TextColor = System.Drawing.Color.White
        Me.btnGoSearch.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnGoSearch.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnGoSearch.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGoSearch.TopText = Nothing
        Me.btnGoSearch.TopTextColor = System.Drawing.Color.White
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 3
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 44.28571!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 55.71429!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 162.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.Label7, 0, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.Label6, 0, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.txtICAO, 1, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.numRange, 1, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.cbFreqType, 1, 2)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(2, 2)
        Me.TableLayoutPanel6.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 3
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(305, 70)
        Me.TableLayoutPanel6.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(2, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "ICAO:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(2, 46)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(59, 24)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Class:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(2, 23)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(59, 23)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Range:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtICAO
        '
        Me.txtICAO.BackColor = System.Drawing.Color.Black
        Me.txtICAO.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtICAO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtICAO.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtICAO.ForeColor = System.Drawing.Color.Aqua
        Me.txtICAO.Location = New System.Drawing.Point(65, 2)
        Me.txtICAO.Margin = New System.Windows.Forms.Padding(2)
        Me.txtICAO.Name = "txtICAO"
        Me.txtICAO.Size = New System.Drawing.Size(75, 19)
        Me.txtICAO.TabIndex = 3
        '
        'numRange
        '
        Me.numRange.BackColor = System.Drawing.Color.Black
        Me.numRange.Dock = System.Windows.Forms.DockStyle.Left
        Me.numRange.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numRange.ForeColor = System.Drawing.Color.Aqua
        Me.numRange.Increment = New Decimal(New Integer() {25, 0, 0, 0})
        Me.numRange.Location = New System.Drawing.Point(65, 25)
        Me.numRange.Margin = New System.Windows.Forms.Padding(2)
        Me.numRange.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.numRange.Minimum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.numRange.Name = "numRange"
        Me.numRange.Size = New System.Drawing.Size(56, 19)
        Me.numRange.TabIndex = 4
        Me.numRange.Value = New Decimal(New Integer() {25, 0, 0, 0})
        '
        'cbFreqType
        '
        Me.cbFreqType.BackColor = System.Drawing.Color.Black
        Me.cbFreqType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbFreqType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbFreqType.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFreqType.ForeColor = System.Drawing.Color.Aqua
        Me.cbFreqType.FormattingEnabled = True
        Me.cbFreqType.Items.AddRange(New Object() {"APP", "Center", "ATIS", "CLD", "CTAF", "Approach", "FSS", "FIS", "GND", "INFO", "MULTICOM", "RADAR_CONTROL", "RADAR_DIR", "TWR", "UNICOM"})
        Me.cbFreqType.Location = New System.Drawing.Point(65, 48)
        Me.cbFreqType.Margin = New System.Windows.Forms.Padding(2)
        Me.cbFreqType.Name = "cbFreqType"
        Me.cbFreqType.Size = New System.Drawing.Size(75, 21)
        Me.cbFreqType.TabIndex = 5
        '
        'TableLayoutPanel11
        '
        Me.TableLayoutPanel11.ColumnCount = 4
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 52.0!))
        Me.TableLayoutPanel11.Controls.Add(Me.btnNextComFreq, 2, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.btnPrevComFreq, 0, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.dispSearchFreq, 1, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.btnSetFreq, 3, 0)
        Me.TableLayoutPanel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel11.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel11.Name = "TableLayoutPanel11"
        Me.TableLayoutPanel11.RowCount = 1
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel11.Size = New System.Drawing.Size(309, 56)
        Me.TableLayoutPanel11.TabIndex = 8
        '
        'btnNextComFreq
        '
        Me.btnNextComFreq.BorderColor = System.Drawing.Color.Empty
        Me.btnNextComFreq.BorderWidth = 0.0!
        Me.btnNextComFreq.CornerRadius = 1
        Me.btnNextComFreq.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnNextComFreq.DrawBorder = False
        Me.btnNextComFreq.GradientBackColor = False
        Me.btnNextComFreq.HelpText = Nothing
        Me.btnNextComFreq.Image = Global.P2A2021.My.Resources.ImageResources.RightArrow16TransLtBlue
        Me.btnNextComFreq.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnNextComFreq.Location = New System.Drawing.Point(215, 3)
        Me.btnNextComFreq.Name = "btnNextComFreq"
        Me.btnNextComFreq.RepeatEnabled = False
        Me.btnNextComFreq.RepeatInterval = 200
        Me.btnNextComFreq.RepeatIntervalInitial = 400
        Me.btnNextComFreq.ShadeColor = System.Drawing.Color.Transparent
        Me.btnNextComFreq.Size = New System.Drawing.Size(39, 50)
        Me.btnNextComFreq.TabIndex = 14
        Me.btnNextComFreq.Text = Nothing
        Me.btnNextComFreq.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnNextComFreq.TextColor = System.Drawing.Color.White
        Me.btnNextComFreq.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnNextComFreq.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnNextComFreq.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNextComFreq.TopText = Nothing
        Me.btnNextComFreq.TopTextColor = System.Drawing.Color.White
        '
        'btnPrevComFreq
        '
        Me.btnPrevComFreq.BorderColor = System.Drawing.Color.Empty
        Me.btnPrevComFreq.BorderWidth = 0.0!
        Me.btnPrevComFreq.CornerRadius = 1
        Me.btnPrevComFreq.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPrevComFreq.DrawBorder = False
        Me.btnPrevComFreq.GradientBackColor = False
        Me.btnPrevComFreq.HelpText = Nothing
        Me.btnPrevComFreq.Image = Global.P2A2021.My.Resources.ImageResources.LeftArrow16TransLtBlue
        Me.btnPrevComFreq.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPrevComFreq.Location = New System.Drawing.Point(3, 3)
        Me.btnPrevComFreq.Name = "btnPrevComFreq"
        Me.btnPrevComFreq.RepeatEnabled = False
        Me.btnPrevComFreq.RepeatInterval = 200
        Me.btnPrevComFreq.RepeatIntervalInitial = 400
        Me.btnPrevComFreq.ShadeColor = System.Drawing.Color.Transparent
        Me.btnPrevComFreq.Size = New System.Drawing.Size(39, 50)
        Me.btnPrevComFreq.TabIndex = 13
        Me.btnPrevComFreq.Text = Nothing
        Me.btnPrevComFreq.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPrevComFreq.TextColor = System.Drawing.Color.White
        Me.btnPrevComFreq.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnPrevComFreq.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnPrevComFreq.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrevComFreq.TopText = Nothing
        Me.btnPrevComFreq.TopTextColor = System.Drawing.Color.White
        '
        'dispSearchFreq
        '
        Me.dispSearchFreq.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispSearchFreq.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispSearchFreq.BotHeightPercent = 50
        Me.dispSearchFreq.BotText = "117.9000"
        Me.dispSearchFreq.BotTextColor = System.Drawing.Color.White
        Me.dispSearchFreq.DataBindings.Add(New System.Windows.Forms.Binding("TopText", Me.bsControllers, "ShortName", True))
        Me.dispSearchFreq.DataBindings.Add(New System.Windows.Forms.Binding("BotText", Me.bsControllers, "FreqMHS", True))
        Me.dispSearchFreq.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dispSearchFreq.Location = New System.Drawing.Point(47, 2)
        Me.dispSearchFreq.Margin = New System.Windows.Forms.Padding(2)
        Me.dispSearchFreq.Name = "dispSearchFreq"
        Me.dispSearchFreq.Size = New System.Drawing.Size(163, 52)
        Me.dispSearchFreq.TabIndex = 15
        Me.dispSearchFreq.ToolTipHint = ""
        Me.dispSearchFreq.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispSearchFreq.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispSearchFreq.TopHeightPercent = 50
        Me.dispSearchFreq.TopText = "CTAF DFW"
        Me.dispSearchFreq.TopTextColor = System.Drawing.Color.Aqua
        '
        'bsControllers
        '
        Me.bsControllers.AllowNew = False
        Me.bsControllers.DataSource = GetType(P2A2021.ATCController)
        '
        'btnSetFreq
        '
        Me.btnSetFreq.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSetFreq.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSetFreq.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSetFreq.ForeColor = System.Drawing.Color.Aqua
        Me.btnSetFreq.Image = Global.P2A2021.My.Resources.ImageResources.Checkmark16
        Me.btnSetFreq.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnSetFreq.Location = New System.Drawing.Point(259, 2)
        Me.btnSetFreq.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSetFreq.Name = "btnSetFreq"
        Me.btnSetFreq.Size = New System.Drawing.Size(48, 52)
        Me.btnSetFreq.TabIndex = 16
        Me.btnSetFreq.Text = "Set"
        Me.btnSetFreq.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnSetFreq.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnSetFreq.UseVisualStyleBackColor = True
        '
        'panelTop
        '
        Me.panelTop.Controls.Add(Me.lblFreqEntry)
        Me.panelTop.Controls.Add(Me.freqDisplayActive)
        Me.panelTop.Controls.Add(Me.freqDisplaySTBY)
        Me.panelTop.Controls.Add(Me.btnOK)
        Me.panelTop.Controls.Add(Me.btnSwap)
        Me.panelTop.Controls.Add(Me.btnFind)
        Me.panelTop.Controls.Add(Me.btnBack)
        Me.panelTop.Controls.Add(Me.Label2)
        Me.panelTop.Controls.Add(Me.GroupBox2)
        Me.panelTop.Controls.Add(Me.TableLayoutPanel2)
        Me.panelTop.Controls.Add(Me.GroupBox1)
        Me.panelTop.Controls.Add(Me.lblComChnl)
        Me.panelTop.Controls.Add(Me.Label5)
        Me.panelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelTop.Location = New System.Drawing.Point(0, 0)
        Me.panelTop.Margin = New System.Windows.Forms.Padding(2)
        Me.panelTop.Name = "panelTop"
        Me.panelTop.Size = New System.Drawing.Size(309, 357)
        Me.panelTop.TabIndex = 2
        '
        'lblFreqEntry
        '
        Me.lblFreqEntry.BackColor = System.Drawing.Color.Aqua
        Me.lblFreqEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFreqEntry.Location = New System.Drawing.Point(180, 89)
        Me.lblFreqEntry.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFreqEntry.Name = "lblFreqEntry"
        Me.lblFreqEntry.Size = New System.Drawing.Size(88, 28)
        Me.lblFreqEntry.TabIndex = 42
        Me.lblFreqEntry.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'freqDisplayActive
        '
        Me.freqDisplayActive.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.freqDisplayActive.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.freqDisplayActive.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.freqDisplayActive.BotHeightPercent = 50
        Me.freqDisplayActive.BotText = "Label2"
        Me.freqDisplayActive.BotTextColor = System.Drawing.Color.White
        Me.freqDisplayActive.DataBindings.Add(New System.Windows.Forms.Binding("BotText", Me.bsRadioStack, "ActiveComChnl", True))
        Me.freqDisplayActive.DataBindings.Add(New System.Windows.Forms.Binding("TopText", Me.bsRadioStack, "ActiveComFreq", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, "117.9000", "F4"))
        Me.freqDisplayActive.Location = New System.Drawing.Point(15, 27)
        Me.freqDisplayActive.Margin = New System.Windows.Forms.Padding(2)
        Me.freqDisplayActive.Name = "freqDisplayActive"
        Me.freqDisplayActive.Size = New System.Drawing.Size(92, 57)
        Me.freqDisplayActive.TabIndex = 40
        Me.freqDisplayActive.ToolTipHint = ""
        Me.freqDisplayActive.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.freqDisplayActive.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.freqDisplayActive.TopHeightPercent = 50
        Me.freqDisplayActive.TopText = "Label1"
        Me.freqDisplayActive.TopTextColor = System.Drawing.Color.Aqua
        '
        'bsRadioStack
        '
        Me.bsRadioStack.AllowNew = False
        Me.bsRadioStack.DataSource = GetType(P2A2021.simRadioStack)
        '
        'freqDisplaySTBY
        '
        Me.freqDisplaySTBY.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.freqDisplaySTBY.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.freqDisplaySTBY.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.freqDisplaySTBY.BotHeightPercent = 50
        Me.freqDisplaySTBY.BotText = "Label2"
        Me.freqDisplaySTBY.BotTextColor = System.Drawing.Color.White
        Me.freqDisplaySTBY.DataBindings.Add(New System.Windows.Forms.Binding("TopText", Me.bsRadioStack, "StbyComFreq", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, "117.9000", "F4"))
        Me.freqDisplaySTBY.DataBindings.Add(New System.Windows.Forms.Binding("BotText", Me.bsRadioStack, "StbyComChnl", True))
        Me.freqDisplaySTBY.Location = New System.Drawing.Point(202, 27)
        Me.freqDisplaySTBY.Margin = New System.Windows.Forms.Padding(2)
        Me.freqDisplaySTBY.Name = "freqDisplaySTBY"
        Me.freqDisplaySTBY.Size = New System.Drawing.Size(92, 56)
        Me.freqDisplaySTBY.TabIndex = 39
        Me.freqDisplaySTBY.ToolTipHint = ""
        Me.freqDisplaySTBY.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.freqDisplaySTBY.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.freqDisplaySTBY.TopHeightPercent = 50
        Me.freqDisplaySTBY.TopText = "Label1"
        Me.freqDisplaySTBY.TopTextColor = System.Drawing.Color.Aqua
        '
        'btnOK
        '
        Me.btnOK.BorderColor = System.Drawing.Color.Teal
        Me.btnOK.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnOK.BorderWidth = 2.0!
        Me.btnOK.CornerRadius = 12
        Me.btnOK.DrawBorder = False
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.ForeColor = System.Drawing.Color.White
        Me.btnOK.GradientBackColor = False
        Me.btnOK.HelpText = Nothing
        Me.btnOK.Image = Global.P2A2021.My.Resources.ImageResources.Checkmark16
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnOK.Location = New System.Drawing.Point(214, 306)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.RepeatEnabled = False
        Me.btnOK.RepeatInterval = 200
        Me.btnOK.RepeatIntervalInitial = 400
        Me.btnOK.ShadeColor = System.Drawing.Color.Empty
        Me.btnOK.Size = New System.Drawing.Size(75, 47)
        Me.btnOK.TabIndex = 32
        Me.btnOK.Text = "Set"
        Me.btnOK.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnOK.TextColor = System.Drawing.Color.White
        Me.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnOK.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnOK.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.TopText = Nothing
        Me.btnOK.TopTextColor = System.Drawing.Color.White
        '
        'btnSwap
        '
        Me.btnSwap.BorderColor = System.Drawing.Color.Teal
        Me.btnSwap.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnSwap.BorderWidth = 2.0!
        Me.btnSwap.CornerRadius = 12
        Me.btnSwap.DrawBorder = False
        Me.btnSwap.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSwap.ForeColor = System.Drawing.Color.White
        Me.btnSwap.GradientBackColor = False
        Me.btnSwap.HelpText = Nothing
        Me.btnSwap.Image = Global.P2A2021.My.Resources.ImageResources.SwapArrow16_LtBlue
        Me.btnSwap.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSwap.Location = New System.Drawing.Point(118, 29)
        Me.btnSwap.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSwap.Name = "btnSwap"
        Me.btnSwap.RepeatEnabled = False
        Me.btnSwap.RepeatInterval = 200
        Me.btnSwap.RepeatIntervalInitial = 400
        Me.btnSwap.ShadeColor = System.Drawing.Color.Empty
        Me.btnSwap.Size = New System.Drawing.Size(64, 47)
        Me.btnSwap.TabIndex = 35
        Me.btnSwap.Text = "Swap"
        Me.btnSwap.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnSwap.TextColor = System.Drawing.Color.White
        Me.btnSwap.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnSwap.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnSwap.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSwap.TopText = Nothing
        Me.btnSwap.TopTextColor = System.Drawing.Color.White
        '
        'btnFind
        '
        Me.btnFind.BorderColor = System.Drawing.Color.Teal
        Me.btnFind.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnFind.BorderWidth = 2.0!
        Me.btnFind.CornerRadius = 12
        Me.btnFind.DrawBorder = False
        Me.btnFind.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFind.ForeColor = System.Drawing.Color.White
        Me.btnFind.GradientBackColor = False
        Me.btnFind.HelpText = Nothing
        Me.btnFind.Image = Global.P2A2021.My.Resources.ImageResources.magnifier
        Me.btnFind.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnFind.Location = New System.Drawing.Point(112, 306)
        Me.btnFind.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.RepeatEnabled = False
        Me.btnFind.RepeatInterval = 200
        Me.btnFind.RepeatIntervalInitial = 400
        Me.btnFind.ShadeColor = System.Drawing.Color.Empty
        Me.btnFind.Size = New System.Drawing.Size(78, 47)
        Me.btnFind.TabIndex = 27
        Me.btnFind.Text = "Find"
        Me.btnFind.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnFind.TextColor = System.Drawing.Color.White
        Me.btnFind.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnFind.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnFind.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFind.TopText = Nothing
        Me.btnFind.TopTextColor = System.Drawing.Color.White
        '
        'btnBack
        '
        Me.btnBack.BorderColor = System.Drawing.Color.Teal
        Me.btnBack.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnBack.BorderWidth = 2.0!
        Me.btnBack.CornerRadius = 12
        Me.btnBack.DrawBorder = False
        Me.btnBack.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBack.ForeColor = System.Drawing.Color.White
        Me.btnBack.GradientBackColor = False
        Me.btnBack.HelpText = Nothing
        Me.btnBack.Image = Global.P2A2021.My.Resources.ImageResources.btnUndo
        Me.btnBack.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBack.Location = New System.Drawing.Point(10, 306)
        Me.btnBack.Margin = New System.Windows.Forms.Padding(2)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.RepeatEnabled = False
        Me.btnBack.RepeatInterval = 200
        Me.btnBack.RepeatIntervalInitial = 400
        Me.btnBack.ShadeColor = System.Drawing.Color.Empty
        Me.btnBack.Size = New System.Drawing.Size(75, 47)
        Me.btnBack.TabIndex = 31
        Me.btnBack.Text = "Back"
        Me.btnBack.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnBack.TextColor = System.Drawing.Color.White
        Me.btnBack.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnBack.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnBack.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBack.TopText = Nothing
        Me.btnBack.TopTextColor = System.Drawing.Color.White
        '
        'pbVolume
        '
        Me.TableLayoutPanel3.SetColumnSpan(Me.pbVolume, 3)
        Me.pbVolume.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbVolume.Location = New System.Drawing.Point(3, 47)
        Me.pbVolume.Name = "pbVolume"
        Me.pbVolume.Size = New System.Drawing.Size(125, 19)
        Me.pbVolume.TabIndex = 3
        '
        'frmComFreq
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(309, 525)
        Me.Controls.Add(Me.panelTop)
        Me.Controls.Add(Me.PanelBot)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmComFreq"
        Me.Text = "COM Frequency"
        Me.TopMost = True
        Me.GroupBox2.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.PanelBot.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        CType(Me.numRange, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel11.ResumeLayout(False)
        CType(Me.bsControllers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelTop.ResumeLayout(False)
        CType(Me.bsRadioStack, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnSwap As BtnRoundCorner
    Friend WithEvents btnOK As BtnRoundCorner
    Friend WithEvents btnBack As BtnRoundCorner
    Friend WithEvents btnFind As BtnRoundCorner
    Friend WithEvents Label5 As Label
    Friend WithEvents bsRadioStack As BindingSource
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents btnVolumeUp As Button
    Friend WithEvents btnVolumeDn As Button
    Friend WithEvents btnMute As Button
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents btn4 As BtnRoundCorner
    Friend WithEvents btn5 As BtnRoundCorner
    Friend WithEvents btn6 As BtnRoundCorner
    Friend WithEvents btn7 As BtnRoundCorner
    Friend WithEvents btn0 As BtnRoundCorner
    Friend WithEvents btn1 As BtnRoundCorner
    Friend WithEvents btn2 As BtnRoundCorner
    Friend WithEvents btn3 As BtnRoundCorner
    Friend WithEvents btn9 As BtnRoundCorner
    Friend WithEvents btn8 As BtnRoundCorner
    Friend WithEvents btnBackspace As BtnRoundCorner
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents btnCom1 As BtnRoundCorner
    Friend WithEvents btnCom2 As BtnRoundCorner
    Friend WithEvents Label2 As Label
    Friend WithEvents lblComChnl As Label
    Friend WithEvents PanelBot As Panel
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel5 As TableLayoutPanel
    Friend WithEvents btnSearchICAO As Button
    Friend WithEvents btnSearchNearest As Button
    Friend WithEvents TableLayoutPanel6 As TableLayoutPanel
    Friend WithEvents Label1 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents txtICAO As TextBox
    Friend WithEvents numRange As NumericUpDown
    Friend WithEvents cbFreqType As ComboBox
    Friend WithEvents TableLayoutPanel11 As TableLayoutPanel
    Friend WithEvents btnNextComFreq As BtnRoundCorner
    Friend WithEvents btnPrevComFreq As BtnRoundCorner
    Friend WithEvents bsControllers As BindingSource
    Friend WithEvents dispSearchFreq As Btn2LineDisplay
    Friend WithEvents btnGoSearch As BtnRoundCorner
    Friend WithEvents panelTop As Panel
    Friend WithEvents btnSetFreq As Button
    Friend WithEvents freqDisplaySTBY As Btn2LineDisplay
    Friend WithEvents freqDisplayActive As Btn2LineDisplay
    Friend WithEvents lblFreqEntry As Label
    Friend WithEvents pbVolume As ProgressBar
End Class
