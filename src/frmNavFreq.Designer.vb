<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNavFreq
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNavFreq))
        Me.btnSwap = New P2A2021.BtnRoundCorner()
        Me.btnOK = New P2A2021.BtnRoundCorner()
        Me.btnBack = New P2A2021.BtnRoundCorner()
        Me.btnFind = New P2A2021.BtnRoundCorner()
        Me.bsRadioStack = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label5 = New System.Windows.Forms.Label()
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
        Me.btnNav1 = New P2A2021.BtnRoundCorner()
        Me.btnNav2 = New P2A2021.BtnRoundCorner()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblNavChnl = New System.Windows.Forms.Label()
        Me.PanelBot = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnSearchICAO = New System.Windows.Forms.Button()
        Me.btnSearchNearest = New System.Windows.Forms.Button()
        Me.btnGoSearch = New P2A2021.BtnRoundCorner()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnNDBs = New System.Windows.Forms.Button()
        Me.btnVORs = New System.Windows.Forms.Button()
        Me.btnILS = New System.Windows.Forms.Button()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtICAO = New System.Windows.Forms.TextBox()
        Me.numRange = New System.Windows.Forms.NumericUpDown()
        Me.cbFreqType = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnNextNavFreq = New P2A2021.BtnRoundCorner()
        Me.btnPrevNavFreq = New P2A2021.BtnRoundCorner()
        Me.dispSearchFreq = New P2A2021.Btn2LineDisplay()
        Me.bsNavAids = New System.Windows.Forms.BindingSource(Me.components)
        Me.btnSetFreq = New System.Windows.Forms.Button()
        Me.panelTop = New System.Windows.Forms.Panel()
        Me.lblNewFreq = New System.Windows.Forms.Label()
        Me.freqDisplayActive = New P2A2021.Btn2LineDisplay()
        Me.freqDisplaySTBY = New P2A2021.Btn2LineDisplay()
        CType(Me.bsRadioStack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PanelBot.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        CType(Me.numRange, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel11.SuspendLayout()
        CType(Me.bsNavAids, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSwap
        '
        Me.btnSwap.BorderColor = System.Drawing.Color.Teal
        Me.btnSwap.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnSwap.BorderWidth = 2.0!
        Me.btnSwap.CornerRadius = 12
        Me.btnSwap.DrawBorder = False
        Me.btnSwap.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSwap.ForeColor = System.Drawing.Color.White
        Me.btnSwap.GradientBackColor = False
        Me.btnSwap.HelpText = Nothing
        Me.btnSwap.Image = Global.P2A2021.My.Resources.Resources.SwapArrow16_LtBlue
        Me.btnSwap.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSwap.Location = New System.Drawing.Point(130, 29)
        Me.btnSwap.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnSwap.Name = "btnSwap"
        Me.btnSwap.RepeatEnabled = False
        Me.btnSwap.RepeatInterval = 200
        Me.btnSwap.RepeatIntervalInitial = 400
        Me.btnSwap.ShadeColor = System.Drawing.Color.Empty
        Me.btnSwap.Size = New System.Drawing.Size(64, 47)
        Me.btnSwap.TabIndex = 35
        Me.btnSwap.Text = "SWAP"
        Me.btnSwap.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnSwap.TextColor = System.Drawing.Color.White
        Me.btnSwap.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnSwap.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnSwap.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSwap.TopText = Nothing
        Me.btnSwap.TopTextColor = System.Drawing.Color.White
        '
        'btnOK
        '
        Me.btnOK.BorderColor = System.Drawing.Color.Teal
        Me.btnOK.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnOK.BorderWidth = 2.0!
        Me.btnOK.CornerRadius = 12
        Me.btnOK.DrawBorder = False
        Me.btnOK.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.ForeColor = System.Drawing.Color.White
        Me.btnOK.GradientBackColor = False
        Me.btnOK.HelpText = Nothing
        Me.btnOK.Image = Global.P2A2021.My.Resources.Resources.Checkmark16
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnOK.Location = New System.Drawing.Point(60, 234)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.RepeatEnabled = False
        Me.btnOK.RepeatInterval = 200
        Me.btnOK.RepeatIntervalInitial = 400
        Me.btnOK.ShadeColor = System.Drawing.Color.Empty
        Me.btnOK.Size = New System.Drawing.Size(75, 47)
        Me.btnOK.TabIndex = 32
        Me.btnOK.Text = "OK"
        Me.btnOK.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnOK.TextColor = System.Drawing.Color.White
        Me.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnOK.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnOK.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.TopText = Nothing
        Me.btnOK.TopTextColor = System.Drawing.Color.White
        '
        'btnBack
        '
        Me.btnBack.BorderColor = System.Drawing.Color.Teal
        Me.btnBack.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnBack.BorderWidth = 2.0!
        Me.btnBack.CornerRadius = 12
        Me.btnBack.DrawBorder = False
        Me.btnBack.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBack.ForeColor = System.Drawing.Color.White
        Me.btnBack.GradientBackColor = False
        Me.btnBack.HelpText = Nothing
        Me.btnBack.Image = Global.P2A2021.My.Resources.Resources.btnUndo
        Me.btnBack.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBack.Location = New System.Drawing.Point(10, 296)
        Me.btnBack.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.RepeatEnabled = False
        Me.btnBack.RepeatInterval = 200
        Me.btnBack.RepeatIntervalInitial = 400
        Me.btnBack.ShadeColor = System.Drawing.Color.Empty
        Me.btnBack.Size = New System.Drawing.Size(75, 47)
        Me.btnBack.TabIndex = 31
        Me.btnBack.Text = "BACK"
        Me.btnBack.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnBack.TextColor = System.Drawing.Color.White
        Me.btnBack.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnBack.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnBack.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBack.TopText = Nothing
        Me.btnBack.TopTextColor = System.Drawing.Color.White
        '
        'btnFind
        '
        Me.btnFind.BorderColor = System.Drawing.Color.Teal
        Me.btnFind.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnFind.BorderWidth = 2.0!
        Me.btnFind.CornerRadius = 12
        Me.btnFind.DrawBorder = False
        Me.btnFind.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFind.ForeColor = System.Drawing.Color.White
        Me.btnFind.GradientBackColor = False
        Me.btnFind.HelpText = Nothing
        Me.btnFind.Image = Global.P2A2021.My.Resources.Resources.magnifier
        Me.btnFind.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnFind.Location = New System.Drawing.Point(94, 296)
        Me.btnFind.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.RepeatEnabled = False
        Me.btnFind.RepeatInterval = 200
        Me.btnFind.RepeatIntervalInitial = 400
        Me.btnFind.ShadeColor = System.Drawing.Color.Empty
        Me.btnFind.Size = New System.Drawing.Size(78, 47)
        Me.btnFind.TabIndex = 27
        Me.btnFind.Text = "LOOKUP"
        Me.btnFind.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnFind.TextColor = System.Drawing.Color.White
        Me.btnFind.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnFind.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnFind.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFind.TopText = Nothing
        Me.btnFind.TopTextColor = System.Drawing.Color.White
        '
        'bsRadioStack
        '
        Me.bsRadioStack.DataSource = GetType(P2A2021.simRadioStack)
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(214, 17)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 21)
        Me.Label5.TabIndex = 38
        Me.Label5.Text = "reentryALT"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(165, 142)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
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
        Me.btn4.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn4.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn7.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn7.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn0.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn0.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn1.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn1.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn2.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn2.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn3.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn3.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn9.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn9.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn8.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn8.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btnBackspace.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBackspace.ForeColor = System.Drawing.Color.White
        Me.btnBackspace.GradientBackColor = False
        Me.btnBackspace.HelpText = Nothing
        Me.btnBackspace.Image = Global.P2A2021.My.Resources.Resources.LeftArrow16TransLtBlue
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
        Me.btnBackspace.Text = "DEL"
        Me.btnBackspace.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnBackspace.TextColor = System.Drawing.Color.White
        Me.btnBackspace.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnBackspace.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnBackspace.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn6.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn6.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn5.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.btn5.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn5.TopText = Nothing
        Me.btn5.TopTextColor = System.Drawing.Color.White
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(10, 98)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GroupBox1.Size = New System.Drawing.Size(95, 63)
        Me.GroupBox1.TabIndex = 29
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "AVIONICS"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnNav1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnNav2, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(2, 14)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(91, 47)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'btnNav1
        '
        Me.btnNav1.BorderColor = System.Drawing.Color.Teal
        Me.btnNav1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnNav1.BorderWidth = 2.0!
        Me.btnNav1.CornerRadius = 12
        Me.btnNav1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnNav1.DrawBorder = False
        Me.btnNav1.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNav1.ForeColor = System.Drawing.Color.White
        Me.btnNav1.GradientBackColor = False
        Me.btnNav1.HelpText = Nothing
        Me.btnNav1.Image = Global.P2A2021.My.Resources.Resources.Indicator_Green
        Me.btnNav1.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnNav1.Location = New System.Drawing.Point(2, 2)
        Me.btnNav1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnNav1.Name = "btnNav1"
        Me.btnNav1.RepeatEnabled = False
        Me.btnNav1.RepeatInterval = 200
        Me.btnNav1.RepeatIntervalInitial = 400
        Me.btnNav1.ShadeColor = System.Drawing.Color.Empty
        Me.btnNav1.Size = New System.Drawing.Size(41, 43)
        Me.btnNav1.TabIndex = 3
        Me.btnNav1.Text = "NAV1"
        Me.btnNav1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnNav1.TextColor = System.Drawing.Color.White
        Me.btnNav1.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnNav1.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnNav1.TopFont = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNav1.TopText = Nothing
        Me.btnNav1.TopTextColor = System.Drawing.Color.White
        '
        'btnNav2
        '
        Me.btnNav2.BorderColor = System.Drawing.Color.Teal
        Me.btnNav2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnNav2.BorderWidth = 2.0!
        Me.btnNav2.CornerRadius = 12
        Me.btnNav2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnNav2.DrawBorder = False
        Me.btnNav2.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNav2.ForeColor = System.Drawing.Color.White
        Me.btnNav2.GradientBackColor = False
        Me.btnNav2.HelpText = Nothing
        Me.btnNav2.Image = CType(resources.GetObject("btnNav2.Image"), System.Drawing.Image)
        Me.btnNav2.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnNav2.Location = New System.Drawing.Point(47, 2)
        Me.btnNav2.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnNav2.Name = "btnNav2"
        Me.btnNav2.RepeatEnabled = False
        Me.btnNav2.RepeatInterval = 200
        Me.btnNav2.RepeatIntervalInitial = 400
        Me.btnNav2.ShadeColor = System.Drawing.Color.Empty
        Me.btnNav2.Size = New System.Drawing.Size(42, 43)
        Me.btnNav2.TabIndex = 2
        Me.btnNav2.Text = "NAV2"
        Me.btnNav2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnNav2.TextColor = System.Drawing.Color.White
        Me.btnNav2.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnNav2.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnNav2.TopFont = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNav2.TopText = Nothing
        Me.btnNav2.TopTextColor = System.Drawing.Color.White
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(13, 17)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 21)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "EMPTYLOADED"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNavChnl
        '
        Me.lblNavChnl.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblNavChnl.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNavChnl.ForeColor = System.Drawing.Color.White
        Me.lblNavChnl.Location = New System.Drawing.Point(0, 0)
        Me.lblNavChnl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblNavChnl.Name = "lblNavChnl"
        Me.lblNavChnl.Size = New System.Drawing.Size(326, 24)
        Me.lblNavChnl.TabIndex = 26
        Me.lblNavChnl.Text = "Navigation Channel"
        Me.lblNavChnl.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PanelBot
        '
        Me.PanelBot.Controls.Add(Me.TableLayoutPanel4)
        Me.PanelBot.Controls.Add(Me.TableLayoutPanel11)
        Me.PanelBot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBot.Location = New System.Drawing.Point(0, 361)
        Me.PanelBot.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.PanelBot.Name = "PanelBot"
        Me.PanelBot.Size = New System.Drawing.Size(326, 179)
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
        Me.TableLayoutPanel4.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 2
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(326, 123)
        Me.TableLayoutPanel4.TabIndex = 9
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 4
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.btnSearchICAO, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btnSearchNearest, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btnGoSearch, 3, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.TableLayoutPanel7, 2, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(2, 84)
        Me.TableLayoutPanel5.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(322, 37)
        Me.TableLayoutPanel5.TabIndex = 0
        '
        'btnSearchICAO
        '
        Me.btnSearchICAO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSearchICAO.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSearchICAO.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearchICAO.ForeColor = System.Drawing.Color.Aqua
        Me.btnSearchICAO.Location = New System.Drawing.Point(63, 2)
        Me.btnSearchICAO.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnSearchICAO.Name = "btnSearchICAO"
        Me.btnSearchICAO.Size = New System.Drawing.Size(57, 33)
        Me.btnSearchICAO.TabIndex = 1
        Me.btnSearchICAO.Text = "ICAO"
        Me.btnSearchICAO.UseVisualStyleBackColor = True
        '
        'btnSearchNearest
        '
        Me.btnSearchNearest.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSearchNearest.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSearchNearest.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearchNearest.ForeColor = System.Drawing.Color.Aqua
        Me.btnSearchNearest.Location = New System.Drawing.Point(2, 2)
        Me.btnSearchNearest.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnSearchNearest.Name = "btnSearchNearest"
        Me.btnSearchNearest.Size = New System.Drawing.Size(57, 33)
        Me.btnSearchNearest.TabIndex = 0
        Me.btnSearchNearest.Text = "NEAREST"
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
        Me.btnGoSearch.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGoSearch.ForeColor = System.Drawing.Color.White
        Me.btnGoSearch.GradientBackColor = False
        Me.btnGoSearch.HelpText = Nothing
        Me.btnGoSearch.Image = Global.P2A2021.My.Resources.Resources.magnifier
        Me.btnGoSearch.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnGoSearch.Location = New System.Drawing.Point(247, 2)
        Me.btnGoSearch.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnGoSearch.Name = "btnGoSearch"
        Me.btnGoSearch.RepeatEnabled = False
        Me.btnGoSearch.RepeatInterval = 200
        Me.btnGoSearch.RepeatIntervalInitial = 400
        Me.btnGoSearch.ShadeColor = System.Drawing.Color.Empty
        Me.btnGoSearch.Size = New System.Drawing.Size(73, 33)
        Me.btnGoSearch.TabIndex = 28
        Me.btnGoSearch.Text = "SEARCH"
        Me.btnGoSearch.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnGoSearch.TextColor = System.Drawing.Color.White
        Me.btnGoSearch.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnGoSearch.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnGoSearch.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGoSearch.TopText = Nothing
        Me.btnGoSearch.TopTextColor = System.Drawing.Color.White
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.ColumnCount = 5
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel7.Controls.Add(Me.btnNDBs, 2, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.btnVORs, 1, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.btnILS, 3, 0)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(124, 2)
        Me.TableLayoutPanel7.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 1
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(119, 33)
        Me.TableLayoutPanel7.TabIndex = 29
        '
        'btnNDBs
        '
        Me.btnNDBs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnNDBs.FlatAppearance.BorderSize = 0
        Me.btnNDBs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNDBs.Font = New System.Drawing.Font("Arial", 4.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNDBs.ForeColor = System.Drawing.Color.White
        Me.btnNDBs.Image = Global.P2A2021.My.Resources.Resources.NDBBlue16LtBlue
        Me.btnNDBs.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnNDBs.Location = New System.Drawing.Point(42, 2)
        Me.btnNDBs.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnNDBs.Name = "btnNDBs"
        Me.btnNDBs.Size = New System.Drawing.Size(34, 29)
        Me.btnNDBs.TabIndex = 7
        Me.btnNDBs.Text = "NDB"
        Me.btnNDBs.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnNDBs.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnNDBs.UseVisualStyleBackColor = True
        '
        'btnVORs
        '
        Me.btnVORs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnVORs.FlatAppearance.BorderSize = 0
        Me.btnVORs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVORs.Font = New System.Drawing.Font("Arial", 4.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVORs.ForeColor = System.Drawing.Color.White
        Me.btnVORs.Image = CType(resources.GetObject("btnVORs.Image"), System.Drawing.Image)
        Me.btnVORs.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnVORs.Location = New System.Drawing.Point(4, 2)
        Me.btnVORs.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnVORs.Name = "btnVORs"
        Me.btnVORs.Size = New System.Drawing.Size(34, 29)
        Me.btnVORs.TabIndex = 6
        Me.btnVORs.Text = "VOR"
        Me.btnVORs.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnVORs.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnVORs.UseVisualStyleBackColor = True
        '
        'btnILS
        '
        Me.btnILS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnILS.FlatAppearance.BorderSize = 0
        Me.btnILS.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnILS.Font = New System.Drawing.Font("Arial", 4.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnILS.ForeColor = System.Drawing.Color.White
        Me.btnILS.Image = Global.P2A2021.My.Resources.Resources.Charts16
        Me.btnILS.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnILS.Location = New System.Drawing.Point(80, 2)
        Me.btnILS.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnILS.Name = "btnILS"
        Me.btnILS.Size = New System.Drawing.Size(34, 29)
        Me.btnILS.TabIndex = 9
        Me.btnILS.Text = "ILS"
        Me.btnILS.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnILS.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnILS.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 3
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 26.60098!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 73.39902!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 44.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.Label7, 0, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.Label6, 0, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.txtICAO, 1, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.numRange, 1, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.cbFreqType, 1, 2)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(2, 2)
        Me.TableLayoutPanel6.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 3
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(322, 78)
        Me.TableLayoutPanel6.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(2, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 26)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "ICAO:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(2, 52)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(69, 26)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Show"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(2, 26)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 26)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Range:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtICAO
        '
        Me.txtICAO.BackColor = System.Drawing.Color.Black
        Me.txtICAO.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtICAO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtICAO.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtICAO.ForeColor = System.Drawing.Color.Aqua
        Me.txtICAO.Location = New System.Drawing.Point(75, 2)
        Me.txtICAO.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtICAO.Name = "txtICAO"
        Me.txtICAO.Size = New System.Drawing.Size(200, 20)
        Me.txtICAO.TabIndex = 3
        '
        'numRange
        '
        Me.numRange.BackColor = System.Drawing.Color.Black
        Me.numRange.Dock = System.Windows.Forms.DockStyle.Left
        Me.numRange.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numRange.ForeColor = System.Drawing.Color.Aqua
        Me.numRange.Increment = New Decimal(New Integer() {25, 0, 0, 0})
        Me.numRange.Location = New System.Drawing.Point(75, 28)
        Me.numRange.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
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
        Me.cbFreqType.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFreqType.ForeColor = System.Drawing.Color.Aqua
        Me.cbFreqType.FormattingEnabled = True
        Me.cbFreqType.Items.AddRange(New Object() {"ILS", "NDB", "VOR"})
        Me.cbFreqType.Location = New System.Drawing.Point(75, 54)
        Me.cbFreqType.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.cbFreqType.Name = "cbFreqType"
        Me.cbFreqType.Size = New System.Drawing.Size(200, 21)
        Me.cbFreqType.TabIndex = 5
        '
        'TableLayoutPanel11
        '
        Me.TableLayoutPanel11.ColumnCount = 4
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel11.Controls.Add(Me.btnNextNavFreq, 2, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.btnPrevNavFreq, 0, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.dispSearchFreq, 1, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.btnSetFreq, 3, 0)
        Me.TableLayoutPanel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel11.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel11.Name = "TableLayoutPanel11"
        Me.TableLayoutPanel11.RowCount = 1
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel11.Size = New System.Drawing.Size(326, 56)
        Me.TableLayoutPanel11.TabIndex = 8
        '
        'btnNextNavFreq
        '
        Me.btnNextNavFreq.BorderColor = System.Drawing.Color.Empty
        Me.btnNextNavFreq.BorderWidth = 0.0!
        Me.btnNextNavFreq.CornerRadius = 1
        Me.btnNextNavFreq.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnNextNavFreq.DrawBorder = False
        Me.btnNextNavFreq.GradientBackColor = False
        Me.btnNextNavFreq.HelpText = Nothing
        Me.btnNextNavFreq.Image = Global.P2A2021.My.Resources.Resources.RightArrow16TransLtBlue
        Me.btnNextNavFreq.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnNextNavFreq.Location = New System.Drawing.Point(231, 3)
        Me.btnNextNavFreq.Name = "btnNextNavFreq"
        Me.btnNextNavFreq.RepeatEnabled = False
        Me.btnNextNavFreq.RepeatInterval = 200
        Me.btnNextNavFreq.RepeatIntervalInitial = 400
        Me.btnNextNavFreq.ShadeColor = System.Drawing.Color.Transparent
        Me.btnNextNavFreq.Size = New System.Drawing.Size(32, 50)
        Me.btnNextNavFreq.TabIndex = 14
        Me.btnNextNavFreq.Text = Nothing
        Me.btnNextNavFreq.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnNextNavFreq.TextColor = System.Drawing.Color.White
        Me.btnNextNavFreq.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnNextNavFreq.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnNextNavFreq.TopFont = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNextNavFreq.TopText = Nothing
        Me.btnNextNavFreq.TopTextColor = System.Drawing.Color.White
        '
        'btnPrevNavFreq
        '
        Me.btnPrevNavFreq.BorderColor = System.Drawing.Color.Empty
        Me.btnPrevNavFreq.BorderWidth = 0.0!
        Me.btnPrevNavFreq.CornerRadius = 1
        Me.btnPrevNavFreq.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPrevNavFreq.DrawBorder = False
        Me.btnPrevNavFreq.GradientBackColor = False
        Me.btnPrevNavFreq.HelpText = Nothing
        Me.btnPrevNavFreq.Image = Global.P2A2021.My.Resources.Resources.LeftArrow16TransLtBlue
        Me.btnPrevNavFreq.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPrevNavFreq.Location = New System.Drawing.Point(3, 3)
        Me.btnPrevNavFreq.Name = "btnPrevNavFreq"
        Me.btnPrevNavFreq.RepeatEnabled = False
        Me.btnPrevNavFreq.RepeatInterval = 200
        Me.btnPrevNavFreq.RepeatIntervalInitial = 400
        Me.btnPrevNavFreq.ShadeColor = System.Drawing.Color.Transparent
        Me.btnPrevNavFreq.Size = New System.Drawing.Size(32, 50)
        Me.btnPrevNavFreq.TabIndex = 13
        Me.btnPrevNavFreq.Text = Nothing
        Me.btnPrevNavFreq.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPrevNavFreq.TextColor = System.Drawing.Color.White
        Me.btnPrevNavFreq.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnPrevNavFreq.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnPrevNavFreq.TopFont = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrevNavFreq.TopText = Nothing
        Me.btnPrevNavFreq.TopTextColor = System.Drawing.Color.White
        '
        'dispSearchFreq
        '
        Me.dispSearchFreq.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispSearchFreq.BotFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispSearchFreq.BotHeightPercent = 50
        Me.dispSearchFreq.BotText = "VOR"
        Me.dispSearchFreq.BotTextColor = System.Drawing.Color.White
        Me.dispSearchFreq.DataBindings.Add(New System.Windows.Forms.Binding("BotText", Me.bsNavAids, "FullName", True))
        Me.dispSearchFreq.DataBindings.Add(New System.Windows.Forms.Binding("TopText", Me.bsNavAids, "Frequency", True))
        Me.dispSearchFreq.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dispSearchFreq.Location = New System.Drawing.Point(40, 2)
        Me.dispSearchFreq.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.dispSearchFreq.Name = "dispSearchFreq"
        Me.dispSearchFreq.Size = New System.Drawing.Size(186, 52)
        Me.dispSearchFreq.TabIndex = 15
        Me.dispSearchFreq.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispSearchFreq.TopFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispSearchFreq.TopHeightPercent = 50
        Me.dispSearchFreq.TopText = "110.77"
        Me.dispSearchFreq.TopTextColor = System.Drawing.Color.Aqua
        '
        'bsNavAids
        '
        Me.bsNavAids.DataSource = GetType(P2A2021.FreqDisplay)
        '
        'btnSetFreq
        '
        Me.btnSetFreq.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSetFreq.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSetFreq.ForeColor = System.Drawing.Color.Aqua
        Me.btnSetFreq.Image = Global.P2A2021.My.Resources.Resources.Checkmark16
        Me.btnSetFreq.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnSetFreq.Location = New System.Drawing.Point(268, 2)
        Me.btnSetFreq.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnSetFreq.Name = "btnSetFreq"
        Me.btnSetFreq.Size = New System.Drawing.Size(56, 52)
        Me.btnSetFreq.TabIndex = 16
        Me.btnSetFreq.Text = "OK"
        Me.btnSetFreq.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnSetFreq.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnSetFreq.UseVisualStyleBackColor = True
        '
        'panelTop
        '
        Me.panelTop.Controls.Add(Me.lblNewFreq)
        Me.panelTop.Controls.Add(Me.freqDisplayActive)
        Me.panelTop.Controls.Add(Me.freqDisplaySTBY)
        Me.panelTop.Controls.Add(Me.btnOK)
        Me.panelTop.Controls.Add(Me.btnSwap)
        Me.panelTop.Controls.Add(Me.btnFind)
        Me.panelTop.Controls.Add(Me.btnBack)
        Me.panelTop.Controls.Add(Me.Label2)
        Me.panelTop.Controls.Add(Me.TableLayoutPanel2)
        Me.panelTop.Controls.Add(Me.GroupBox1)
        Me.panelTop.Controls.Add(Me.lblNavChnl)
        Me.panelTop.Controls.Add(Me.Label5)
        Me.panelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelTop.Location = New System.Drawing.Point(0, 0)
        Me.panelTop.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.panelTop.Name = "panelTop"
        Me.panelTop.Size = New System.Drawing.Size(326, 347)
        Me.panelTop.TabIndex = 2
        '
        'lblNewFreq
        '
        Me.lblNewFreq.BackColor = System.Drawing.Color.Aqua
        Me.lblNewFreq.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNewFreq.Location = New System.Drawing.Point(210, 112)
        Me.lblNewFreq.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblNewFreq.Name = "lblNewFreq"
        Me.lblNewFreq.Size = New System.Drawing.Size(75, 19)
        Me.lblNewFreq.TabIndex = 41
        Me.lblNewFreq.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'freqDisplayActive
        '
        Me.freqDisplayActive.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.freqDisplayActive.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.freqDisplayActive.BotFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.freqDisplayActive.BotHeightPercent = 50
        Me.freqDisplayActive.BotText = "Label2"
        Me.freqDisplayActive.BotTextColor = System.Drawing.Color.White
        Me.freqDisplayActive.DataBindings.Add(New System.Windows.Forms.Binding("TopText", Me.bsRadioStack, "ActiveNavFreq", True))
        Me.freqDisplayActive.DataBindings.Add(New System.Windows.Forms.Binding("BotText", Me.bsRadioStack, "Null", True))
        Me.freqDisplayActive.Location = New System.Drawing.Point(9, 40)
        Me.freqDisplayActive.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.freqDisplayActive.Name = "freqDisplayActive"
        Me.freqDisplayActive.Size = New System.Drawing.Size(114, 52)
        Me.freqDisplayActive.TabIndex = 40
        Me.freqDisplayActive.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.freqDisplayActive.TopFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.freqDisplayActive.TopHeightPercent = 50
        Me.freqDisplayActive.TopText = "Label1"
        Me.freqDisplayActive.TopTextColor = System.Drawing.Color.Aqua
        '
        'freqDisplaySTBY
        '
        Me.freqDisplaySTBY.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.freqDisplaySTBY.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.freqDisplaySTBY.BotFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.freqDisplaySTBY.BotHeightPercent = 50
        Me.freqDisplaySTBY.BotText = "Label2"
        Me.freqDisplaySTBY.BotTextColor = System.Drawing.Color.White
        Me.freqDisplaySTBY.DataBindings.Add(New System.Windows.Forms.Binding("TopText", Me.bsRadioStack, "StbyNavFreq", True))
        Me.freqDisplaySTBY.DataBindings.Add(New System.Windows.Forms.Binding("BotText", Me.bsRadioStack, "Null", True))
        Me.freqDisplaySTBY.Location = New System.Drawing.Point(200, 40)
        Me.freqDisplaySTBY.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.freqDisplaySTBY.Name = "freqDisplaySTBY"
        Me.freqDisplaySTBY.Size = New System.Drawing.Size(114, 52)
        Me.freqDisplaySTBY.TabIndex = 39
        Me.freqDisplaySTBY.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.freqDisplaySTBY.TopFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.freqDisplaySTBY.TopHeightPercent = 50
        Me.freqDisplaySTBY.TopText = "Label1"
        Me.freqDisplaySTBY.TopTextColor = System.Drawing.Color.Aqua
        '
        'frmNavFreq
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(326, 540)
        Me.Controls.Add(Me.panelTop)
        Me.Controls.Add(Me.PanelBot)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Name = "frmNavFreq"
        Me.Text = "Set Navigation Frequency"
        Me.TopMost = True
        CType(Me.bsRadioStack, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.PanelBot.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        CType(Me.numRange, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel11.ResumeLayout(False)
        CType(Me.bsNavAids, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnSwap As BtnRoundCorner
    Friend WithEvents btnOK As BtnRoundCorner
    Friend WithEvents btnBack As BtnRoundCorner
    Friend WithEvents btnFind As BtnRoundCorner
    Friend WithEvents Label5 As Label
    Friend WithEvents bsRadioStack As BindingSource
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
    Friend WithEvents btnNav1 As BtnRoundCorner
    Friend WithEvents btnNav2 As BtnRoundCorner
    Friend WithEvents Label2 As Label
    Friend WithEvents lblNavChnl As Label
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
    Friend WithEvents btnNextNavFreq As BtnRoundCorner
    Friend WithEvents btnPrevNavFreq As BtnRoundCorner
    Friend WithEvents bsNavAids As BindingSource
    Friend WithEvents dispSearchFreq As Btn2LineDisplay
    Friend WithEvents btnGoSearch As BtnRoundCorner
    Friend WithEvents panelTop As Panel
    Friend WithEvents TableLayoutPanel7 As TableLayoutPanel
    Friend WithEvents btnVORs As Button
    Friend WithEvents btnNDBs As Button
    Friend WithEvents btnILS As Button
    Friend WithEvents btnSetFreq As Button
    Friend WithEvents freqDisplaySTBY As Btn2LineDisplay
    Friend WithEvents freqDisplayActive As Btn2LineDisplay
    Friend WithEvents lblNewFreq As Label
End Class
