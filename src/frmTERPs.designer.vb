<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTERPs
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If False Then
                End If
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dlgSaveFile = New System.Windows.Forms.SaveFileDialog()
        Me.WebBrowser11 = New System.Windows.Forms.WebBrowser()
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnSelectApt = New P2A2021.Btn2LineDisplay()
        Me.btnInstAppr = New P2A2021.BtnRoundCorner()
        Me.btnAirportDiagram = New P2A2021.BtnRoundCorner()
        Me.btnSTAR = New P2A2021.BtnRoundCorner()
        Me.btnSID = New P2A2021.BtnRoundCorner()
        Me.btnBrowse = New P2A2021.BtnRoundCorner()
        Me.btnOpenFile = New P2A2021.BtnRoundCorner()
        Me.btnZoomIn = New P2A2021.BtnRoundCorner()
        Me.cbChartList = New System.Windows.Forms.ComboBox()
        Me.btnZoomOut = New P2A2021.BtnRoundCorner()
        Me.btnSaveFile = New P2A2021.BtnRoundCorner()
        Me.chkLocalCharts = New System.Windows.Forms.CheckBox()
        Me.btnInfo = New P2A2021.BtnRoundCorner()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.layoutBrowse = New System.Windows.Forms.TableLayoutPanel()
        Me.txtURL = New System.Windows.Forms.TextBox()
        Me.cbSavedSites = New System.Windows.Forms.ComboBox()
        Me.btnDeleteSite = New P2A2021.BtnRoundCorner()
        Me.txtSiteName = New System.Windows.Forms.TextBox()
        Me.btnSaveSite = New P2A2021.BtnRoundCorner()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnBrowserForward = New P2A2021.BtnRoundCorner()
        Me.btnBrowserBack = New P2A2021.BtnRoundCorner()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.layoutBrowse.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'WebBrowser11
        '
        Me.WebBrowser11.AllowWebBrowserDrop = False
        Me.WebBrowser11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser11.Location = New System.Drawing.Point(0, 81)
        Me.WebBrowser11.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser11.Name = "WebBrowser11"
        Me.WebBrowser11.ScriptErrorsSuppressed = True
        Me.WebBrowser11.Size = New System.Drawing.Size(487, 418)
        Me.WebBrowser11.TabIndex = 52
        Me.WebBrowser11.Visible = False
        '
        'dlgOpenFile
        '
        Me.dlgOpenFile.FileName = "Topo.mxd"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 9
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnSelectApt, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnInstAppr, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnAirportDiagram, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSTAR, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSID, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnBrowse, 7, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnOpenFile, 6, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnZoomIn, 8, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cbChartList, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnZoomOut, 8, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSaveFile, 6, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.chkLocalCharts, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnInfo, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(487, 81)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'btnSelectApt
        '
        Me.btnSelectApt.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSelectApt.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelectApt.BotHeightPercent = 50
        Me.btnSelectApt.BotText = "Loc"
        Me.btnSelectApt.BotTextColor = System.Drawing.Color.Lime
        Me.TableLayoutPanel1.SetColumnSpan(Me.btnSelectApt, 2)
        Me.btnSelectApt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSelectApt.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelectApt.Location = New System.Drawing.Point(2, 43)
        Me.btnSelectApt.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnSelectApt.Name = "btnSelectApt"
        Me.btnSelectApt.Size = New System.Drawing.Size(78, 35)
        Me.btnSelectApt.TabIndex = 50
        Me.btnSelectApt.ToolTipHint = ""
        Me.btnSelectApt.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSelectApt.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelectApt.TopHeightPercent = 50
        Me.btnSelectApt.TopText = "Apt"
        Me.btnSelectApt.TopTextColor = System.Drawing.Color.Aqua
        '
        'btnInstAppr
        '
        Me.btnInstAppr.BorderColor = System.Drawing.Color.Empty
        Me.btnInstAppr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.btnInstAppr.BorderWidth = 0.0!
        Me.btnInstAppr.CornerRadius = 1
        Me.btnInstAppr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnInstAppr.DrawBorder = False
        Me.btnInstAppr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInstAppr.ForeColor = System.Drawing.Color.White
        Me.btnInstAppr.GradientBackColor = True
        Me.btnInstAppr.HelpText = Nothing
        Me.btnInstAppr.Image = Global.P2A2021.My.Resources.ApproachPtn
        Me.btnInstAppr.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnInstAppr.Location = New System.Drawing.Point(44, 3)
        Me.btnInstAppr.Name = "btnInstAppr"
        Me.btnInstAppr.RepeatEnabled = False
        Me.btnInstAppr.RepeatInterval = 200
        Me.btnInstAppr.RepeatIntervalInitial = 400
        Me.btnInstAppr.ShadeColor = System.Drawing.Color.Transparent
        Me.btnInstAppr.Size = New System.Drawing.Size(35, 34)
        Me.btnInstAppr.TabIndex = 41
        Me.btnInstAppr.Text = "IA"
        Me.btnInstAppr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnInstAppr.TextColor = System.Drawing.Color.White
        Me.btnInstAppr.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnInstAppr.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnInstAppr.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInstAppr.TopText = Nothing
        Me.btnInstAppr.TopTextColor = System.Drawing.Color.Aqua
        '
        'btnAirportDiagram
        '
        Me.btnAirportDiagram.BorderColor = System.Drawing.Color.Empty
        Me.btnAirportDiagram.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.btnAirportDiagram.BorderWidth = 0.0!
        Me.btnAirportDiagram.CornerRadius = 1
        Me.btnAirportDiagram.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnAirportDiagram.DrawBorder = False
        Me.btnAirportDiagram.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAirportDiagram.ForeColor = System.Drawing.Color.White
        Me.btnAirportDiagram.GradientBackColor = True
        Me.btnAirportDiagram.HelpText = Nothing
        Me.btnAirportDiagram.Image = Global.P2A2021.My.Resources.AirportVFRMultiRWLiteBlue161
        Me.btnAirportDiagram.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAirportDiagram.Location = New System.Drawing.Point(85, 3)
        Me.btnAirportDiagram.Name = "btnAirportDiagram"
        Me.btnAirportDiagram.RepeatEnabled = False
        Me.btnAirportDiagram.RepeatInterval = 200
        Me.btnAirportDiagram.RepeatIntervalInitial = 400
        Me.btnAirportDiagram.ShadeColor = System.Drawing.Color.Transparent
        Me.btnAirportDiagram.Size = New System.Drawing.Size(35, 34)
        Me.btnAirportDiagram.TabIndex = 51
        Me.btnAirportDiagram.Text = "AD"
        Me.btnAirportDiagram.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAirportDiagram.TextColor = System.Drawing.Color.White
        Me.btnAirportDiagram.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnAirportDiagram.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAirportDiagram.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAirportDiagram.TopText = Nothing
        Me.btnAirportDiagram.TopTextColor = System.Drawing.Color.Aqua
        '
        'btnSTAR
        '
        Me.btnSTAR.BorderColor = System.Drawing.Color.Empty
        Me.btnSTAR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.btnSTAR.BorderWidth = 0.0!
        Me.btnSTAR.CornerRadius = 1
        Me.btnSTAR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSTAR.DrawBorder = False
        Me.btnSTAR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSTAR.ForeColor = System.Drawing.Color.White
        Me.btnSTAR.GradientBackColor = True
        Me.btnSTAR.HelpText = Nothing
        Me.btnSTAR.Image = Global.P2A2021.My.Resources.application_side_expand
        Me.btnSTAR.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSTAR.Location = New System.Drawing.Point(167, 3)
        Me.btnSTAR.Name = "btnSTAR"
        Me.btnSTAR.RepeatEnabled = False
        Me.btnSTAR.RepeatInterval = 200
        Me.btnSTAR.RepeatIntervalInitial = 400
        Me.btnSTAR.ShadeColor = System.Drawing.Color.Transparent
        Me.btnSTAR.Size = New System.Drawing.Size(35, 34)
        Me.btnSTAR.TabIndex = 53
        Me.btnSTAR.Text = "STAR"
        Me.btnSTAR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSTAR.TextColor = System.Drawing.Color.White
        Me.btnSTAR.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnSTAR.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSTAR.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSTAR.TopText = Nothing
        Me.btnSTAR.TopTextColor = System.Drawing.Color.Aqua
        '
        'btnSID
        '
        Me.btnSID.BorderColor = System.Drawing.Color.Empty
        Me.btnSID.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.btnSID.BorderWidth = 0.0!
        Me.btnSID.CornerRadius = 1
        Me.btnSID.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSID.DrawBorder = False
        Me.btnSID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSID.ForeColor = System.Drawing.Color.White
        Me.btnSID.GradientBackColor = True
        Me.btnSID.HelpText = Nothing
        Me.btnSID.Image = Global.P2A2021.My.Resources.application_side_contract
        Me.btnSID.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSID.Location = New System.Drawing.Point(126, 3)
        Me.btnSID.Name = "btnSID"
        Me.btnSID.RepeatEnabled = False
        Me.btnSID.RepeatInterval = 200
        Me.btnSID.RepeatIntervalInitial = 400
        Me.btnSID.ShadeColor = System.Drawing.Color.Transparent
        Me.btnSID.Size = New System.Drawing.Size(35, 34)
        Me.btnSID.TabIndex = 52
        Me.btnSID.Text = "SID"
        Me.btnSID.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSID.TextColor = System.Drawing.Color.White
        Me.btnSID.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnSID.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSID.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSID.TopText = Nothing
        Me.btnSID.TopTextColor = System.Drawing.Color.Aqua
        '
        'btnBrowse
        '
        Me.btnBrowse.BorderColor = System.Drawing.Color.Empty
        Me.btnBrowse.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.btnBrowse.BorderWidth = 0.0!
        Me.btnBrowse.CornerRadius = 1
        Me.btnBrowse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnBrowse.DrawBorder = False
        Me.btnBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowse.ForeColor = System.Drawing.Color.White
        Me.btnBrowse.GradientBackColor = True
        Me.btnBrowse.HelpText = Nothing
        Me.btnBrowse.Image = Global.P2A2021.My.Resources.world_go
        Me.btnBrowse.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBrowse.Location = New System.Drawing.Point(374, 3)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.RepeatEnabled = False
        Me.btnBrowse.RepeatInterval = 200
        Me.btnBrowse.RepeatIntervalInitial = 400
        Me.btnBrowse.ShadeColor = System.Drawing.Color.Transparent
        Me.btnBrowse.Size = New System.Drawing.Size(69, 34)
        Me.btnBrowse.TabIndex = 54
        Me.btnBrowse.Text = "Browser"
        Me.btnBrowse.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBrowse.TextColor = System.Drawing.Color.White
        Me.btnBrowse.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnBrowse.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBrowse.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowse.TopText = Nothing
        Me.btnBrowse.TopTextColor = System.Drawing.Color.Aqua
        '
        'btnOpenFile
        '
        Me.btnOpenFile.BorderColor = System.Drawing.Color.Empty
        Me.btnOpenFile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.btnOpenFile.BorderWidth = 0.0!
        Me.btnOpenFile.CornerRadius = 1
        Me.btnOpenFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOpenFile.DrawBorder = False
        Me.btnOpenFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpenFile.ForeColor = System.Drawing.Color.White
        Me.btnOpenFile.GradientBackColor = True
        Me.btnOpenFile.HelpText = Nothing
        Me.btnOpenFile.Image = Global.P2A2021.My.Resources.folder_open
        Me.btnOpenFile.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnOpenFile.Location = New System.Drawing.Point(299, 3)
        Me.btnOpenFile.Name = "btnOpenFile"
        Me.btnOpenFile.RepeatEnabled = False
        Me.btnOpenFile.RepeatInterval = 200
        Me.btnOpenFile.RepeatIntervalInitial = 400
        Me.btnOpenFile.ShadeColor = System.Drawing.Color.Transparent
        Me.btnOpenFile.Size = New System.Drawing.Size(69, 34)
        Me.btnOpenFile.TabIndex = 57
        Me.btnOpenFile.Text = "Open File"
        Me.btnOpenFile.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnOpenFile.TextColor = System.Drawing.Color.White
        Me.btnOpenFile.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnOpenFile.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnOpenFile.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpenFile.TopText = Nothing
        Me.btnOpenFile.TopTextColor = System.Drawing.Color.Aqua
        '
        'btnZoomIn
        '
        Me.btnZoomIn.BorderColor = System.Drawing.Color.Empty
        Me.btnZoomIn.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.btnZoomIn.BorderWidth = 0.0!
        Me.btnZoomIn.CornerRadius = 1
        Me.btnZoomIn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnZoomIn.DrawBorder = False
        Me.btnZoomIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnZoomIn.ForeColor = System.Drawing.Color.White
        Me.btnZoomIn.GradientBackColor = True
        Me.btnZoomIn.HelpText = Nothing
        Me.btnZoomIn.Image = Global.P2A2021.My.Resources.magnifier_zoom_in
        Me.btnZoomIn.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnZoomIn.Location = New System.Drawing.Point(449, 3)
        Me.btnZoomIn.Name = "btnZoomIn"
        Me.btnZoomIn.RepeatEnabled = False
        Me.btnZoomIn.RepeatInterval = 200
        Me.btnZoomIn.RepeatIntervalInitial = 400
        Me.btnZoomIn.ShadeColor = System.Drawing.Color.Transparent
        Me.btnZoomIn.Size = New System.Drawing.Size(35, 34)
        Me.btnZoomIn.TabIndex = 58
        Me.btnZoomIn.Text = "Ztest"
        Me.btnZoomIn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnZoomIn.TextColor = System.Drawing.Color.White
        Me.btnZoomIn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnZoomIn.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnZoomIn.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnZoomIn.TopText = Nothing
        Me.btnZoomIn.TopTextColor = System.Drawing.Color.Aqua
        Me.btnZoomIn.Visible = False
        '
        'cbChartList
        '
        Me.cbChartList.BackColor = System.Drawing.Color.Black
        Me.TableLayoutPanel1.SetColumnSpan(Me.cbChartList, 4)
        Me.cbChartList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbChartList.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbChartList.ForeColor = System.Drawing.Color.Lime
        Me.cbChartList.FormattingEnabled = True
        Me.cbChartList.Location = New System.Drawing.Point(85, 43)
        Me.cbChartList.Name = "cbChartList"
        Me.cbChartList.Size = New System.Drawing.Size(208, 24)
        Me.cbChartList.TabIndex = 60
        '
        'btnZoomOut
        '
        Me.btnZoomOut.BorderColor = System.Drawing.Color.Empty
        Me.btnZoomOut.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.btnZoomOut.BorderWidth = 0.0!
        Me.btnZoomOut.CornerRadius = 1
        Me.btnZoomOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnZoomOut.DrawBorder = False
        Me.btnZoomOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnZoomOut.ForeColor = System.Drawing.Color.White
        Me.btnZoomOut.GradientBackColor = True
        Me.btnZoomOut.HelpText = Nothing
        Me.btnZoomOut.Image = Global.P2A2021.My.Resources.magifier_zoom_out
        Me.btnZoomOut.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnZoomOut.Location = New System.Drawing.Point(449, 43)
        Me.btnZoomOut.Name = "btnZoomOut"
        Me.btnZoomOut.RepeatEnabled = False
        Me.btnZoomOut.RepeatInterval = 200
        Me.btnZoomOut.RepeatIntervalInitial = 400
        Me.btnZoomOut.ShadeColor = System.Drawing.Color.Transparent
        Me.btnZoomOut.Size = New System.Drawing.Size(35, 35)
        Me.btnZoomOut.TabIndex = 61
        Me.btnZoomOut.Text = "Ztest"
        Me.btnZoomOut.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnZoomOut.TextColor = System.Drawing.Color.White
        Me.btnZoomOut.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnZoomOut.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnZoomOut.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnZoomOut.TopText = Nothing
        Me.btnZoomOut.TopTextColor = System.Drawing.Color.Aqua
        Me.btnZoomOut.Visible = False
        '
        'btnSaveFile
        '
        Me.btnSaveFile.BorderColor = System.Drawing.Color.Empty
        Me.btnSaveFile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.btnSaveFile.BorderWidth = 0.0!
        Me.btnSaveFile.CornerRadius = 1
        Me.btnSaveFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSaveFile.DrawBorder = False
        Me.btnSaveFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveFile.ForeColor = System.Drawing.Color.White
        Me.btnSaveFile.GradientBackColor = True
        Me.btnSaveFile.HelpText = Nothing
        Me.btnSaveFile.Image = Global.P2A2021.My.Resources.disk
        Me.btnSaveFile.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSaveFile.Location = New System.Drawing.Point(299, 43)
        Me.btnSaveFile.Name = "btnSaveFile"
        Me.btnSaveFile.RepeatEnabled = False
        Me.btnSaveFile.RepeatInterval = 200
        Me.btnSaveFile.RepeatIntervalInitial = 400
        Me.btnSaveFile.ShadeColor = System.Drawing.Color.Transparent
        Me.btnSaveFile.Size = New System.Drawing.Size(69, 35)
        Me.btnSaveFile.TabIndex = 62
        Me.btnSaveFile.Text = "Save"
        Me.btnSaveFile.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSaveFile.TextColor = System.Drawing.Color.White
        Me.btnSaveFile.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnSaveFile.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSaveFile.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveFile.TopText = Nothing
        Me.btnSaveFile.TopTextColor = System.Drawing.Color.Aqua
        '
        'chkLocalCharts
        '
        Me.chkLocalCharts.AutoSize = True
        Me.chkLocalCharts.Location = New System.Drawing.Point(208, 3)
        Me.chkLocalCharts.Name = "chkLocalCharts"
        Me.chkLocalCharts.Size = New System.Drawing.Size(85, 17)
        Me.chkLocalCharts.TabIndex = 63
        Me.chkLocalCharts.Text = "Local Charts"
        Me.chkLocalCharts.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        Me.btnInfo.BorderColor = System.Drawing.Color.Empty
        Me.btnInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.btnInfo.BorderWidth = 0.0!
        Me.btnInfo.CornerRadius = 1
        Me.btnInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnInfo.DrawBorder = False
        Me.btnInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInfo.ForeColor = System.Drawing.Color.White
        Me.btnInfo.GradientBackColor = True
        Me.btnInfo.HelpText = Nothing
        Me.btnInfo.Image = Global.P2A2021.My.Resources.AirportVFRMultiRWLiteBlue161
        Me.btnInfo.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnInfo.Location = New System.Drawing.Point(3, 3)
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.RepeatEnabled = False
        Me.btnInfo.RepeatInterval = 200
        Me.btnInfo.RepeatIntervalInitial = 400
        Me.btnInfo.ShadeColor = System.Drawing.Color.Transparent
        Me.btnInfo.Size = New System.Drawing.Size(35, 34)
        Me.btnInfo.TabIndex = 64
        Me.btnInfo.Text = "Info"
        Me.btnInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnInfo.TextColor = System.Drawing.Color.White
        Me.btnInfo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnInfo.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnInfo.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInfo.TopText = Nothing
        Me.btnInfo.TopTextColor = System.Drawing.Color.Aqua
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(487, 81)
        Me.Panel1.TabIndex = 51
        '
        'layoutBrowse
        '
        Me.layoutBrowse.ColumnCount = 4
        Me.layoutBrowse.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.layoutBrowse.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.layoutBrowse.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 26.0!))
        Me.layoutBrowse.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 74.0!))
        Me.layoutBrowse.Controls.Add(Me.txtURL, 3, 0)
        Me.layoutBrowse.Controls.Add(Me.cbSavedSites, 3, 1)
        Me.layoutBrowse.Controls.Add(Me.btnDeleteSite, 1, 1)
        Me.layoutBrowse.Controls.Add(Me.txtSiteName, 0, 0)
        Me.layoutBrowse.Controls.Add(Me.btnSaveSite, 0, 1)
        Me.layoutBrowse.Controls.Add(Me.TableLayoutPanel2, 2, 0)
        Me.layoutBrowse.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.layoutBrowse.Location = New System.Drawing.Point(0, 499)
        Me.layoutBrowse.Name = "layoutBrowse"
        Me.layoutBrowse.RowCount = 2
        Me.layoutBrowse.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.layoutBrowse.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.layoutBrowse.Size = New System.Drawing.Size(487, 49)
        Me.layoutBrowse.TabIndex = 50
        Me.layoutBrowse.Visible = False
        '
        'txtURL
        '
        Me.txtURL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtURL.Location = New System.Drawing.Point(218, 3)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(266, 20)
        Me.txtURL.TabIndex = 0
        '
        'cbSavedSites
        '
        Me.cbSavedSites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbSavedSites.FormattingEnabled = True
        Me.cbSavedSites.Location = New System.Drawing.Point(218, 27)
        Me.cbSavedSites.Name = "cbSavedSites"
        Me.cbSavedSites.Size = New System.Drawing.Size(266, 21)
        Me.cbSavedSites.TabIndex = 1
        '
        'btnDeleteSite
        '
        Me.btnDeleteSite.BorderColor = System.Drawing.Color.Empty
        Me.btnDeleteSite.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.btnDeleteSite.BorderWidth = 0.0!
        Me.btnDeleteSite.CornerRadius = 1
        Me.btnDeleteSite.DrawBorder = False
        Me.btnDeleteSite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteSite.ForeColor = System.Drawing.Color.White
        Me.btnDeleteSite.GradientBackColor = True
        Me.btnDeleteSite.HelpText = Nothing
        Me.btnDeleteSite.Image = Nothing
        Me.btnDeleteSite.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDeleteSite.Location = New System.Drawing.Point(63, 27)
        Me.btnDeleteSite.Name = "btnDeleteSite"
        Me.btnDeleteSite.RepeatEnabled = False
        Me.btnDeleteSite.RepeatInterval = 200
        Me.btnDeleteSite.RepeatIntervalInitial = 400
        Me.btnDeleteSite.ShadeColor = System.Drawing.Color.Transparent
        Me.btnDeleteSite.Size = New System.Drawing.Size(54, 19)
        Me.btnDeleteSite.TabIndex = 45
        Me.btnDeleteSite.Text = "Delete"
        Me.btnDeleteSite.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDeleteSite.TextColor = System.Drawing.Color.White
        Me.btnDeleteSite.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnDeleteSite.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDeleteSite.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteSite.TopText = Nothing
        Me.btnDeleteSite.TopTextColor = System.Drawing.Color.Aqua
        '
        'txtSiteName
        '
        Me.layoutBrowse.SetColumnSpan(Me.txtSiteName, 2)
        Me.txtSiteName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSiteName.Location = New System.Drawing.Point(3, 3)
        Me.txtSiteName.Name = "txtSiteName"
        Me.txtSiteName.Size = New System.Drawing.Size(114, 20)
        Me.txtSiteName.TabIndex = 2
        '
        'btnSaveSite
        '
        Me.btnSaveSite.BorderColor = System.Drawing.Color.Empty
        Me.btnSaveSite.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.btnSaveSite.BorderWidth = 0.0!
        Me.btnSaveSite.CornerRadius = 1
        Me.btnSaveSite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSaveSite.DrawBorder = False
        Me.btnSaveSite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveSite.ForeColor = System.Drawing.Color.White
        Me.btnSaveSite.GradientBackColor = True
        Me.btnSaveSite.HelpText = Nothing
        Me.btnSaveSite.Image = Nothing
        Me.btnSaveSite.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSaveSite.Location = New System.Drawing.Point(3, 27)
        Me.btnSaveSite.Name = "btnSaveSite"
        Me.btnSaveSite.RepeatEnabled = False
        Me.btnSaveSite.RepeatInterval = 200
        Me.btnSaveSite.RepeatIntervalInitial = 400
        Me.btnSaveSite.ShadeColor = System.Drawing.Color.Transparent
        Me.btnSaveSite.Size = New System.Drawing.Size(54, 19)
        Me.btnSaveSite.TabIndex = 46
        Me.btnSaveSite.Text = "Save"
        Me.btnSaveSite.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSaveSite.TextColor = System.Drawing.Color.White
        Me.btnSaveSite.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnSaveSite.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSaveSite.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveSite.TopText = Nothing
        Me.btnSaveSite.TopTextColor = System.Drawing.Color.Aqua
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.btnBrowserForward, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnBrowserBack, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(123, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.layoutBrowse.SetRowSpan(Me.TableLayoutPanel2, 2)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 43.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(89, 43)
        Me.TableLayoutPanel2.TabIndex = 48
        '
        'btnBrowserForward
        '
        Me.btnBrowserForward.BorderColor = System.Drawing.Color.Empty
        Me.btnBrowserForward.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.btnBrowserForward.BorderWidth = 0.0!
        Me.btnBrowserForward.CornerRadius = 1
        Me.btnBrowserForward.DrawBorder = False
        Me.btnBrowserForward.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowserForward.ForeColor = System.Drawing.Color.White
        Me.btnBrowserForward.GradientBackColor = True
        Me.btnBrowserForward.HelpText = Nothing
        Me.btnBrowserForward.Image = Nothing
        Me.btnBrowserForward.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBrowserForward.Location = New System.Drawing.Point(47, 3)
        Me.btnBrowserForward.Name = "btnBrowserForward"
        Me.btnBrowserForward.RepeatEnabled = False
        Me.btnBrowserForward.RepeatInterval = 200
        Me.btnBrowserForward.RepeatIntervalInitial = 400
        Me.btnBrowserForward.ShadeColor = System.Drawing.Color.Transparent
        Me.btnBrowserForward.Size = New System.Drawing.Size(15, 19)
        Me.btnBrowserForward.TabIndex = 47
        Me.btnBrowserForward.Text = ">"
        Me.btnBrowserForward.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnBrowserForward.TextColor = System.Drawing.Color.White
        Me.btnBrowserForward.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnBrowserForward.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBrowserForward.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowserForward.TopText = Nothing
        Me.btnBrowserForward.TopTextColor = System.Drawing.Color.Aqua
        '
        'btnBrowserBack
        '
        Me.btnBrowserBack.BorderColor = System.Drawing.Color.Empty
        Me.btnBrowserBack.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.btnBrowserBack.BorderWidth = 0.0!
        Me.btnBrowserBack.CornerRadius = 1
        Me.btnBrowserBack.DrawBorder = False
        Me.btnBrowserBack.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowserBack.ForeColor = System.Drawing.Color.White
        Me.btnBrowserBack.GradientBackColor = True
        Me.btnBrowserBack.HelpText = Nothing
        Me.btnBrowserBack.Image = Nothing
        Me.btnBrowserBack.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBrowserBack.Location = New System.Drawing.Point(3, 3)
        Me.btnBrowserBack.Name = "btnBrowserBack"
        Me.btnBrowserBack.RepeatEnabled = False
        Me.btnBrowserBack.RepeatInterval = 200
        Me.btnBrowserBack.RepeatIntervalInitial = 400
        Me.btnBrowserBack.ShadeColor = System.Drawing.Color.Transparent
        Me.btnBrowserBack.Size = New System.Drawing.Size(15, 19)
        Me.btnBrowserBack.TabIndex = 46
        Me.btnBrowserBack.Text = "<"
        Me.btnBrowserBack.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnBrowserBack.TextColor = System.Drawing.Color.White
        Me.btnBrowserBack.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnBrowserBack.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBrowserBack.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowserBack.TopText = Nothing
        Me.btnBrowserBack.TopTextColor = System.Drawing.Color.Aqua
        '
        'frmTERPs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(487, 548)
        Me.Controls.Add(Me.WebBrowser11)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.layoutBrowse)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmTERPs"
        Me.Text = "frmTERPs"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.layoutBrowse.ResumeLayout(False)
        Me.layoutBrowse.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dlgSaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents WebBrowser11 As System.Windows.Forms.WebBrowser
    Friend WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnSelectApt As P2A2021.Btn2LineDisplay
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnInstAppr As P2A2021.BtnRoundCorner
    Friend WithEvents btnAirportDiagram As P2A2021.BtnRoundCorner
    Friend WithEvents btnSTAR As P2A2021.BtnRoundCorner
    Friend WithEvents btnSID As P2A2021.BtnRoundCorner
    Friend WithEvents btnBrowse As P2A2021.BtnRoundCorner
    Friend WithEvents btnOpenFile As P2A2021.BtnRoundCorner
    Friend WithEvents btnZoomIn As P2A2021.BtnRoundCorner
    Friend WithEvents cbChartList As System.Windows.Forms.ComboBox
    Friend WithEvents btnZoomOut As P2A2021.BtnRoundCorner
    Friend WithEvents btnSaveFile As P2A2021.BtnRoundCorner
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnBrowserBack As P2A2021.BtnRoundCorner
    Friend WithEvents layoutBrowse As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents cbSavedSites As System.Windows.Forms.ComboBox
    Friend WithEvents btnDeleteSite As P2A2021.BtnRoundCorner
    Friend WithEvents txtSiteName As System.Windows.Forms.TextBox
    Friend WithEvents btnSaveSite As P2A2021.BtnRoundCorner
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnBrowserForward As P2A2021.BtnRoundCorner
    Friend WithEvents chkLocalCharts As System.Windows.Forms.CheckBox
    Friend WithEvents btnInfo As P2A2021.BtnRoundCorner
End Class
