Imports System.Windows.Forms
Imports System.Drawing

Partial Class frmAutoPilot
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAutoPilot))
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnOnTop = New System.Windows.Forms.Button()
        Me.dispHeading = New BtnRoundCorner()
        Me.bsRadioStack = New System.Windows.Forms.BindingSource(Me.components)
        Me.dispCourse = New BtnRoundCorner()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCourseValueDn = New BtnRoundCorner()
        Me.btnCourseSetToCurrent = New BtnRoundCorner()
        Me.btnCourseValueUp = New BtnRoundCorner()
        Me.dispIAS = New BtnRoundCorner()
        Me.dispAltitude = New BtnRoundCorner()
        Me.dispVS = New BtnRoundCorner()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnHeadingSetToCurrent = New BtnRoundCorner()
        Me.btnHeadingValueDn = New BtnRoundCorner()
        Me.btnHeadingValueUp = New BtnRoundCorner()
        Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnIASSetToCurrent = New BtnRoundCorner()
        Me.btnIASValueDn = New BtnRoundCorner()
        Me.btnIASValueUp = New BtnRoundCorner()
        Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnAltitudeSetToCurrent = New BtnRoundCorner()
        Me.btnAltitudeValueDn = New BtnRoundCorner()
        Me.btnAltitudeValueUp = New BtnRoundCorner()
        Me.TableLayoutPanel10 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnVSSetToCurrent = New BtnRoundCorner()
        Me.btnVSValueDn = New BtnRoundCorner()
        Me.btnVSValueUp = New BtnRoundCorner()
        Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnLevel = New BtnRoundCorner()
        Me.btnFltDir = New BtnRoundCorner()
        Me.btnAutopilotEngaged = New BtnRoundCorner()
        Me.btnHeadingEngaged = New BtnRoundCorner()
        Me.btnNavEngaged = New BtnRoundCorner()
        Me.btnApproachEngaged = New BtnRoundCorner()
        Me.btnAltitudeEngaged = New BtnRoundCorner()
        Me.btnVSEngaged = New BtnRoundCorner()
        Me.btnIASEngaged = New BtnRoundCorner()
        Me.btnVNAV = New BtnRoundCorner()
        Me.TableLayoutPanel4.SuspendLayout()
        CType(Me.bsRadioStack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.TableLayoutPanel8.SuspendLayout()
        Me.TableLayoutPanel9.SuspendLayout()
        Me.TableLayoutPanel10.SuspendLayout()
        Me.TableLayoutPanel11.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 6
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 363.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.btnOnTop, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.dispHeading, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.dispCourse, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel7, 1, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.dispIAS, 2, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.dispAltitude, 3, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.dispVS, 4, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel6, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel8, 2, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel9, 3, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel10, 4, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel11, 5, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 3
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(858, 118)
        Me.TableLayoutPanel4.TabIndex = 37
        '
        'btnOnTop
        '
        Me.btnOnTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOnTop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOnTop.Font = New System.Drawing.Font("Verdana", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOnTop.ForeColor = System.Drawing.Color.White
        Me.btnOnTop.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnOnTop.Location = New System.Drawing.Point(3, 88)
        Me.btnOnTop.Name = "btnOnTop"
        Me.btnOnTop.Size = New System.Drawing.Size(93, 27)
        Me.btnOnTop.TabIndex = 64
        Me.btnOnTop.Text = "On Top"
        Me.btnOnTop.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnOnTop.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnOnTop.UseVisualStyleBackColor = True
        '
        'dispHeading
        '
        Me.dispHeading.BorderColor = System.Drawing.Color.Empty
        Me.dispHeading.BorderWidth = 1.0!
        Me.dispHeading.CornerRadius = 10
        Me.dispHeading.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsRadioStack, "ApHeading", True))
        Me.dispHeading.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dispHeading.DrawBorder = False
        Me.dispHeading.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispHeading.ForeColor = System.Drawing.Color.White
        Me.dispHeading.GradientBackColor = True
        Me.dispHeading.HelpText = Nothing
        Me.dispHeading.Image = Nothing
        Me.dispHeading.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispHeading.Location = New System.Drawing.Point(4, 4)
        Me.dispHeading.Margin = New System.Windows.Forms.Padding(4)
        Me.dispHeading.Name = "dispHeading"
        Me.dispHeading.RepeatEnabled = False
        Me.dispHeading.RepeatInterval = 200
        Me.dispHeading.RepeatIntervalInitial = 0
        Me.dispHeading.ShadeColor = System.Drawing.Color.CornflowerBlue
        Me.dispHeading.Size = New System.Drawing.Size(91, 52)
        Me.dispHeading.TabIndex = 2
        Me.dispHeading.Text = Nothing
        Me.dispHeading.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.dispHeading.TextColor = System.Drawing.Color.White
        Me.dispHeading.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.dispHeading.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.dispHeading.TopFont = New System.Drawing.Font("Arial", 8.25!)
        Me.dispHeading.TopText = "Heading"
        Me.dispHeading.TopTextColor = System.Drawing.Color.White
        '
        'bsRadioStack
        '
        Me.bsRadioStack.DataSource = GetType(simRadioStack)
        '
        'dispCourse
        '
        Me.dispCourse.BorderColor = System.Drawing.Color.Empty
        Me.dispCourse.BorderWidth = 1.0!
        Me.dispCourse.CornerRadius = 10
        Me.dispCourse.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsRadioStack, "ApCourse", True))
        Me.dispCourse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dispCourse.DrawBorder = False
        Me.dispCourse.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispCourse.ForeColor = System.Drawing.Color.White
        Me.dispCourse.GradientBackColor = True
        Me.dispCourse.HelpText = Nothing
        Me.dispCourse.Image = Nothing
        Me.dispCourse.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispCourse.Location = New System.Drawing.Point(103, 4)
        Me.dispCourse.Margin = New System.Windows.Forms.Padding(4)
        Me.dispCourse.Name = "dispCourse"
        Me.dispCourse.RepeatEnabled = False
        Me.dispCourse.RepeatInterval = 200
        Me.dispCourse.RepeatIntervalInitial = 0
        Me.dispCourse.ShadeColor = System.Drawing.Color.CornflowerBlue
        Me.dispCourse.Size = New System.Drawing.Size(91, 52)
        Me.dispCourse.TabIndex = 53
        Me.dispCourse.Text = Nothing
        Me.dispCourse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.dispCourse.TextColor = System.Drawing.Color.White
        Me.dispCourse.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.dispCourse.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.dispCourse.TopFont = New System.Drawing.Font("Arial", 8.25!)
        Me.dispCourse.TopText = "Course"
        Me.dispCourse.TopTextColor = System.Drawing.Color.White
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.ColumnCount = 3
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel7.Controls.Add(Me.btnCourseValueDn, 0, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.btnCourseSetToCurrent, 1, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.btnCourseValueUp, 2, 0)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(103, 64)
        Me.TableLayoutPanel7.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 1
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(91, 17)
        Me.TableLayoutPanel7.TabIndex = 56
        '
        'btnCourseValueDn
        '
        Me.btnCourseValueDn.BorderColor = System.Drawing.Color.Empty
        Me.btnCourseValueDn.BorderWidth = 1.0!
        Me.btnCourseValueDn.CornerRadius = 15
        Me.btnCourseValueDn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCourseValueDn.DrawBorder = False
        Me.btnCourseValueDn.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCourseValueDn.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.btnCourseValueDn.GradientBackColor = False
        Me.btnCourseValueDn.HelpText = Nothing
        Me.btnCourseValueDn.Image = Global.P2A2021.My.Resources.Resources.LeftArrow16TransLtBlue
        Me.btnCourseValueDn.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCourseValueDn.Location = New System.Drawing.Point(0, 0)
        Me.btnCourseValueDn.Margin = New System.Windows.Forms.Padding(0)
        Me.btnCourseValueDn.Name = "btnCourseValueDn"
        Me.btnCourseValueDn.RepeatEnabled = True
        Me.btnCourseValueDn.RepeatInterval = 200
        Me.btnCourseValueDn.RepeatIntervalInitial = 0
        Me.btnCourseValueDn.ShadeColor = System.Drawing.Color.Empty
        Me.btnCourseValueDn.Size = New System.Drawing.Size(30, 17)
        Me.btnCourseValueDn.TabIndex = 46
        Me.btnCourseValueDn.Text = Nothing
        Me.btnCourseValueDn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCourseValueDn.TextColor = System.Drawing.Color.White
        Me.btnCourseValueDn.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnCourseValueDn.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCourseValueDn.TopFont = Nothing
        Me.btnCourseValueDn.TopText = Nothing
        Me.btnCourseValueDn.TopTextColor = System.Drawing.Color.White
        '
        'btnCourseSetToCurrent
        '
        Me.btnCourseSetToCurrent.BorderColor = System.Drawing.Color.Empty
        Me.btnCourseSetToCurrent.BorderWidth = 1.0!
        Me.btnCourseSetToCurrent.CornerRadius = 15
        Me.btnCourseSetToCurrent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCourseSetToCurrent.DrawBorder = False
        Me.btnCourseSetToCurrent.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCourseSetToCurrent.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.btnCourseSetToCurrent.GradientBackColor = False
        Me.btnCourseSetToCurrent.HelpText = Nothing
        Me.btnCourseSetToCurrent.Image = CType(resources.GetObject("btnCourseSetToCurrent.Image"), System.Drawing.Image)
        Me.btnCourseSetToCurrent.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCourseSetToCurrent.Location = New System.Drawing.Point(30, 0)
        Me.btnCourseSetToCurrent.Margin = New System.Windows.Forms.Padding(0)
        Me.btnCourseSetToCurrent.Name = "btnCourseSetToCurrent"
        Me.btnCourseSetToCurrent.RepeatEnabled = True
        Me.btnCourseSetToCurrent.RepeatInterval = 200
        Me.btnCourseSetToCurrent.RepeatIntervalInitial = 0
        Me.btnCourseSetToCurrent.ShadeColor = System.Drawing.Color.Empty
        Me.btnCourseSetToCurrent.Size = New System.Drawing.Size(30, 17)
        Me.btnCourseSetToCurrent.TabIndex = 51
        Me.btnCourseSetToCurrent.Text = Nothing
        Me.btnCourseSetToCurrent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCourseSetToCurrent.TextColor = System.Drawing.Color.White
        Me.btnCourseSetToCurrent.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnCourseSetToCurrent.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCourseSetToCurrent.TopFont = Nothing
        Me.btnCourseSetToCurrent.TopText = Nothing
        Me.btnCourseSetToCurrent.TopTextColor = System.Drawing.Color.White
        '
        'btnCourseValueUp
        '
        Me.btnCourseValueUp.BorderColor = System.Drawing.Color.Empty
        Me.btnCourseValueUp.BorderWidth = 1.0!
        Me.btnCourseValueUp.CornerRadius = 15
        Me.btnCourseValueUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCourseValueUp.DrawBorder = False
        Me.btnCourseValueUp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCourseValueUp.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.btnCourseValueUp.GradientBackColor = False
        Me.btnCourseValueUp.HelpText = Nothing
        Me.btnCourseValueUp.Image = Global.P2A2021.My.Resources.Resources.RightArrow16TransLtBlue
        Me.btnCourseValueUp.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCourseValueUp.Location = New System.Drawing.Point(60, 0)
        Me.btnCourseValueUp.Margin = New System.Windows.Forms.Padding(0)
        Me.btnCourseValueUp.Name = "btnCourseValueUp"
        Me.btnCourseValueUp.RepeatEnabled = True
        Me.btnCourseValueUp.RepeatInterval = 200
        Me.btnCourseValueUp.RepeatIntervalInitial = 0
        Me.btnCourseValueUp.ShadeColor = System.Drawing.Color.Empty
        Me.btnCourseValueUp.Size = New System.Drawing.Size(31, 17)
        Me.btnCourseValueUp.TabIndex = 42
        Me.btnCourseValueUp.Text = Nothing
        Me.btnCourseValueUp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCourseValueUp.TextColor = System.Drawing.Color.White
        Me.btnCourseValueUp.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnCourseValueUp.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCourseValueUp.TopFont = Nothing
        Me.btnCourseValueUp.TopText = Nothing
        Me.btnCourseValueUp.TopTextColor = System.Drawing.Color.White
        '
        'dispIAS
        '
        Me.dispIAS.BorderColor = System.Drawing.Color.Empty
        Me.dispIAS.BorderWidth = 1.0!
        Me.dispIAS.CornerRadius = 10
        Me.dispIAS.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsRadioStack, "ApIAS", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, "", "IasText"))
        Me.dispIAS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dispIAS.DrawBorder = False
        Me.dispIAS.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispIAS.ForeColor = System.Drawing.Color.White
        Me.dispIAS.GradientBackColor = True
        Me.dispIAS.HelpText = Nothing
        Me.dispIAS.Image = Nothing
        Me.dispIAS.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispIAS.Location = New System.Drawing.Point(202, 4)
        Me.dispIAS.Margin = New System.Windows.Forms.Padding(4)
        Me.dispIAS.Name = "dispIAS"
        Me.dispIAS.RepeatEnabled = False
        Me.dispIAS.RepeatInterval = 200
        Me.dispIAS.RepeatIntervalInitial = 0
        Me.dispIAS.ShadeColor = System.Drawing.Color.CornflowerBlue
        Me.dispIAS.Size = New System.Drawing.Size(91, 52)
        Me.dispIAS.TabIndex = 57
        Me.dispIAS.Text = Nothing
        Me.dispIAS.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.dispIAS.TextColor = System.Drawing.Color.White
        Me.dispIAS.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.dispIAS.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.dispIAS.TopFont = New System.Drawing.Font("Arial", 8.25!)
        Me.dispIAS.TopText = "Ias"
        Me.dispIAS.TopTextColor = System.Drawing.Color.White
        '
        'dispAltitude
        '
        Me.dispAltitude.BorderColor = System.Drawing.Color.Empty
        Me.dispAltitude.BorderWidth = 1.0!
        Me.dispAltitude.CornerRadius = 10
        Me.dispAltitude.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsRadioStack, "ApAltitude", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, "", "AltitudeText"))
        Me.dispAltitude.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dispAltitude.DrawBorder = False
        Me.dispAltitude.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispAltitude.ForeColor = System.Drawing.Color.White
        Me.dispAltitude.GradientBackColor = True
        Me.dispAltitude.HelpText = Nothing
        Me.dispAltitude.Image = Nothing
        Me.dispAltitude.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispAltitude.Location = New System.Drawing.Point(301, 4)
        Me.dispAltitude.Margin = New System.Windows.Forms.Padding(4)
        Me.dispAltitude.Name = "dispAltitude"
        Me.dispAltitude.RepeatEnabled = False
        Me.dispAltitude.RepeatInterval = 200
        Me.dispAltitude.RepeatIntervalInitial = 0
        Me.dispAltitude.ShadeColor = System.Drawing.Color.CornflowerBlue
        Me.dispAltitude.Size = New System.Drawing.Size(91, 52)
        Me.dispAltitude.TabIndex = 58
        Me.dispAltitude.Text = Nothing
        Me.dispAltitude.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.dispAltitude.TextColor = System.Drawing.Color.White
        Me.dispAltitude.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.dispAltitude.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.dispAltitude.TopFont = New System.Drawing.Font("Arial", 8.25!)
        Me.dispAltitude.TopText = "Altitude"
        Me.dispAltitude.TopTextColor = System.Drawing.Color.White
        '
        'dispVS
        '
        Me.dispVS.BorderColor = System.Drawing.Color.Empty
        Me.dispVS.BorderWidth = 1.0!
        Me.dispVS.CornerRadius = 10
        Me.dispVS.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsRadioStack, "ApVS", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, "", "VsText"))
        Me.dispVS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dispVS.DrawBorder = False
        Me.dispVS.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispVS.ForeColor = System.Drawing.Color.White
        Me.dispVS.GradientBackColor = True
        Me.dispVS.HelpText = Nothing
        Me.dispVS.Image = Nothing
        Me.dispVS.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispVS.Location = New System.Drawing.Point(400, 4)
        Me.dispVS.Margin = New System.Windows.Forms.Padding(4)
        Me.dispVS.Name = "dispVS"
        Me.dispVS.RepeatEnabled = False
        Me.dispVS.RepeatInterval = 200
        Me.dispVS.RepeatIntervalInitial = 0
        Me.dispVS.ShadeColor = System.Drawing.Color.CornflowerBlue
        Me.dispVS.Size = New System.Drawing.Size(91, 52)
        Me.dispVS.TabIndex = 59
        Me.dispVS.Text = Nothing
        Me.dispVS.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.dispVS.TextColor = System.Drawing.Color.White
        Me.dispVS.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.dispVS.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.dispVS.TopFont = New System.Drawing.Font("Arial", 8.25!)
        Me.dispVS.TopText = "VS"
        Me.dispVS.TopTextColor = System.Drawing.Color.White
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 3
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel6.Controls.Add(Me.btnHeadingSetToCurrent, 1, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.btnHeadingValueDn, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.btnHeadingValueUp, 2, 0)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(4, 64)
        Me.TableLayoutPanel6.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 1
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(91, 17)
        Me.TableLayoutPanel6.TabIndex = 51
        '
        'btnHeadingSetToCurrent
        '
        Me.btnHeadingSetToCurrent.BorderColor = System.Drawing.Color.Empty
        Me.btnHeadingSetToCurrent.BorderWidth = 1.0!
        Me.btnHeadingSetToCurrent.CornerRadius = 15
        Me.btnHeadingSetToCurrent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnHeadingSetToCurrent.DrawBorder = False
        Me.btnHeadingSetToCurrent.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHeadingSetToCurrent.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.btnHeadingSetToCurrent.GradientBackColor = False
        Me.btnHeadingSetToCurrent.HelpText = Nothing
        Me.btnHeadingSetToCurrent.Image = Global.P2A2021.My.Resources.Resources.control_pause_blue
        Me.btnHeadingSetToCurrent.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHeadingSetToCurrent.Location = New System.Drawing.Point(30, 0)
        Me.btnHeadingSetToCurrent.Margin = New System.Windows.Forms.Padding(0)
        Me.btnHeadingSetToCurrent.Name = "btnHeadingSetToCurrent"
        Me.btnHeadingSetToCurrent.RepeatEnabled = True
        Me.btnHeadingSetToCurrent.RepeatInterval = 200
        Me.btnHeadingSetToCurrent.RepeatIntervalInitial = 0
        Me.btnHeadingSetToCurrent.ShadeColor = System.Drawing.Color.Empty
        Me.btnHeadingSetToCurrent.Size = New System.Drawing.Size(30, 17)
        Me.btnHeadingSetToCurrent.TabIndex = 42
        Me.btnHeadingSetToCurrent.Text = Nothing
        Me.btnHeadingSetToCurrent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHeadingSetToCurrent.TextColor = System.Drawing.Color.White
        Me.btnHeadingSetToCurrent.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnHeadingSetToCurrent.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnHeadingSetToCurrent.TopFont = Nothing
        Me.btnHeadingSetToCurrent.TopText = Nothing
        Me.btnHeadingSetToCurrent.TopTextColor = System.Drawing.Color.White
        '
        'btnHeadingValueDn
        '
        Me.btnHeadingValueDn.BorderColor = System.Drawing.Color.Empty
        Me.btnHeadingValueDn.BorderWidth = 1.0!
        Me.btnHeadingValueDn.CornerRadius = 15
        Me.btnHeadingValueDn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnHeadingValueDn.DrawBorder = False
        Me.btnHeadingValueDn.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHeadingValueDn.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.btnHeadingValueDn.GradientBackColor = False
        Me.btnHeadingValueDn.HelpText = Nothing
        Me.btnHeadingValueDn.Image = Global.P2A2021.My.Resources.Resources.LeftArrow16TransLtBlue
        Me.btnHeadingValueDn.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHeadingValueDn.Location = New System.Drawing.Point(0, 0)
        Me.btnHeadingValueDn.Margin = New System.Windows.Forms.Padding(0)
        Me.btnHeadingValueDn.Name = "btnHeadingValueDn"
        Me.btnHeadingValueDn.RepeatEnabled = True
        Me.btnHeadingValueDn.RepeatInterval = 200
        Me.btnHeadingValueDn.RepeatIntervalInitial = 0
        Me.btnHeadingValueDn.ShadeColor = System.Drawing.Color.Empty
        Me.btnHeadingValueDn.Size = New System.Drawing.Size(30, 17)
        Me.btnHeadingValueDn.TabIndex = 40
        Me.btnHeadingValueDn.Text = Nothing
        Me.btnHeadingValueDn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHeadingValueDn.TextColor = System.Drawing.Color.White
        Me.btnHeadingValueDn.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnHeadingValueDn.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnHeadingValueDn.TopFont = Nothing
        Me.btnHeadingValueDn.TopText = Nothing
        Me.btnHeadingValueDn.TopTextColor = System.Drawing.Color.White
        '
        'btnHeadingValueUp
        '
        Me.btnHeadingValueUp.BorderColor = System.Drawing.Color.Empty
        Me.btnHeadingValueUp.BorderWidth = 1.0!
        Me.btnHeadingValueUp.CornerRadius = 15
        Me.btnHeadingValueUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnHeadingValueUp.DrawBorder = False
        Me.btnHeadingValueUp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHeadingValueUp.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.btnHeadingValueUp.GradientBackColor = False
        Me.btnHeadingValueUp.HelpText = Nothing
        Me.btnHeadingValueUp.Image = Global.P2A2021.My.Resources.Resources.RightArrow16TransLtBlue
        Me.btnHeadingValueUp.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHeadingValueUp.Location = New System.Drawing.Point(60, 0)
        Me.btnHeadingValueUp.Margin = New System.Windows.Forms.Padding(0)
        Me.btnHeadingValueUp.Name = "btnHeadingValueUp"
        Me.btnHeadingValueUp.RepeatEnabled = True
        Me.btnHeadingValueUp.RepeatInterval = 100
        Me.btnHeadingValueUp.RepeatIntervalInitial = 200
        Me.btnHeadingValueUp.ShadeColor = System.Drawing.Color.Empty
        Me.btnHeadingValueUp.Size = New System.Drawing.Size(31, 17)
        Me.btnHeadingValueUp.TabIndex = 41
        Me.btnHeadingValueUp.Text = Nothing
        Me.btnHeadingValueUp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHeadingValueUp.TextColor = System.Drawing.Color.White
        Me.btnHeadingValueUp.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnHeadingValueUp.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnHeadingValueUp.TopFont = Nothing
        Me.btnHeadingValueUp.TopText = Nothing
        Me.btnHeadingValueUp.TopTextColor = System.Drawing.Color.White
        '
        'TableLayoutPanel8
        '
        Me.TableLayoutPanel8.ColumnCount = 3
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel8.Controls.Add(Me.btnIASSetToCurrent, 1, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.btnIASValueDn, 0, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.btnIASValueUp, 2, 0)
        Me.TableLayoutPanel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel8.Location = New System.Drawing.Point(202, 64)
        Me.TableLayoutPanel8.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
        Me.TableLayoutPanel8.RowCount = 1
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel8.Size = New System.Drawing.Size(91, 17)
        Me.TableLayoutPanel8.TabIndex = 60
        '
        'btnIASSetToCurrent
        '
        Me.btnIASSetToCurrent.BorderColor = System.Drawing.Color.Empty
        Me.btnIASSetToCurrent.BorderWidth = 1.0!
        Me.btnIASSetToCurrent.CornerRadius = 15
        Me.btnIASSetToCurrent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnIASSetToCurrent.DrawBorder = False
        Me.btnIASSetToCurrent.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIASSetToCurrent.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.btnIASSetToCurrent.GradientBackColor = False
        Me.btnIASSetToCurrent.HelpText = Nothing
        Me.btnIASSetToCurrent.Image = Global.P2A2021.My.Resources.Resources.control_pause_blue
        Me.btnIASSetToCurrent.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnIASSetToCurrent.Location = New System.Drawing.Point(30, 0)
        Me.btnIASSetToCurrent.Margin = New System.Windows.Forms.Padding(0)
        Me.btnIASSetToCurrent.Name = "btnIASSetToCurrent"
        Me.btnIASSetToCurrent.RepeatEnabled = True
        Me.btnIASSetToCurrent.RepeatInterval = 200
        Me.btnIASSetToCurrent.RepeatIntervalInitial = 0
        Me.btnIASSetToCurrent.ShadeColor = System.Drawing.Color.Empty
        Me.btnIASSetToCurrent.Size = New System.Drawing.Size(30, 17)
        Me.btnIASSetToCurrent.TabIndex = 42
        Me.btnIASSetToCurrent.Text = Nothing
        Me.btnIASSetToCurrent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnIASSetToCurrent.TextColor = System.Drawing.Color.White
        Me.btnIASSetToCurrent.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnIASSetToCurrent.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnIASSetToCurrent.TopFont = Nothing
        Me.btnIASSetToCurrent.TopText = Nothing
        Me.btnIASSetToCurrent.TopTextColor = System.Drawing.Color.White
        '
        'btnIASValueDn
        '
        Me.btnIASValueDn.BorderColor = System.Drawing.Color.Empty
        Me.btnIASValueDn.BorderWidth = 1.0!
        Me.btnIASValueDn.CornerRadius = 15
        Me.btnIASValueDn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnIASValueDn.DrawBorder = False
        Me.btnIASValueDn.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIASValueDn.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.btnIASValueDn.GradientBackColor = False
        Me.btnIASValueDn.HelpText = Nothing
        Me.btnIASValueDn.Image = Global.P2A2021.My.Resources.Resources.LeftArrow16TransLtBlue
        Me.btnIASValueDn.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnIASValueDn.Location = New System.Drawing.Point(0, 0)
        Me.btnIASValueDn.Margin = New System.Windows.Forms.Padding(0)
        Me.btnIASValueDn.Name = "btnIASValueDn"
        Me.btnIASValueDn.RepeatEnabled = True
        Me.btnIASValueDn.RepeatInterval = 200
        Me.btnIASValueDn.RepeatIntervalInitial = 0
        Me.btnIASValueDn.ShadeColor = System.Drawing.Color.Empty
        Me.btnIASValueDn.Size = New System.Drawing.Size(30, 17)
        Me.btnIASValueDn.TabIndex = 40
        Me.btnIASValueDn.Text = Nothing
        Me.btnIASValueDn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnIASValueDn.TextColor = System.Drawing.Color.White
        Me.btnIASValueDn.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnIASValueDn.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnIASValueDn.TopFont = Nothing
        Me.btnIASValueDn.TopText = Nothing
        Me.btnIASValueDn.TopTextColor = System.Drawing.Color.White
        '
        'btnIASValueUp
        '
        Me.btnIASValueUp.BorderColor = System.Drawing.Color.Empty
        Me.btnIASValueUp.BorderWidth = 1.0!
        Me.btnIASValueUp.CornerRadius = 15
        Me.btnIASValueUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnIASValueUp.DrawBorder = False
        Me.btnIASValueUp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIASValueUp.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.btnIASValueUp.GradientBackColor = False
        Me.btnIASValueUp.HelpText = Nothing
        Me.btnIASValueUp.Image = Global.P2A2021.My.Resources.Resources.RightArrow16TransLtBlue
        Me.btnIASValueUp.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnIASValueUp.Location = New System.Drawing.Point(60, 0)
        Me.btnIASValueUp.Margin = New System.Windows.Forms.Padding(0)
        Me.btnIASValueUp.Name = "btnIASValueUp"
        Me.btnIASValueUp.RepeatEnabled = True
        Me.btnIASValueUp.RepeatInterval = 100
        Me.btnIASValueUp.RepeatIntervalInitial = 200
        Me.btnIASValueUp.ShadeColor = System.Drawing.Color.Empty
        Me.btnIASValueUp.Size = New System.Drawing.Size(31, 17)
        Me.btnIASValueUp.TabIndex = 41
        Me.btnIASValueUp.Text = Nothing
        Me.btnIASValueUp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnIASValueUp.TextColor = System.Drawing.Color.White
        Me.btnIASValueUp.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnIASValueUp.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnIASValueUp.TopFont = Nothing
        Me.btnIASValueUp.TopText = Nothing
        Me.btnIASValueUp.TopTextColor = System.Drawing.Color.White
        '
        'TableLayoutPanel9
        '
        Me.TableLayoutPanel9.ColumnCount = 3
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel9.Controls.Add(Me.btnAltitudeSetToCurrent, 1, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.btnAltitudeValueDn, 0, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.btnAltitudeValueUp, 2, 0)
        Me.TableLayoutPanel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel9.Location = New System.Drawing.Point(301, 64)
        Me.TableLayoutPanel9.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel9.Name = "TableLayoutPanel9"
        Me.TableLayoutPanel9.RowCount = 1
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel9.Size = New System.Drawing.Size(91, 17)
        Me.TableLayoutPanel9.TabIndex = 61
        '
        'btnAltitudeSetToCurrent
        '
        Me.btnAltitudeSetToCurrent.BorderColor = System.Drawing.Color.Empty
        Me.btnAltitudeSetToCurrent.BorderWidth = 1.0!
        Me.btnAltitudeSetToCurrent.CornerRadius = 15
        Me.btnAltitudeSetToCurrent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnAltitudeSetToCurrent.DrawBorder = False
        Me.btnAltitudeSetToCurrent.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAltitudeSetToCurrent.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.btnAltitudeSetToCurrent.GradientBackColor = False
        Me.btnAltitudeSetToCurrent.HelpText = Nothing
        Me.btnAltitudeSetToCurrent.Image = Global.P2A2021.My.Resources.Resources.control_pause_blue
        Me.btnAltitudeSetToCurrent.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAltitudeSetToCurrent.Location = New System.Drawing.Point(30, 0)
        Me.btnAltitudeSetToCurrent.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAltitudeSetToCurrent.Name = "btnAltitudeSetToCurrent"
        Me.btnAltitudeSetToCurrent.RepeatEnabled = True
        Me.btnAltitudeSetToCurrent.RepeatInterval = 200
        Me.btnAltitudeSetToCurrent.RepeatIntervalInitial = 0
        Me.btnAltitudeSetToCurrent.ShadeColor = System.Drawing.Color.Empty
        Me.btnAltitudeSetToCurrent.Size = New System.Drawing.Size(30, 17)
        Me.btnAltitudeSetToCurrent.TabIndex = 42
        Me.btnAltitudeSetToCurrent.Text = Nothing
        Me.btnAltitudeSetToCurrent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAltitudeSetToCurrent.TextColor = System.Drawing.Color.White
        Me.btnAltitudeSetToCurrent.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnAltitudeSetToCurrent.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAltitudeSetToCurrent.TopFont = Nothing
        Me.btnAltitudeSetToCurrent.TopText = Nothing
        Me.btnAltitudeSetToCurrent.TopTextColor = System.Drawing.Color.White
        '
        'btnAltitudeValueDn
        '
        Me.btnAltitudeValueDn.BorderColor = System.Drawing.Color.Empty
        Me.btnAltitudeValueDn.BorderWidth = 1.0!
        Me.btnAltitudeValueDn.CornerRadius = 15
        Me.btnAltitudeValueDn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnAltitudeValueDn.DrawBorder = False
        Me.btnAltitudeValueDn.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAltitudeValueDn.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.btnAltitudeValueDn.GradientBackColor = False
        Me.btnAltitudeValueDn.HelpText = Nothing
        Me.btnAltitudeValueDn.Image = Global.P2A2021.My.Resources.Resources.LeftArrow16TransLtBlue
        Me.btnAltitudeValueDn.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAltitudeValueDn.Location = New System.Drawing.Point(0, 0)
        Me.btnAltitudeValueDn.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAltitudeValueDn.Name = "btnAltitudeValueDn"
        Me.btnAltitudeValueDn.RepeatEnabled = True
        Me.btnAltitudeValueDn.RepeatInterval = 200
        Me.btnAltitudeValueDn.RepeatIntervalInitial = 0
        Me.btnAltitudeValueDn.ShadeColor = System.Drawing.Color.Empty
        Me.btnAltitudeValueDn.Size = New System.Drawing.Size(30, 17)
        Me.btnAltitudeValueDn.TabIndex = 40
        Me.btnAltitudeValueDn.Text = Nothing
        Me.btnAltitudeValueDn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAltitudeValueDn.TextColor = System.Drawing.Color.White
        Me.btnAltitudeValueDn.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnAltitudeValueDn.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAltitudeValueDn.TopFont = Nothing
        Me.btnAltitudeValueDn.TopText = Nothing
        Me.btnAltitudeValueDn.TopTextColor = System.Drawing.Color.White
        '
        'btnAltitudeValueUp
        '
        Me.btnAltitudeValueUp.BorderColor = System.Drawing.Color.Empty
        Me.btnAltitudeValueUp.BorderWidth = 1.0!
        Me.btnAltitudeValueUp.CornerRadius = 15
        Me.btnAltitudeValueUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnAltitudeValueUp.DrawBorder = False
        Me.btnAltitudeValueUp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAltitudeValueUp.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.btnAltitudeValueUp.GradientBackColor = False
        Me.btnAltitudeValueUp.HelpText = Nothing
        Me.btnAltitudeValueUp.Image = Global.P2A2021.My.Resources.Resources.RightArrow16TransLtBlue
        Me.btnAltitudeValueUp.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAltitudeValueUp.Location = New System.Drawing.Point(60, 0)
        Me.btnAltitudeValueUp.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAltitudeValueUp.Name = "btnAltitudeValueUp"
        Me.btnAltitudeValueUp.RepeatEnabled = True
        Me.btnAltitudeValueUp.RepeatInterval = 100
        Me.btnAltitudeValueUp.RepeatIntervalInitial = 200
        Me.btnAltitudeValueUp.ShadeColor = System.Drawing.Color.Empty
        Me.btnAltitudeValueUp.Size = New System.Drawing.Size(31, 17)
        Me.btnAltitudeValueUp.TabIndex = 41
        Me.btnAltitudeValueUp.Text = Nothing
        Me.btnAltitudeValueUp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAltitudeValueUp.TextColor = System.Drawing.Color.White
        Me.btnAltitudeValueUp.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnAltitudeValueUp.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAltitudeValueUp.TopFont = Nothing
        Me.btnAltitudeValueUp.TopText = Nothing
        Me.btnAltitudeValueUp.TopTextColor = System.Drawing.Color.White
        '
        'TableLayoutPanel10
        '
        Me.TableLayoutPanel10.ColumnCount = 3
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel10.Controls.Add(Me.btnVSSetToCurrent, 1, 0)
        Me.TableLayoutPanel10.Controls.Add(Me.btnVSValueDn, 0, 0)
        Me.TableLayoutPanel10.Controls.Add(Me.btnVSValueUp, 2, 0)
        Me.TableLayoutPanel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel10.Location = New System.Drawing.Point(400, 64)
        Me.TableLayoutPanel10.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel10.Name = "TableLayoutPanel10"
        Me.TableLayoutPanel10.RowCount = 1
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel10.Size = New System.Drawing.Size(91, 17)
        Me.TableLayoutPanel10.TabIndex = 62
        '
        'btnVSSetToCurrent
        '
        Me.btnVSSetToCurrent.BorderColor = System.Drawing.Color.Empty
        Me.btnVSSetToCurrent.BorderWidth = 1.0!
        Me.btnVSSetToCurrent.CornerRadius = 15
        Me.btnVSSetToCurrent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnVSSetToCurrent.DrawBorder = False
        Me.btnVSSetToCurrent.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVSSetToCurrent.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.btnVSSetToCurrent.GradientBackColor = False
        Me.btnVSSetToCurrent.HelpText = Nothing
        Me.btnVSSetToCurrent.Image = Global.P2A2021.My.Resources.Resources.control_pause_blue
        Me.btnVSSetToCurrent.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnVSSetToCurrent.Location = New System.Drawing.Point(30, 0)
        Me.btnVSSetToCurrent.Margin = New System.Windows.Forms.Padding(0)
        Me.btnVSSetToCurrent.Name = "btnVSSetToCurrent"
        Me.btnVSSetToCurrent.RepeatEnabled = True
        Me.btnVSSetToCurrent.RepeatInterval = 200
        Me.btnVSSetToCurrent.RepeatIntervalInitial = 0
        Me.btnVSSetToCurrent.ShadeColor = System.Drawing.Color.Empty
        Me.btnVSSetToCurrent.Size = New System.Drawing.Size(30, 17)
        Me.btnVSSetToCurrent.TabIndex = 42
        Me.btnVSSetToCurrent.Text = Nothing
        Me.btnVSSetToCurrent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnVSSetToCurrent.TextColor = System.Drawing.Color.White
        Me.btnVSSetToCurrent.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnVSSetToCurrent.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnVSSetToCurrent.TopFont = Nothing
        Me.btnVSSetToCurrent.TopText = Nothing
        Me.btnVSSetToCurrent.TopTextColor = System.Drawing.Color.White
        '
        'btnVSValueDn
        '
        Me.btnVSValueDn.BorderColor = System.Drawing.Color.Empty
        Me.btnVSValueDn.BorderWidth = 1.0!
        Me.btnVSValueDn.CornerRadius = 15
        Me.btnVSValueDn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnVSValueDn.DrawBorder = False
        Me.btnVSValueDn.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVSValueDn.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.btnVSValueDn.GradientBackColor = False
        Me.btnVSValueDn.HelpText = Nothing
        Me.btnVSValueDn.Image = Global.P2A2021.My.Resources.Resources.LeftArrow16TransLtBlue
        Me.btnVSValueDn.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnVSValueDn.Location = New System.Drawing.Point(0, 0)
        Me.btnVSValueDn.Margin = New System.Windows.Forms.Padding(0)
        Me.btnVSValueDn.Name = "btnVSValueDn"
        Me.btnVSValueDn.RepeatEnabled = True
        Me.btnVSValueDn.RepeatInterval = 200
        Me.btnVSValueDn.RepeatIntervalInitial = 0
        Me.btnVSValueDn.ShadeColor = System.Drawing.Color.Empty
        Me.btnVSValueDn.Size = New System.Drawing.Size(30, 17)
        Me.btnVSValueDn.TabIndex = 40
        Me.btnVSValueDn.Text = Nothing
        Me.btnVSValueDn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnVSValueDn.TextColor = System.Drawing.Color.White
        Me.btnVSValueDn.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnVSValueDn.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnVSValueDn.TopFont = Nothing
        Me.btnVSValueDn.TopText = Nothing
        Me.btnVSValueDn.TopTextColor = System.Drawing.Color.White
        '
        'btnVSValueUp
        '
        Me.btnVSValueUp.BorderColor = System.Drawing.Color.Empty
        Me.btnVSValueUp.BorderWidth = 1.0!
        Me.btnVSValueUp.CornerRadius = 15
        Me.btnVSValueUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnVSValueUp.DrawBorder = False
        Me.btnVSValueUp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVSValueUp.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.btnVSValueUp.GradientBackColor = False
        Me.btnVSValueUp.HelpText = Nothing
        Me.btnVSValueUp.Image = Global.P2A2021.My.Resources.Resources.RightArrow16TransLtBlue
        Me.btnVSValueUp.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnVSValueUp.Location = New System.Drawing.Point(60, 0)
        Me.btnVSValueUp.Margin = New System.Windows.Forms.Padding(0)
        Me.btnVSValueUp.Name = "btnVSValueUp"
        Me.btnVSValueUp.RepeatEnabled = True
        Me.btnVSValueUp.RepeatInterval = 100
        Me.btnVSValueUp.RepeatIntervalInitial = 200
        Me.btnVSValueUp.ShadeColor = System.Drawing.Color.Empty
        Me.btnVSValueUp.Size = New System.Drawing.Size(31, 17)
        Me.btnVSValueUp.TabIndex = 41
        Me.btnVSValueUp.Text = Nothing
        Me.btnVSValueUp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnVSValueUp.TextColor = System.Drawing.Color.White
        Me.btnVSValueUp.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnVSValueUp.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnVSValueUp.TopFont = Nothing
        Me.btnVSValueUp.TopText = Nothing
        Me.btnVSValueUp.TopTextColor = System.Drawing.Color.White
        '
        'TableLayoutPanel11
        '
        Me.TableLayoutPanel11.ColumnCount = 5
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel11.Controls.Add(Me.btnLevel, 0, 1)
        Me.TableLayoutPanel11.Controls.Add(Me.btnFltDir, 0, 1)
        Me.TableLayoutPanel11.Controls.Add(Me.btnAutopilotEngaged, 0, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.btnHeadingEngaged, 1, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.btnNavEngaged, 2, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.btnApproachEngaged, 2, 1)
        Me.TableLayoutPanel11.Controls.Add(Me.btnAltitudeEngaged, 3, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.btnVSEngaged, 3, 1)
        Me.TableLayoutPanel11.Controls.Add(Me.btnIASEngaged, 4, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.btnVNAV, 4, 1)
        Me.TableLayoutPanel11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel11.Location = New System.Drawing.Point(498, 3)
        Me.TableLayoutPanel11.Name = "TableLayoutPanel11"
        Me.TableLayoutPanel11.RowCount = 2
        Me.TableLayoutPanel4.SetRowSpan(Me.TableLayoutPanel11, 3)
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel11.Size = New System.Drawing.Size(357, 112)
        Me.TableLayoutPanel11.TabIndex = 63
        '
        'btnLevel
        '
        Me.btnLevel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnLevel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnLevel.BorderWidth = 3.0!
        Me.btnLevel.CornerRadius = 10
        Me.btnLevel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnLevel.DrawBorder = False
        Me.btnLevel.Font = New System.Drawing.Font("Verdana", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLevel.ForeColor = System.Drawing.Color.AliceBlue
        Me.btnLevel.GradientBackColor = False
        Me.btnLevel.HelpText = Nothing
        Me.btnLevel.Image = CType(resources.GetObject("btnLevel.Image"), System.Drawing.Image)
        Me.btnLevel.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnLevel.Location = New System.Drawing.Point(74, 59)
        Me.btnLevel.Name = "btnLevel"
        Me.btnLevel.RepeatEnabled = False
        Me.btnLevel.RepeatInterval = 200
        Me.btnLevel.RepeatIntervalInitial = 400
        Me.btnLevel.ShadeColor = System.Drawing.Color.Empty
        Me.btnLevel.Size = New System.Drawing.Size(65, 50)
        Me.btnLevel.TabIndex = 12
        Me.btnLevel.Text = "Level"
        Me.btnLevel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnLevel.TextColor = System.Drawing.Color.White
        Me.btnLevel.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnLevel.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnLevel.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLevel.TopText = Nothing
        Me.btnLevel.TopTextColor = System.Drawing.Color.White
        '
        'btnFltDir
        '
        Me.btnFltDir.BorderColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnFltDir.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnFltDir.BorderWidth = 3.0!
        Me.btnFltDir.CornerRadius = 10
        Me.btnFltDir.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnFltDir.DrawBorder = False
        Me.btnFltDir.Font = New System.Drawing.Font("Verdana", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFltDir.ForeColor = System.Drawing.Color.AliceBlue
        Me.btnFltDir.GradientBackColor = False
        Me.btnFltDir.HelpText = Nothing
        Me.btnFltDir.Image = CType(resources.GetObject("btnFltDir.Image"), System.Drawing.Image)
        Me.btnFltDir.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnFltDir.Location = New System.Drawing.Point(3, 59)
        Me.btnFltDir.Name = "btnFltDir"
        Me.btnFltDir.RepeatEnabled = False
        Me.btnFltDir.RepeatInterval = 200
        Me.btnFltDir.RepeatIntervalInitial = 400
        Me.btnFltDir.ShadeColor = System.Drawing.Color.Empty
        Me.btnFltDir.Size = New System.Drawing.Size(65, 50)
        Me.btnFltDir.TabIndex = 4
        Me.btnFltDir.Text = "F/D"
        Me.btnFltDir.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnFltDir.TextColor = System.Drawing.Color.White
        Me.btnFltDir.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnFltDir.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnFltDir.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFltDir.TopText = Nothing
        Me.btnFltDir.TopTextColor = System.Drawing.Color.White
        '
        'btnAutopilotEngaged
        '
        Me.btnAutopilotEngaged.BorderColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnAutopilotEngaged.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnAutopilotEngaged.BorderWidth = 3.0!
        Me.btnAutopilotEngaged.CornerRadius = 10
        Me.btnAutopilotEngaged.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnAutopilotEngaged.DrawBorder = False
        Me.btnAutopilotEngaged.Font = New System.Drawing.Font("Verdana", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAutopilotEngaged.ForeColor = System.Drawing.Color.AliceBlue
        Me.btnAutopilotEngaged.GradientBackColor = False
        Me.btnAutopilotEngaged.HelpText = Nothing
        Me.btnAutopilotEngaged.Image = CType(resources.GetObject("btnAutopilotEngaged.Image"), System.Drawing.Image)
        Me.btnAutopilotEngaged.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAutopilotEngaged.Location = New System.Drawing.Point(3, 3)
        Me.btnAutopilotEngaged.Name = "btnAutopilotEngaged"
        Me.btnAutopilotEngaged.RepeatEnabled = False
        Me.btnAutopilotEngaged.RepeatInterval = 200
        Me.btnAutopilotEngaged.RepeatIntervalInitial = 400
        Me.btnAutopilotEngaged.ShadeColor = System.Drawing.Color.Empty
        Me.btnAutopilotEngaged.Size = New System.Drawing.Size(65, 50)
        Me.btnAutopilotEngaged.TabIndex = 3
        Me.btnAutopilotEngaged.Text = "AP"
        Me.btnAutopilotEngaged.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAutopilotEngaged.TextColor = System.Drawing.Color.White
        Me.btnAutopilotEngaged.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnAutopilotEngaged.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAutopilotEngaged.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAutopilotEngaged.TopText = Nothing
        Me.btnAutopilotEngaged.TopTextColor = System.Drawing.Color.White
        '
        'btnHeadingEngaged
        '
        Me.btnHeadingEngaged.BorderColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnHeadingEngaged.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnHeadingEngaged.BorderWidth = 3.0!
        Me.btnHeadingEngaged.CornerRadius = 10
        Me.btnHeadingEngaged.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnHeadingEngaged.DrawBorder = False
        Me.btnHeadingEngaged.Font = New System.Drawing.Font("Verdana", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHeadingEngaged.ForeColor = System.Drawing.Color.AliceBlue
        Me.btnHeadingEngaged.GradientBackColor = False
        Me.btnHeadingEngaged.HelpText = Nothing
        Me.btnHeadingEngaged.Image = CType(resources.GetObject("btnHeadingEngaged.Image"), System.Drawing.Image)
        Me.btnHeadingEngaged.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHeadingEngaged.Location = New System.Drawing.Point(74, 3)
        Me.btnHeadingEngaged.Name = "btnHeadingEngaged"
        Me.btnHeadingEngaged.RepeatEnabled = False
        Me.btnHeadingEngaged.RepeatInterval = 200
        Me.btnHeadingEngaged.RepeatIntervalInitial = 400
        Me.btnHeadingEngaged.ShadeColor = System.Drawing.Color.Empty
        Me.btnHeadingEngaged.Size = New System.Drawing.Size(65, 50)
        Me.btnHeadingEngaged.TabIndex = 5
        Me.btnHeadingEngaged.Text = "Hdg"
        Me.btnHeadingEngaged.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnHeadingEngaged.TextColor = System.Drawing.Color.White
        Me.btnHeadingEngaged.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnHeadingEngaged.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnHeadingEngaged.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHeadingEngaged.TopText = Nothing
        Me.btnHeadingEngaged.TopTextColor = System.Drawing.Color.White
        '
        'btnNavEngaged
        '
        Me.btnNavEngaged.BorderColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnNavEngaged.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnNavEngaged.BorderWidth = 3.0!
        Me.btnNavEngaged.CornerRadius = 10
        Me.btnNavEngaged.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnNavEngaged.DrawBorder = False
        Me.btnNavEngaged.Font = New System.Drawing.Font("Verdana", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNavEngaged.ForeColor = System.Drawing.Color.AliceBlue
        Me.btnNavEngaged.GradientBackColor = False
        Me.btnNavEngaged.HelpText = Nothing
        Me.btnNavEngaged.Image = CType(resources.GetObject("btnNavEngaged.Image"), System.Drawing.Image)
        Me.btnNavEngaged.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnNavEngaged.Location = New System.Drawing.Point(145, 3)
        Me.btnNavEngaged.Name = "btnNavEngaged"
        Me.btnNavEngaged.RepeatEnabled = False
        Me.btnNavEngaged.RepeatInterval = 200
        Me.btnNavEngaged.RepeatIntervalInitial = 400
        Me.btnNavEngaged.ShadeColor = System.Drawing.Color.Empty
        Me.btnNavEngaged.Size = New System.Drawing.Size(65, 50)
        Me.btnNavEngaged.TabIndex = 7
        Me.btnNavEngaged.Text = "Nav "
        Me.btnNavEngaged.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnNavEngaged.TextColor = System.Drawing.Color.White
        Me.btnNavEngaged.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnNavEngaged.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnNavEngaged.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNavEngaged.TopText = Nothing
        Me.btnNavEngaged.TopTextColor = System.Drawing.Color.White
        '
        'btnApproachEngaged
        '
        Me.btnApproachEngaged.BorderColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnApproachEngaged.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnApproachEngaged.BorderWidth = 3.0!
        Me.btnApproachEngaged.CornerRadius = 10
        Me.btnApproachEngaged.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnApproachEngaged.DrawBorder = False
        Me.btnApproachEngaged.Font = New System.Drawing.Font("Verdana", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnApproachEngaged.ForeColor = System.Drawing.Color.AliceBlue
        Me.btnApproachEngaged.GradientBackColor = False
        Me.btnApproachEngaged.HelpText = Nothing
        Me.btnApproachEngaged.Image = CType(resources.GetObject("btnApproachEngaged.Image"), System.Drawing.Image)
        Me.btnApproachEngaged.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnApproachEngaged.Location = New System.Drawing.Point(145, 59)
        Me.btnApproachEngaged.Name = "btnApproachEngaged"
        Me.btnApproachEngaged.RepeatEnabled = False
        Me.btnApproachEngaged.RepeatInterval = 200
        Me.btnApproachEngaged.RepeatIntervalInitial = 400
        Me.btnApproachEngaged.ShadeColor = System.Drawing.Color.Empty
        Me.btnApproachEngaged.Size = New System.Drawing.Size(65, 50)
        Me.btnApproachEngaged.TabIndex = 8
        Me.btnApproachEngaged.Text = "Appr"
        Me.btnApproachEngaged.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnApproachEngaged.TextColor = System.Drawing.Color.White
        Me.btnApproachEngaged.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnApproachEngaged.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnApproachEngaged.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnApproachEngaged.TopText = Nothing
        Me.btnApproachEngaged.TopTextColor = System.Drawing.Color.White
        '
        'btnAltitudeEngaged
        '
        Me.btnAltitudeEngaged.BorderColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnAltitudeEngaged.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnAltitudeEngaged.BorderWidth = 3.0!
        Me.btnAltitudeEngaged.CornerRadius = 10
        Me.btnAltitudeEngaged.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnAltitudeEngaged.DrawBorder = False
        Me.btnAltitudeEngaged.Font = New System.Drawing.Font("Verdana", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAltitudeEngaged.ForeColor = System.Drawing.Color.AliceBlue
        Me.btnAltitudeEngaged.GradientBackColor = False
        Me.btnAltitudeEngaged.HelpText = Nothing
        Me.btnAltitudeEngaged.Image = CType(resources.GetObject("btnAltitudeEngaged.Image"), System.Drawing.Image)
        Me.btnAltitudeEngaged.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAltitudeEngaged.Location = New System.Drawing.Point(216, 3)
        Me.btnAltitudeEngaged.Name = "btnAltitudeEngaged"
        Me.btnAltitudeEngaged.RepeatEnabled = False
        Me.btnAltitudeEngaged.RepeatInterval = 200
        Me.btnAltitudeEngaged.RepeatIntervalInitial = 400
        Me.btnAltitudeEngaged.ShadeColor = System.Drawing.Color.Empty
        Me.btnAltitudeEngaged.Size = New System.Drawing.Size(65, 50)
        Me.btnAltitudeEngaged.TabIndex = 9
        Me.btnAltitudeEngaged.Text = "Alt DEV"
        Me.btnAltitudeEngaged.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnAltitudeEngaged.TextColor = System.Drawing.Color.White
        Me.btnAltitudeEngaged.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnAltitudeEngaged.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAltitudeEngaged.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAltitudeEngaged.TopText = Nothing
        Me.btnAltitudeEngaged.TopTextColor = System.Drawing.Color.White
        '
        'btnVSEngaged
        '
        Me.btnVSEngaged.BorderColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnVSEngaged.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnVSEngaged.BorderWidth = 3.0!
        Me.btnVSEngaged.CornerRadius = 10
        Me.btnVSEngaged.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnVSEngaged.DrawBorder = False
        Me.btnVSEngaged.Font = New System.Drawing.Font("Verdana", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVSEngaged.ForeColor = System.Drawing.Color.AliceBlue
        Me.btnVSEngaged.GradientBackColor = False
        Me.btnVSEngaged.HelpText = Nothing
        Me.btnVSEngaged.Image = CType(resources.GetObject("btnVSEngaged.Image"), System.Drawing.Image)
        Me.btnVSEngaged.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnVSEngaged.Location = New System.Drawing.Point(216, 59)
        Me.btnVSEngaged.Name = "btnVSEngaged"
        Me.btnVSEngaged.RepeatEnabled = False
        Me.btnVSEngaged.RepeatInterval = 200
        Me.btnVSEngaged.RepeatIntervalInitial = 400
        Me.btnVSEngaged.ShadeColor = System.Drawing.Color.Empty
        Me.btnVSEngaged.Size = New System.Drawing.Size(65, 50)
        Me.btnVSEngaged.TabIndex = 10
        Me.btnVSEngaged.Text = "VS"
        Me.btnVSEngaged.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnVSEngaged.TextColor = System.Drawing.Color.White
        Me.btnVSEngaged.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnVSEngaged.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnVSEngaged.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVSEngaged.TopText = Nothing
        Me.btnVSEngaged.TopTextColor = System.Drawing.Color.White
        '
        'btnIASEngaged
        '
        Me.btnIASEngaged.BorderColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnIASEngaged.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnIASEngaged.BorderWidth = 3.0!
        Me.btnIASEngaged.CornerRadius = 10
        Me.btnIASEngaged.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnIASEngaged.DrawBorder = False
        Me.btnIASEngaged.Font = New System.Drawing.Font("Verdana", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIASEngaged.ForeColor = System.Drawing.Color.AliceBlue
        Me.btnIASEngaged.GradientBackColor = False
        Me.btnIASEngaged.HelpText = Nothing
        Me.btnIASEngaged.Image = CType(resources.GetObject("btnIASEngaged.Image"), System.Drawing.Image)
        Me.btnIASEngaged.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnIASEngaged.Location = New System.Drawing.Point(287, 3)
        Me.btnIASEngaged.Name = "btnIASEngaged"
        Me.btnIASEngaged.RepeatEnabled = False
        Me.btnIASEngaged.RepeatInterval = 200
        Me.btnIASEngaged.RepeatIntervalInitial = 400
        Me.btnIASEngaged.ShadeColor = System.Drawing.Color.Empty
        Me.btnIASEngaged.Size = New System.Drawing.Size(67, 50)
        Me.btnIASEngaged.TabIndex = 6
        Me.btnIASEngaged.Text = "A/T"
        Me.btnIASEngaged.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnIASEngaged.TextColor = System.Drawing.Color.White
        Me.btnIASEngaged.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnIASEngaged.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnIASEngaged.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIASEngaged.TopText = Nothing
        Me.btnIASEngaged.TopTextColor = System.Drawing.Color.White
        '
        'btnVNAV
        '
        Me.btnVNAV.BorderColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnVNAV.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnVNAV.BorderWidth = 3.0!
        Me.btnVNAV.CornerRadius = 10
        Me.btnVNAV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnVNAV.DrawBorder = False
        Me.btnVNAV.Font = New System.Drawing.Font("Verdana", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVNAV.ForeColor = System.Drawing.Color.AliceBlue
        Me.btnVNAV.GradientBackColor = False
        Me.btnVNAV.HelpText = Nothing
        Me.btnVNAV.Image = CType(resources.GetObject("btnVNAV.Image"), System.Drawing.Image)
        Me.btnVNAV.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnVNAV.Location = New System.Drawing.Point(287, 59)
        Me.btnVNAV.Name = "btnVNAV"
        Me.btnVNAV.RepeatEnabled = False
        Me.btnVNAV.RepeatInterval = 200
        Me.btnVNAV.RepeatIntervalInitial = 400
        Me.btnVNAV.ShadeColor = System.Drawing.Color.Empty
        Me.btnVNAV.Size = New System.Drawing.Size(67, 50)
        Me.btnVNAV.TabIndex = 11
        Me.btnVNAV.Text = "V/NAV"
        Me.btnVNAV.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnVNAV.TextColor = System.Drawing.Color.White
        Me.btnVNAV.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnVNAV.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnVNAV.TopFont = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVNAV.TopText = Nothing
        Me.btnVNAV.TopTextColor = System.Drawing.Color.White
        '
        'frmAutoPilot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(858, 118)
        Me.Controls.Add(Me.TableLayoutPanel4)
        Me.Name = "frmAutoPilot"
        Me.Text = "P2A Auto Pilot Panel"
        Me.TableLayoutPanel4.ResumeLayout(False)
        CType(Me.bsRadioStack, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel8.ResumeLayout(False)
        Me.TableLayoutPanel9.ResumeLayout(False)
        Me.TableLayoutPanel10.ResumeLayout(False)
        Me.TableLayoutPanel11.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
