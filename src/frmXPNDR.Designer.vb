<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmXPNDR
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
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmXPNDR))
        Me.btnVFR = New P2A2021.BtnRoundCorner()
        Me.btnFlightID = New P2A2021.BtnRoundCorner()
        Me.SimAcftBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblDisplay = New System.Windows.Forms.Label()
        Me.bsRadioStack = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btn4 = New P2A2021.BtnRoundCorner()
        Me.btn5 = New P2A2021.BtnRoundCorner()
        Me.btn6 = New P2A2021.BtnRoundCorner()
        Me.btn7 = New P2A2021.BtnRoundCorner()
        Me.btn0 = New P2A2021.BtnRoundCorner()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnON = New P2A2021.BtnRoundCorner()
        Me.btnALT = New P2A2021.BtnRoundCorner()
        Me.btnOFF = New P2A2021.BtnRoundCorner()
        Me.btnSTBY = New P2A2021.BtnRoundCorner()
        Me.btn1 = New P2A2021.BtnRoundCorner()
        Me.btn2 = New P2A2021.BtnRoundCorner()
        Me.btnBackspace = New P2A2021.BtnRoundCorner()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btn3 = New P2A2021.BtnRoundCorner()
        Me.btnOK = New P2A2021.BtnRoundCorner()
        Me.btnBack = New P2A2021.BtnRoundCorner()
        CType(Me.SimAcftBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.bsRadioStack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnVFR
        '
        Me.btnVFR.BorderColor = System.Drawing.Color.PowderBlue
        Me.btnVFR.BorderWidth = 5!
        Me.btnVFR.CornerRadius = 12
        Me.btnVFR.DrawBorder = True
        Me.btnVFR.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVFR.ForeColor = System.Drawing.Color.White
        Me.btnVFR.GradientBackColor = False
        Me.btnVFR.HelpText = Nothing
        Me.btnVFR.Image = Nothing
        Me.btnVFR.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnVFR.Location = New System.Drawing.Point(41, 43)
        Me.btnVFR.Name = "btnVFR"
        Me.btnVFR.RepeatEnabled = False
        Me.btnVFR.RepeatInterval = 200
        Me.btnVFR.RepeatIntervalInitial = 400
        Me.btnVFR.ShadeColor = System.Drawing.Color.Turquoise
        Me.btnVFR.Size = New System.Drawing.Size(99, 57)
        Me.btnVFR.TabIndex = 28
        Me.btnVFR.Text = "VFR"
        Me.btnVFR.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnVFR.TextColor = System.Drawing.Color.White
        Me.btnVFR.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnVFR.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnVFR.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVFR.TopText = Nothing
        Me.btnVFR.TopTextColor = System.Drawing.Color.White
        '
        'btnFlightID
        '
        Me.btnFlightID.BorderColor = System.Drawing.Color.PowderBlue
        Me.btnFlightID.BorderWidth = 5!
        Me.btnFlightID.CornerRadius = 12
        Me.btnFlightID.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.SimAcftBindingSource, "FlightTailNumber", True))
        Me.btnFlightID.DrawBorder = True
        Me.btnFlightID.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFlightID.GradientBackColor = True
        Me.btnFlightID.HelpText = Nothing
        Me.btnFlightID.Image = Nothing
        Me.btnFlightID.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnFlightID.Location = New System.Drawing.Point(155, 402)
        Me.btnFlightID.Name = "btnFlightID"
        Me.btnFlightID.RepeatEnabled = False
        Me.btnFlightID.RepeatInterval = 200
        Me.btnFlightID.RepeatIntervalInitial = 400
        Me.btnFlightID.ShadeColor = System.Drawing.Color.Empty
        Me.btnFlightID.Size = New System.Drawing.Size(150, 63)
        Me.btnFlightID.TabIndex = 35
        Me.btnFlightID.Text = "BtnRoundCorner1"
        Me.btnFlightID.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnFlightID.TextColor = System.Drawing.Color.White
        Me.btnFlightID.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnFlightID.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnFlightID.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFlightID.TopText = "XPDR Flight Tail ID"
        Me.btnFlightID.TopTextColor = System.Drawing.Color.White
        '
        'SimAcftBindingSource
        '
        Me.SimAcftBindingSource.DataSource = GetType(Global.P2A2021.simAcft)
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gray
        Me.Panel1.Controls.Add(Me.lblDisplay)
        Me.Panel1.Location = New System.Drawing.Point(171, 43)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(124, 57)
        Me.Panel1.TabIndex = 30
        '
        'lblDisplay
        '
        Me.lblDisplay.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDisplay.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsRadioStack, "TransponderCode", True))
        Me.lblDisplay.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisplay.Location = New System.Drawing.Point(22, 11)
        Me.lblDisplay.Name = "lblDisplay"
        Me.lblDisplay.Size = New System.Drawing.Size(80, 37)
        Me.lblDisplay.TabIndex = 0
        Me.lblDisplay.Text = "X-PDR"
        Me.lblDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'bsRadioStack
        '
        Me.bsRadioStack.DataSource = GetType(Global.P2A2021.simRadioStack)
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(462, 30)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Transponder Code"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btn4
        '
        Me.btn4.BorderColor = System.Drawing.Color.PowderBlue
        Me.btn4.BorderWidth = 5!
        Me.btn4.CornerRadius = 12
        Me.btn4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn4.DrawBorder = True
        Me.btn4.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn4.ForeColor = System.Drawing.Color.White
        Me.btn4.GradientBackColor = False
        Me.btn4.HelpText = Nothing
        Me.btn4.Image = Nothing
        Me.btn4.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn4.Location = New System.Drawing.Point(6, 64)
        Me.btn4.Margin = New System.Windows.Forms.Padding(6)
        Me.btn4.Name = "btn4"
        Me.btn4.RepeatEnabled = False
        Me.btn4.RepeatInterval = 200
        Me.btn4.RepeatIntervalInitial = 400
        Me.btn4.ShadeColor = System.Drawing.Color.Empty
        Me.btn4.Size = New System.Drawing.Size(65, 47)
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
        'btn5
        '
        Me.btn5.BorderColor = System.Drawing.Color.PowderBlue
        Me.btn5.BorderWidth = 5!
        Me.btn5.CornerRadius = 12
        Me.btn5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn5.DrawBorder = True
        Me.btn5.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn5.ForeColor = System.Drawing.Color.White
        Me.btn5.GradientBackColor = False
        Me.btn5.HelpText = Nothing
        Me.btn5.Image = Nothing
        Me.btn5.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn5.Location = New System.Drawing.Point(83, 64)
        Me.btn5.Margin = New System.Windows.Forms.Padding(6)
        Me.btn5.Name = "btn5"
        Me.btn5.RepeatEnabled = False
        Me.btn5.RepeatInterval = 200
        Me.btn5.RepeatIntervalInitial = 400
        Me.btn5.ShadeColor = System.Drawing.Color.Empty
        Me.btn5.Size = New System.Drawing.Size(65, 47)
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
        'btn6
        '
        Me.btn6.BorderColor = System.Drawing.Color.PowderBlue
        Me.btn6.BorderWidth = 5!
        Me.btn6.CornerRadius = 12
        Me.btn6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn6.DrawBorder = True
        Me.btn6.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn6.ForeColor = System.Drawing.Color.White
        Me.btn6.GradientBackColor = False
        Me.btn6.HelpText = Nothing
        Me.btn6.Image = Nothing
        Me.btn6.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn6.Location = New System.Drawing.Point(160, 64)
        Me.btn6.Margin = New System.Windows.Forms.Padding(6)
        Me.btn6.Name = "btn6"
        Me.btn6.RepeatEnabled = False
        Me.btn6.RepeatInterval = 200
        Me.btn6.RepeatIntervalInitial = 400
        Me.btn6.ShadeColor = System.Drawing.Color.Empty
        Me.btn6.Size = New System.Drawing.Size(65, 47)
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
        'btn7
        '
        Me.btn7.BorderColor = System.Drawing.Color.PowderBlue
        Me.btn7.BorderWidth = 5!
        Me.btn7.CornerRadius = 12
        Me.btn7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn7.DrawBorder = True
        Me.btn7.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn7.ForeColor = System.Drawing.Color.White
        Me.btn7.GradientBackColor = False
        Me.btn7.HelpText = Nothing
        Me.btn7.Image = Nothing
        Me.btn7.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn7.Location = New System.Drawing.Point(237, 64)
        Me.btn7.Margin = New System.Windows.Forms.Padding(6)
        Me.btn7.Name = "btn7"
        Me.btn7.RepeatEnabled = False
        Me.btn7.RepeatInterval = 200
        Me.btn7.RepeatIntervalInitial = 400
        Me.btn7.ShadeColor = System.Drawing.Color.Empty
        Me.btn7.Size = New System.Drawing.Size(67, 47)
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
        Me.btn0.BorderColor = System.Drawing.Color.PowderBlue
        Me.btn0.BorderWidth = 5!
        Me.btn0.CornerRadius = 12
        Me.btn0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn0.DrawBorder = True
        Me.btn0.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn0.ForeColor = System.Drawing.Color.White
        Me.btn0.GradientBackColor = False
        Me.btn0.HelpText = Nothing
        Me.btn0.Image = Nothing
        Me.btn0.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn0.Location = New System.Drawing.Point(6, 6)
        Me.btn0.Margin = New System.Windows.Forms.Padding(6)
        Me.btn0.Name = "btn0"
        Me.btn0.RepeatEnabled = False
        Me.btn0.RepeatInterval = 200
        Me.btn0.RepeatIntervalInitial = 400
        Me.btn0.ShadeColor = System.Drawing.Color.Empty
        Me.btn0.Size = New System.Drawing.Size(65, 46)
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(41, 280)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(383, 85)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Mode"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnON, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnALT, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnOFF, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSTBY, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 18)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(5)
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(377, 64)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'btnON
        '
        Me.btnON.BorderColor = System.Drawing.Color.PowderBlue
        Me.btnON.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnON.BorderWidth = 5!
        Me.btnON.CornerRadius = 12
        Me.btnON.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnON.DrawBorder = True
        Me.btnON.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnON.GradientBackColor = False
        Me.btnON.HelpText = Nothing
        Me.btnON.Image = CType(resources.GetObject("btnON.Image"), System.Drawing.Image)
        Me.btnON.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnON.Location = New System.Drawing.Point(190, 8)
        Me.btnON.Name = "btnON"
        Me.btnON.RepeatEnabled = False
        Me.btnON.RepeatInterval = 200
        Me.btnON.RepeatIntervalInitial = 400
        Me.btnON.ShadeColor = System.Drawing.Color.Empty
        Me.btnON.Size = New System.Drawing.Size(85, 48)
        Me.btnON.TabIndex = 5
        Me.btnON.Text = "ON"
        Me.btnON.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnON.TextColor = System.Drawing.Color.White
        Me.btnON.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnON.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnON.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnON.TopText = Nothing
        Me.btnON.TopTextColor = System.Drawing.Color.White
        '
        'btnALT
        '
        Me.btnALT.BorderColor = System.Drawing.Color.PowderBlue
        Me.btnALT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnALT.BorderWidth = 5!
        Me.btnALT.CornerRadius = 12
        Me.btnALT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnALT.DrawBorder = True
        Me.btnALT.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnALT.GradientBackColor = False
        Me.btnALT.HelpText = Nothing
        Me.btnALT.Image = CType(resources.GetObject("btnALT.Image"), System.Drawing.Image)
        Me.btnALT.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnALT.Location = New System.Drawing.Point(281, 8)
        Me.btnALT.Name = "btnALT"
        Me.btnALT.RepeatEnabled = False
        Me.btnALT.RepeatInterval = 200
        Me.btnALT.RepeatIntervalInitial = 400
        Me.btnALT.ShadeColor = System.Drawing.Color.Empty
        Me.btnALT.Size = New System.Drawing.Size(88, 48)
        Me.btnALT.TabIndex = 4
        Me.btnALT.Text = "ALT"
        Me.btnALT.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnALT.TextColor = System.Drawing.Color.White
        Me.btnALT.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnALT.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnALT.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnALT.TopText = Nothing
        Me.btnALT.TopTextColor = System.Drawing.Color.White
        '
        'btnOFF
        '
        Me.btnOFF.BorderColor = System.Drawing.Color.PowderBlue
        Me.btnOFF.BorderWidth = 5!
        Me.btnOFF.CornerRadius = 12
        Me.btnOFF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOFF.DrawBorder = True
        Me.btnOFF.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOFF.GradientBackColor = False
        Me.btnOFF.HelpText = Nothing
        Me.btnOFF.Image = Global.P2A2021.My.Resources.Resources.Indicator_Green
        Me.btnOFF.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnOFF.Location = New System.Drawing.Point(8, 8)
        Me.btnOFF.Name = "btnOFF"
        Me.btnOFF.RepeatEnabled = False
        Me.btnOFF.RepeatInterval = 200
        Me.btnOFF.RepeatIntervalInitial = 400
        Me.btnOFF.ShadeColor = System.Drawing.Color.Empty
        Me.btnOFF.Size = New System.Drawing.Size(85, 48)
        Me.btnOFF.TabIndex = 3
        Me.btnOFF.Text = "OFF"
        Me.btnOFF.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnOFF.TextColor = System.Drawing.Color.White
        Me.btnOFF.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnOFF.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnOFF.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOFF.TopText = Nothing
        Me.btnOFF.TopTextColor = System.Drawing.Color.White
        '
        'btnSTBY
        '
        Me.btnSTBY.BorderColor = System.Drawing.Color.PowderBlue
        Me.btnSTBY.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnSTBY.BorderWidth = 5!
        Me.btnSTBY.CornerRadius = 12
        Me.btnSTBY.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSTBY.DrawBorder = True
        Me.btnSTBY.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSTBY.GradientBackColor = False
        Me.btnSTBY.HelpText = Nothing
        Me.btnSTBY.Image = CType(resources.GetObject("btnSTBY.Image"), System.Drawing.Image)
        Me.btnSTBY.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSTBY.Location = New System.Drawing.Point(99, 8)
        Me.btnSTBY.Name = "btnSTBY"
        Me.btnSTBY.RepeatEnabled = False
        Me.btnSTBY.RepeatInterval = 200
        Me.btnSTBY.RepeatIntervalInitial = 400
        Me.btnSTBY.ShadeColor = System.Drawing.Color.Empty
        Me.btnSTBY.Size = New System.Drawing.Size(85, 48)
        Me.btnSTBY.TabIndex = 2
        Me.btnSTBY.Text = "STBY"
        Me.btnSTBY.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnSTBY.TextColor = System.Drawing.Color.White
        Me.btnSTBY.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnSTBY.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnSTBY.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSTBY.TopText = Nothing
        Me.btnSTBY.TopTextColor = System.Drawing.Color.White
        '
        'btn1
        '
        Me.btn1.BorderColor = System.Drawing.Color.PowderBlue
        Me.btn1.BorderWidth = 5!
        Me.btn1.CornerRadius = 12
        Me.btn1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn1.DrawBorder = True
        Me.btn1.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn1.ForeColor = System.Drawing.Color.White
        Me.btn1.GradientBackColor = False
        Me.btn1.HelpText = Nothing
        Me.btn1.Image = Nothing
        Me.btn1.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn1.Location = New System.Drawing.Point(83, 6)
        Me.btn1.Margin = New System.Windows.Forms.Padding(6)
        Me.btn1.Name = "btn1"
        Me.btn1.RepeatEnabled = False
        Me.btn1.RepeatInterval = 200
        Me.btn1.RepeatIntervalInitial = 400
        Me.btn1.ShadeColor = System.Drawing.Color.Empty
        Me.btn1.Size = New System.Drawing.Size(65, 46)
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
        Me.btn2.BorderColor = System.Drawing.Color.PowderBlue
        Me.btn2.BorderWidth = 5!
        Me.btn2.CornerRadius = 12
        Me.btn2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn2.DrawBorder = True
        Me.btn2.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn2.ForeColor = System.Drawing.Color.White
        Me.btn2.GradientBackColor = False
        Me.btn2.HelpText = Nothing
        Me.btn2.Image = Nothing
        Me.btn2.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn2.Location = New System.Drawing.Point(160, 6)
        Me.btn2.Margin = New System.Windows.Forms.Padding(6)
        Me.btn2.Name = "btn2"
        Me.btn2.RepeatEnabled = False
        Me.btn2.RepeatInterval = 200
        Me.btn2.RepeatIntervalInitial = 400
        Me.btn2.ShadeColor = System.Drawing.Color.Empty
        Me.btn2.Size = New System.Drawing.Size(65, 46)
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
        'btnBackspace
        '
        Me.btnBackspace.BorderColor = System.Drawing.Color.PowderBlue
        Me.btnBackspace.BorderWidth = 5!
        Me.btnBackspace.CornerRadius = 12
        Me.btnBackspace.DrawBorder = True
        Me.btnBackspace.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBackspace.ForeColor = System.Drawing.Color.White
        Me.btnBackspace.GradientBackColor = False
        Me.btnBackspace.HelpText = Nothing
        Me.btnBackspace.Image = Nothing
        Me.btnBackspace.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBackspace.Location = New System.Drawing.Point(325, 43)
        Me.btnBackspace.Name = "btnBackspace"
        Me.btnBackspace.RepeatEnabled = False
        Me.btnBackspace.RepeatInterval = 200
        Me.btnBackspace.RepeatIntervalInitial = 400
        Me.btnBackspace.ShadeColor = System.Drawing.Color.Turquoise
        Me.btnBackspace.Size = New System.Drawing.Size(99, 57)
        Me.btnBackspace.TabIndex = 29
        Me.btnBackspace.Text = "<Backspace"
        Me.btnBackspace.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnBackspace.TextColor = System.Drawing.Color.White
        Me.btnBackspace.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnBackspace.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnBackspace.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBackspace.TopText = Nothing
        Me.btnBackspace.TopTextColor = System.Drawing.Color.White
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.btn4, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btn5, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btn6, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btn7, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btn0, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btn1, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btn2, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btn3, 3, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(80, 136)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(310, 117)
        Me.TableLayoutPanel2.TabIndex = 32
        '
        'btn3
        '
        Me.btn3.BorderColor = System.Drawing.Color.PowderBlue
        Me.btn3.BorderWidth = 5!
        Me.btn3.CornerRadius = 12
        Me.btn3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn3.DrawBorder = True
        Me.btn3.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn3.ForeColor = System.Drawing.Color.White
        Me.btn3.GradientBackColor = False
        Me.btn3.HelpText = Nothing
        Me.btn3.Image = Nothing
        Me.btn3.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btn3.Location = New System.Drawing.Point(237, 6)
        Me.btn3.Margin = New System.Windows.Forms.Padding(6)
        Me.btn3.Name = "btn3"
        Me.btn3.RepeatEnabled = False
        Me.btn3.RepeatInterval = 200
        Me.btn3.RepeatIntervalInitial = 400
        Me.btn3.ShadeColor = System.Drawing.Color.Empty
        Me.btn3.Size = New System.Drawing.Size(67, 46)
        Me.btn3.TabIndex = 10
        Me.btn3.Text = "3"
        Me.btn3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn3.TextColor = System.Drawing.Color.White
        Me.btn3.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btn3.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btn3.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn3.TopText = Nothing
        Me.btn3.TopTextColor = System.Drawing.Color.White
        '
        'btnOK
        '
        Me.btnOK.BorderColor = System.Drawing.Color.PowderBlue
        Me.btnOK.BorderWidth = 5!
        Me.btnOK.CornerRadius = 12
        Me.btnOK.DrawBorder = True
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.GradientBackColor = True
        Me.btnOK.HelpText = Nothing
        Me.btnOK.Image = Global.P2A2021.My.Resources.Resources.Checkmark16
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnOK.Location = New System.Drawing.Point(325, 402)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.RepeatEnabled = False
        Me.btnOK.RepeatInterval = 200
        Me.btnOK.RepeatIntervalInitial = 400
        Me.btnOK.ShadeColor = System.Drawing.Color.Empty
        Me.btnOK.Size = New System.Drawing.Size(99, 57)
        Me.btnOK.TabIndex = 34
        Me.btnOK.Text = "OK"
        Me.btnOK.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnOK.TextColor = System.Drawing.Color.White
        Me.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnOK.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnOK.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.TopText = Nothing
        Me.btnOK.TopTextColor = System.Drawing.Color.White
        '
        'btnBack
        '
        Me.btnBack.BorderColor = System.Drawing.Color.PowderBlue
        Me.btnBack.BorderWidth = 5!
        Me.btnBack.CornerRadius = 12
        Me.btnBack.DrawBorder = True
        Me.btnBack.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBack.GradientBackColor = True
        Me.btnBack.HelpText = Nothing
        Me.btnBack.Image = Global.P2A2021.My.Resources.Resources.btnUndo
        Me.btnBack.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBack.Location = New System.Drawing.Point(41, 402)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.RepeatEnabled = False
        Me.btnBack.RepeatInterval = 200
        Me.btnBack.RepeatIntervalInitial = 400
        Me.btnBack.ShadeColor = System.Drawing.Color.Empty
        Me.btnBack.Size = New System.Drawing.Size(99, 57)
        Me.btnBack.TabIndex = 33
        Me.btnBack.Text = "Back"
        Me.btnBack.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnBack.TextColor = System.Drawing.Color.White
        Me.btnBack.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnBack.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnBack.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBack.TopText = Nothing
        Me.btnBack.TopTextColor = System.Drawing.Color.White
        '
        'frmXPNDR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(462, 510)
        Me.Controls.Add(Me.btnVFR)
        Me.Controls.Add(Me.btnFlightID)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnBackspace)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmXPNDR"
        Me.Text = "Transponder Dialog"
        CType(Me.SimAcftBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.bsRadioStack, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnVFR As BtnRoundCorner
    Friend WithEvents btnFlightID As BtnRoundCorner
    Friend WithEvents SimAcftBindingSource As BindingSource
    Friend WithEvents btnOK As BtnRoundCorner
    Friend WithEvents btnBack As BtnRoundCorner
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lblDisplay As Label
    Friend WithEvents bsRadioStack As BindingSource
    Friend WithEvents Label1 As Label
    Friend WithEvents btn4 As BtnRoundCorner
    Friend WithEvents btn5 As BtnRoundCorner
    Friend WithEvents btn6 As BtnRoundCorner
    Friend WithEvents btn7 As BtnRoundCorner
    Friend WithEvents btn0 As BtnRoundCorner
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents btnON As BtnRoundCorner
    Friend WithEvents btnALT As BtnRoundCorner
    Friend WithEvents btnOFF As BtnRoundCorner
    Friend WithEvents btnSTBY As BtnRoundCorner
    Friend WithEvents btn1 As BtnRoundCorner
    Friend WithEvents btn2 As BtnRoundCorner
    Friend WithEvents btnBackspace As BtnRoundCorner
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents btn3 As BtnRoundCorner
End Class
