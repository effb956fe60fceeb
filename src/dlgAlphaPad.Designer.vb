<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgAlphaPad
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
        Me.btnAlphaPadPoint = New Global.P2A2021.BtnSingleLine()
        Me.BtnSingleLine1 = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadSpace = New Global.P2A2021.BtnSingleLine()
        Me.BtnSingleLine2 = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadY = New Global.P2A2021.BtnSingleLine()
        Me.BtnSingleLine3 = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadZ = New Global.P2A2021.BtnSingleLine()
        Me.BtnSingleLine4 = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadT = New Global.P2A2021.BtnSingleLine()
        Me.BtnSingleLine5 = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadU = New Global.P2A2021.BtnSingleLine()
        Me.BtnSingleLine6 = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadV = New Global.P2A2021.BtnSingleLine()
        Me.BtnSingleLine7 = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadX = New Global.P2A2021.BtnSingleLine()
        Me.BtnSingleLine8 = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadW = New Global.P2A2021.BtnSingleLine()
        Me.BtnSingleLine9 = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadS = New Global.P2A2021.BtnSingleLine()
        Me.BtnSingleLine10 = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadN = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadO = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadP = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadR = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadQ = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadM = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadH = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadI = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadJ = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadL = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadK = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadG = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadCancel = New Global.P2A2021.BtnRoundCorner()
        Me.btnAlphaPadEnter = New Global.P2A2021.BtnRoundCorner()
        Me.btnAlphaPadBackspace = New Global.P2A2021.BtnRoundCorner()
        Me.btnClear = New Global.P2A2021.BtnRoundCorner()
        Me.txtAlphaPadEntry = New System.Windows.Forms.TextBox()
        Me.btnAlphaPadB = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadC = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadD = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadF = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadE = New Global.P2A2021.BtnSingleLine()
        Me.btnAlphaPadA = New Global.P2A2021.BtnSingleLine()
        Me.SuspendLayout()
        '
        'btnAlphaPadPoint
        '
        Me.btnAlphaPadPoint.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadPoint.BorderWidth = 2
        Me.btnAlphaPadPoint.CornerRadius = 15
        Me.btnAlphaPadPoint.Font = New System.Drawing.Font("Segoe UI Semibold", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadPoint.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadPoint.GradientBackColor = True
        Me.btnAlphaPadPoint.Location = New System.Drawing.Point(265, 260)
        Me.btnAlphaPadPoint.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadPoint.Name = "btnAlphaPadPoint"
        Me.btnAlphaPadPoint.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadPoint.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadPoint.TabIndex = 167
        Me.btnAlphaPadPoint.Text = "."
        Me.btnAlphaPadPoint.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'BtnSingleLine1
        '
        Me.BtnSingleLine1.BackColor = System.Drawing.Color.Black
        Me.BtnSingleLine1.BorderWidth = 2
        Me.BtnSingleLine1.CornerRadius = 15
        Me.BtnSingleLine1.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSingleLine1.ForeColor = System.Drawing.Color.White
        Me.BtnSingleLine1.GradientBackColor = True
        Me.BtnSingleLine1.Location = New System.Drawing.Point(395, 211)
        Me.BtnSingleLine1.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.BtnSingleLine1.Name = "BtnSingleLine1"
        Me.BtnSingleLine1.ShadeColor = System.Drawing.Color.SkyBlue
        Me.BtnSingleLine1.Size = New System.Drawing.Size(34, 34)
        Me.BtnSingleLine1.TabIndex = 154
        Me.BtnSingleLine1.Text = "Q"
        Me.BtnSingleLine1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadSpace
        '
        Me.btnAlphaPadSpace.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadSpace.BorderWidth = 2
        Me.btnAlphaPadSpace.CornerRadius = 15
        Me.btnAlphaPadSpace.Font = New System.Drawing.Font("Segoe UI Semibold", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadSpace.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadSpace.GradientBackColor = True
        Me.btnAlphaPadSpace.Location = New System.Drawing.Point(216, 260)
        Me.btnAlphaPadSpace.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadSpace.Name = "btnAlphaPadSpace"
        Me.btnAlphaPadSpace.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadSpace.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadSpace.TabIndex = 166
        Me.btnAlphaPadSpace.Text = "t"
        Me.btnAlphaPadSpace.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'BtnSingleLine2
        '
        Me.BtnSingleLine2.BackColor = System.Drawing.Color.Black
        Me.BtnSingleLine2.BorderWidth = 2
        Me.BtnSingleLine2.CornerRadius = 15
        Me.BtnSingleLine2.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSingleLine2.ForeColor = System.Drawing.Color.White
        Me.BtnSingleLine2.GradientBackColor = True
        Me.BtnSingleLine2.Location = New System.Drawing.Point(447, 162)
        Me.BtnSingleLine2.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.BtnSingleLine2.Name = "BtnSingleLine2"
        Me.BtnSingleLine2.ShadeColor = System.Drawing.Color.SkyBlue
        Me.BtnSingleLine2.Size = New System.Drawing.Size(34, 34)
        Me.BtnSingleLine2.TabIndex = 152
        Me.BtnSingleLine2.Text = "M"
        Me.BtnSingleLine2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadY
        '
        Me.btnAlphaPadY.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadY.BorderWidth = 2
        Me.btnAlphaPadY.CornerRadius = 15
        Me.btnAlphaPadY.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadY.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadY.GradientBackColor = True
        Me.btnAlphaPadY.Location = New System.Drawing.Point(117, 260)
        Me.btnAlphaPadY.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadY.Name = "btnAlphaPadY"
        Me.btnAlphaPadY.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadY.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadY.TabIndex = 165
        Me.btnAlphaPadY.Text = "U"
        Me.btnAlphaPadY.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnSingleLine3
        '
        Me.BtnSingleLine3.BackColor = System.Drawing.Color.Black
        Me.BtnSingleLine3.BorderWidth = 2
        Me.BtnSingleLine3.CornerRadius = 15
        Me.BtnSingleLine3.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSingleLine3.ForeColor = System.Drawing.Color.White
        Me.BtnSingleLine3.GradientBackColor = True
        Me.BtnSingleLine3.Location = New System.Drawing.Point(395, 63)
        Me.BtnSingleLine3.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.BtnSingleLine3.Name = "BtnSingleLine3"
        Me.BtnSingleLine3.ShadeColor = System.Drawing.Color.SkyBlue
        Me.BtnSingleLine3.Size = New System.Drawing.Size(34, 34)
        Me.BtnSingleLine3.TabIndex = 151
        Me.BtnSingleLine3.Text = "A"
        Me.BtnSingleLine3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadZ
        '
        Me.btnAlphaPadZ.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadZ.BorderWidth = 2
        Me.btnAlphaPadZ.CornerRadius = 15
        Me.btnAlphaPadZ.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadZ.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadZ.GradientBackColor = True
        Me.btnAlphaPadZ.Location = New System.Drawing.Point(167, 260)
        Me.btnAlphaPadZ.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadZ.Name = "btnAlphaPadZ"
        Me.btnAlphaPadZ.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadZ.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadZ.TabIndex = 164
        Me.btnAlphaPadZ.Text = ""
        Me.btnAlphaPadZ.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnSingleLine4
        '
        Me.BtnSingleLine4.BackColor = System.Drawing.Color.Black
        Me.BtnSingleLine4.BorderWidth = 2
        Me.BtnSingleLine4.CornerRadius = 15
        Me.BtnSingleLine4.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSingleLine4.ForeColor = System.Drawing.Color.White
        Me.BtnSingleLine4.GradientBackColor = True
        Me.BtnSingleLine4.Location = New System.Drawing.Point(447, 63)
        Me.BtnSingleLine4.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.BtnSingleLine4.Name = "BtnSingleLine4"
        Me.BtnSingleLine4.ShadeColor = System.Drawing.Color.SkyBlue
        Me.BtnSingleLine4.Size = New System.Drawing.Size(34, 34)
        Me.BtnSingleLine4.TabIndex = 149
        Me.BtnSingleLine4.Text = "C"
        Me.BtnSingleLine4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadT
        '
        Me.btnAlphaPadT.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadT.BorderWidth = 2
        Me.btnAlphaPadT.CornerRadius = 15
        Me.btnAlphaPadT.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadT.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadT.GradientBackColor = True
        Me.btnAlphaPadT.Location = New System.Drawing.Point(63, 211)
        Me.btnAlphaPadT.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadT.Name = "btnAlphaPadT"
        Me.btnAlphaPadT.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadT.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadT.TabIndex = 163
        Me.btnAlphaPadT.Text = "d"
        Me.btnAlphaPadT.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnSingleLine5
        '
        Me.BtnSingleLine5.BackColor = System.Drawing.Color.Black
        Me.BtnSingleLine5.BorderWidth = 2
        Me.BtnSingleLine5.CornerRadius = 15
        Me.BtnSingleLine5.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSingleLine5.ForeColor = System.Drawing.Color.White
        Me.BtnSingleLine5.GradientBackColor = True
        Me.BtnSingleLine5.Location = New System.Drawing.Point(341, 112)
        Me.BtnSingleLine5.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.BtnSingleLine5.Name = "BtnSingleLine5"
        Me.BtnSingleLine5.ShadeColor = System.Drawing.Color.SkyBlue
        Me.BtnSingleLine5.Size = New System.Drawing.Size(34, 34)
        Me.BtnSingleLine5.TabIndex = 147
        Me.BtnSingleLine5.Text = "J"
        Me.BtnSingleLine5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadU
        '
        Me.btnAlphaPadU.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadU.BorderWidth = 2
        Me.btnAlphaPadU.CornerRadius = 15
        Me.btnAlphaPadU.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadU.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadU.GradientBackColor = True
        Me.btnAlphaPadU.Location = New System.Drawing.Point(113, 211)
        Me.btnAlphaPadU.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadU.Name = "btnAlphaPadU"
        Me.btnAlphaPadU.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadU.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadU.TabIndex = 162
        Me.btnAlphaPadU.Text = "T"
        Me.btnAlphaPadU.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnSingleLine6
        '
        Me.BtnSingleLine6.BackColor = System.Drawing.Color.Black
        Me.BtnSingleLine6.BorderWidth = 2
        Me.BtnSingleLine6.CornerRadius = 15
        Me.BtnSingleLine6.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSingleLine6.ForeColor = System.Drawing.Color.White
        Me.BtnSingleLine6.GradientBackColor = True
        Me.BtnSingleLine6.Location = New System.Drawing.Point(341, 162)
        Me.BtnSingleLine6.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.BtnSingleLine6.Name = "BtnSingleLine6"
        Me.BtnSingleLine6.ShadeColor = System.Drawing.Color.SkyBlue
        Me.BtnSingleLine6.Size = New System.Drawing.Size(34, 34)
        Me.BtnSingleLine6.TabIndex = 145
        Me.BtnSingleLine6.Text = "S"
        Me.BtnSingleLine6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadV
        '
        Me.btnAlphaPadV.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadV.BorderWidth = 2
        Me.btnAlphaPadV.CornerRadius = 15
        Me.btnAlphaPadV.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadV.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadV.GradientBackColor = True
        Me.btnAlphaPadV.Location = New System.Drawing.Point(164, 211)
        Me.btnAlphaPadV.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadV.Name = "btnAlphaPadV"
        Me.btnAlphaPadV.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadV.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadV.TabIndex = 161
        Me.btnAlphaPadV.Text = "v"
        Me.btnAlphaPadV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnSingleLine7
        '
        Me.BtnSingleLine7.BackColor = System.Drawing.Color.Black
        Me.BtnSingleLine7.BorderWidth = 2
        Me.BtnSingleLine7.CornerRadius = 15
        Me.BtnSingleLine7.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSingleLine7.ForeColor = System.Drawing.Color.White
        Me.BtnSingleLine7.GradientBackColor = True
        Me.BtnSingleLine7.Location = New System.Drawing.Point(395, 162)
        Me.BtnSingleLine7.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.BtnSingleLine7.Name = "BtnSingleLine7"
        Me.BtnSingleLine7.ShadeColor = System.Drawing.Color.SkyBlue
        Me.BtnSingleLine7.Size = New System.Drawing.Size(34, 34)
        Me.BtnSingleLine7.TabIndex = 143
        Me.BtnSingleLine7.Text = "N"
        Me.BtnSingleLine7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadX
        '
        Me.btnAlphaPadX.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadX.BorderWidth = 2
        Me.btnAlphaPadX.CornerRadius = 15
        Me.btnAlphaPadX.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadX.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadX.GradientBackColor = True
        Me.btnAlphaPadX.Location = New System.Drawing.Point(265, 211)
        Me.btnAlphaPadX.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadX.Name = "btnAlphaPadX"
        Me.btnAlphaPadX.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadX.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadX.TabIndex = 160
        Me.btnAlphaPadX.Text = "U"
        Me.btnAlphaPadX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnSingleLine8
        '
        Me.BtnSingleLine8.BackColor = System.Drawing.Color.Black
        Me.BtnSingleLine8.BorderWidth = 2
        Me.BtnSingleLine8.CornerRadius = 15
        Me.BtnSingleLine8.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSingleLine8.ForeColor = System.Drawing.Color.White
        Me.BtnSingleLine8.GradientBackColor = True
        Me.BtnSingleLine8.Location = New System.Drawing.Point(447, 112)
        Me.BtnSingleLine8.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.BtnSingleLine8.Name = "BtnSingleLine8"
        Me.BtnSingleLine8.ShadeColor = System.Drawing.Color.SkyBlue
        Me.BtnSingleLine8.Size = New System.Drawing.Size(34, 34)
        Me.BtnSingleLine8.TabIndex = 140
        Me.BtnSingleLine8.Text = "I"
        Me.BtnSingleLine8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadW
        '
        Me.btnAlphaPadW.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadW.BorderWidth = 2
        Me.btnAlphaPadW.CornerRadius = 15
        Me.btnAlphaPadW.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadW.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadW.GradientBackColor = True
        Me.btnAlphaPadW.Location = New System.Drawing.Point(215, 211)
        Me.btnAlphaPadW.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadW.Name = "btnAlphaPadW"
        Me.btnAlphaPadW.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadW.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadW.TabIndex = 159
        Me.btnAlphaPadW.Text = "w"
        Me.btnAlphaPadW.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnSingleLine9
        '
        Me.BtnSingleLine9.BackColor = System.Drawing.Color.Black
        Me.BtnSingleLine9.BorderWidth = 2
        Me.BtnSingleLine9.CornerRadius = 15
        Me.BtnSingleLine9.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSingleLine9.ForeColor = System.Drawing.Color.White
        Me.BtnSingleLine9.GradientBackColor = True
        Me.BtnSingleLine9.Location = New System.Drawing.Point(395, 112)
        Me.BtnSingleLine9.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.BtnSingleLine9.Name = "BtnSingleLine9"
        Me.BtnSingleLine9.ShadeColor = System.Drawing.Color.SkyBlue
        Me.BtnSingleLine9.Size = New System.Drawing.Size(34, 34)
        Me.BtnSingleLine9.TabIndex = 139
        Me.BtnSingleLine9.Text = "H"
        Me.BtnSingleLine9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadS
        '
        Me.btnAlphaPadS.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadS.BorderWidth = 2
        Me.btnAlphaPadS.CornerRadius = 15
        Me.btnAlphaPadS.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadS.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadS.GradientBackColor = True
        Me.btnAlphaPadS.Location = New System.Drawing.Point(12, 211)
        Me.btnAlphaPadS.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadS.Name = "btnAlphaPadS"
        Me.btnAlphaPadS.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadS.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadS.TabIndex = 158
        Me.btnAlphaPadS.Text = "s"
        Me.btnAlphaPadS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnSingleLine10
        '
        Me.BtnSingleLine10.BackColor = System.Drawing.Color.Black
        Me.BtnSingleLine10.BorderWidth = 2
        Me.BtnSingleLine10.CornerRadius = 15
        Me.BtnSingleLine10.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSingleLine10.ForeColor = System.Drawing.Color.White
        Me.BtnSingleLine10.GradientBackColor = True
        Me.BtnSingleLine10.Location = New System.Drawing.Point(341, 63)
        Me.BtnSingleLine10.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.BtnSingleLine10.Name = "BtnSingleLine10"
        Me.BtnSingleLine10.ShadeColor = System.Drawing.Color.SkyBlue
        Me.BtnSingleLine10.Size = New System.Drawing.Size(34, 34)
        Me.BtnSingleLine10.TabIndex = 136
        Me.BtnSingleLine10.Text = "?"
        Me.BtnSingleLine10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadN
        '
        Me.btnAlphaPadN.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadN.BorderWidth = 2
        Me.btnAlphaPadN.CornerRadius = 15
        Me.btnAlphaPadN.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadN.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadN.GradientBackColor = True
        Me.btnAlphaPadN.Location = New System.Drawing.Point(63, 162)
        Me.btnAlphaPadN.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadN.Name = "btnAlphaPadN"
        Me.btnAlphaPadN.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadN.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadN.TabIndex = 157
        Me.btnAlphaPadN.Text = "A"
        Me.btnAlphaPadN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadO
        '
        Me.btnAlphaPadO.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadO.BorderWidth = 2
        Me.btnAlphaPadO.CornerRadius = 15
        Me.btnAlphaPadO.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadO.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadO.GradientBackColor = True
        Me.btnAlphaPadO.Location = New System.Drawing.Point(113, 162)
        Me.btnAlphaPadO.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadO.Name = "btnAlphaPadO"
        Me.btnAlphaPadO.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadO.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadO.TabIndex = 156
        Me.btnAlphaPadO.Text = "z"
        Me.btnAlphaPadO.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadP
        '
        Me.btnAlphaPadP.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadP.BorderWidth = 2
        Me.btnAlphaPadP.CornerRadius = 15
        Me.btnAlphaPadP.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadP.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadP.GradientBackColor = True
        Me.btnAlphaPadP.Location = New System.Drawing.Point(164, 162)
        Me.btnAlphaPadP.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadP.Name = "btnAlphaPadP"
        Me.btnAlphaPadP.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadP.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadP.TabIndex = 155
        Me.btnAlphaPadP.Text = "$"
        Me.btnAlphaPadP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadR
        '
        Me.btnAlphaPadR.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadR.BorderWidth = 2
        Me.btnAlphaPadR.CornerRadius = 15
        Me.btnAlphaPadR.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadR.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadR.GradientBackColor = True
        Me.btnAlphaPadR.Location = New System.Drawing.Point(265, 162)
        Me.btnAlphaPadR.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadR.Name = "btnAlphaPadR"
        Me.btnAlphaPadR.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadR.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadR.TabIndex = 153
        Me.btnAlphaPadR.Text = "m"
        Me.btnAlphaPadR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadQ
        '
        Me.btnAlphaPadQ.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadQ.BorderWidth = 2
        Me.btnAlphaPadQ.CornerRadius = 15
        Me.btnAlphaPadQ.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadQ.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadQ.GradientBackColor = True
        Me.btnAlphaPadQ.Location = New System.Drawing.Point(215, 162)
        Me.btnAlphaPadQ.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadQ.Name = "btnAlphaPadQ"
        Me.btnAlphaPadQ.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadQ.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadQ.TabIndex = 150
        Me.btnAlphaPadQ.Text = "J"
        Me.btnAlphaPadQ.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadM
        '
        Me.btnAlphaPadM.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadM.BorderWidth = 2
        Me.btnAlphaPadM.CornerRadius = 15
        Me.btnAlphaPadM.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadM.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadM.GradientBackColor = True
        Me.btnAlphaPadM.Location = New System.Drawing.Point(12, 162)
        Me.btnAlphaPadM.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadM.Name = "btnAlphaPadM"
        Me.btnAlphaPadM.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadM.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadM.TabIndex = 148
        Me.btnAlphaPadM.Text = "e"
        Me.btnAlphaPadM.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadH
        '
        Me.btnAlphaPadH.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadH.BorderWidth = 2
        Me.btnAlphaPadH.CornerRadius = 15
        Me.btnAlphaPadH.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadH.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadH.GradientBackColor = True
        Me.btnAlphaPadH.Location = New System.Drawing.Point(63, 112)
        Me.btnAlphaPadH.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadH.Name = "btnAlphaPadH"
        Me.btnAlphaPadH.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadH.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadH.TabIndex = 146
        Me.btnAlphaPadH.Text = "*"
        Me.btnAlphaPadH.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadI
        '
        Me.btnAlphaPadI.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadI.BorderWidth = 2
        Me.btnAlphaPadI.CornerRadius = 15
        Me.btnAlphaPadI.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadI.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadI.GradientBackColor = True
        Me.btnAlphaPadI.Location = New System.Drawing.Point(113, 112)
        Me.btnAlphaPadI.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadI.Name = "btnAlphaPadI"
        Me.btnAlphaPadI.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadI.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadI.TabIndex = 144
        Me.btnAlphaPadI.Text = "U"
        Me.btnAlphaPadI.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadJ
        '
        Me.btnAlphaPadJ.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadJ.BorderWidth = 2
        Me.btnAlphaPadJ.CornerRadius = 15
        Me.btnAlphaPadJ.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadJ.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadJ.GradientBackColor = True
        Me.btnAlphaPadJ.Location = New System.Drawing.Point(164, 112)
        Me.btnAlphaPadJ.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadJ.Name = "btnAlphaPadJ"
        Me.btnAlphaPadJ.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadJ.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadJ.TabIndex = 142
        Me.btnAlphaPadJ.Text = "T"
        Me.btnAlphaPadJ.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadL
        '
        Me.btnAlphaPadL.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadL.BorderWidth = 2
        Me.btnAlphaPadL.CornerRadius = 15
        Me.btnAlphaPadL.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadL.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadL.GradientBackColor = True
        Me.btnAlphaPadL.Location = New System.Drawing.Point(265, 112)
        Me.btnAlphaPadL.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadL.Name = "btnAlphaPadL"
        Me.btnAlphaPadL.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadL.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadL.TabIndex = 141
        Me.btnAlphaPadL.Text = "m"
        Me.btnAlphaPadL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadK
        '
        Me.btnAlphaPadK.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadK.BorderWidth = 2
        Me.btnAlphaPadK.CornerRadius = 15
        Me.btnAlphaPadK.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadK.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadK.GradientBackColor = True
        Me.btnAlphaPadK.Location = New System.Drawing.Point(215, 112)
        Me.btnAlphaPadK.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadK.Name = "btnAlphaPadK"
        Me.btnAlphaPadK.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadK.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadK.TabIndex = 138
        Me.btnAlphaPadK.Text = "W"
        Me.btnAlphaPadK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadG
        '
        Me.btnAlphaPadG.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadG.BorderWidth = 2
        Me.btnAlphaPadG.CornerRadius = 15
        Me.btnAlphaPadG.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadG.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadG.GradientBackColor = True
        Me.btnAlphaPadG.Location = New System.Drawing.Point(12, 112)
        Me.btnAlphaPadG.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadG.Name = "btnAlphaPadG"
        Me.btnAlphaPadG.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadG.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadG.TabIndex = 137
        Me.btnAlphaPadG.Text = "U"
        Me.btnAlphaPadG.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadCancel
        '
        Me.btnAlphaPadCancel.BorderColor = System.Drawing.Color.Empty
        Me.btnAlphaPadCancel.BorderWidth = 2.0!
        Me.btnAlphaPadCancel.CornerRadius = 15
        Me.btnAlphaPadCancel.DrawBorder = False
        Me.btnAlphaPadCancel.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadCancel.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadCancel.GradientBackColor = True
        Me.btnAlphaPadCancel.HelpText = Nothing
        Me.btnAlphaPadCancel.Image = Global.P2A2021.My.Resources.Resources.cancel
        Me.btnAlphaPadCancel.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAlphaPadCancel.Location = New System.Drawing.Point(13, 260)
        Me.btnAlphaPadCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAlphaPadCancel.Name = "btnAlphaPadCancel"
        Me.btnAlphaPadCancel.RepeatEnabled = False
        Me.btnAlphaPadCancel.RepeatInterval = 200
        Me.btnAlphaPadCancel.RepeatIntervalInitial = 400
        Me.btnAlphaPadCancel.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadCancel.Size = New System.Drawing.Size(71, 46)
        Me.btnAlphaPadCancel.TabIndex = 135
        Me.btnAlphaPadCancel.Text = "Cancel"
        Me.btnAlphaPadCancel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAlphaPadCancel.TextColor = System.Drawing.Color.White
        Me.btnAlphaPadCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnAlphaPadCancel.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAlphaPadCancel.TopFont = New System.Drawing.Font("Segoe UI Semibold", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadCancel.TopText = Nothing
        Me.btnAlphaPadCancel.TopTextColor = System.Drawing.Color.White
        '
        'btnAlphaPadEnter
        '
        Me.btnAlphaPadEnter.BorderColor = System.Drawing.Color.Empty
        Me.btnAlphaPadEnter.BorderWidth = 2.0!
        Me.btnAlphaPadEnter.CornerRadius = 15
        Me.btnAlphaPadEnter.DrawBorder = False
        Me.btnAlphaPadEnter.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadEnter.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadEnter.GradientBackColor = True
        Me.btnAlphaPadEnter.HelpText = Nothing
        Me.btnAlphaPadEnter.Image = Global.P2A2021.My.Resources.Resources.accept
        Me.btnAlphaPadEnter.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAlphaPadEnter.Location = New System.Drawing.Point(447, 260)
        Me.btnAlphaPadEnter.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAlphaPadEnter.Name = "btnAlphaPadEnter"
        Me.btnAlphaPadEnter.RepeatEnabled = False
        Me.btnAlphaPadEnter.RepeatInterval = 200
        Me.btnAlphaPadEnter.RepeatIntervalInitial = 400
        Me.btnAlphaPadEnter.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadEnter.Size = New System.Drawing.Size(71, 46)
        Me.btnAlphaPadEnter.TabIndex = 134
        Me.btnAlphaPadEnter.Text = "Accept"
        Me.btnAlphaPadEnter.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAlphaPadEnter.TextColor = System.Drawing.Color.White
        Me.btnAlphaPadEnter.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnAlphaPadEnter.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAlphaPadEnter.TopFont = New System.Drawing.Font("Segoe UI Semibold", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadEnter.TopText = Nothing
        Me.btnAlphaPadEnter.TopTextColor = System.Drawing.Color.White
        '
        'btnAlphaPadBackspace
        '
        Me.btnAlphaPadBackspace.BorderColor = System.Drawing.Color.Empty
        Me.btnAlphaPadBackspace.BorderWidth = 2.0!
        Me.btnAlphaPadBackspace.CornerRadius = 15
        Me.btnAlphaPadBackspace.DrawBorder = False
        Me.btnAlphaPadBackspace.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadBackspace.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadBackspace.GradientBackColor = True
        Me.btnAlphaPadBackspace.HelpText = Nothing
        Me.btnAlphaPadBackspace.Image = Global.P2A2021.My.Resources.Resources.arrow_left
        Me.btnAlphaPadBackspace.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAlphaPadBackspace.Location = New System.Drawing.Point(447, 7)
        Me.btnAlphaPadBackspace.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAlphaPadBackspace.Name = "btnAlphaPadBackspace"
        Me.btnAlphaPadBackspace.RepeatEnabled = False
        Me.btnAlphaPadBackspace.RepeatInterval = 200
        Me.btnAlphaPadBackspace.RepeatIntervalInitial = 400
        Me.btnAlphaPadBackspace.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadBackspace.Size = New System.Drawing.Size(71, 46)
        Me.btnAlphaPadBackspace.TabIndex = 133
        Me.btnAlphaPadBackspace.Text = "DEL"
        Me.btnAlphaPadBackspace.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAlphaPadBackspace.TextColor = System.Drawing.Color.White
        Me.btnAlphaPadBackspace.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnAlphaPadBackspace.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAlphaPadBackspace.TopFont = New System.Drawing.Font("Segoe UI Semibold", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadBackspace.TopText = Nothing
        Me.btnAlphaPadBackspace.TopTextColor = System.Drawing.Color.White
        '
        'btnClear
        '
        Me.btnClear.BorderColor = System.Drawing.Color.Empty
        Me.btnClear.BorderWidth = 2.0!
        Me.btnClear.CornerRadius = 15
        Me.btnClear.DrawBorder = False
        Me.btnClear.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClear.ForeColor = System.Drawing.Color.White
        Me.btnClear.GradientBackColor = True
        Me.btnClear.HelpText = Nothing
        Me.btnClear.Image = Global.P2A2021.My.Resources.Resources.arrow_redo
        Me.btnClear.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnClear.Location = New System.Drawing.Point(13, 7)
        Me.btnClear.Margin = New System.Windows.Forms.Padding(4)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.RepeatEnabled = False
        Me.btnClear.RepeatInterval = 200
        Me.btnClear.RepeatIntervalInitial = 400
        Me.btnClear.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnClear.Size = New System.Drawing.Size(71, 46)
        Me.btnClear.TabIndex = 132
        Me.btnClear.Text = "Clear"
        Me.btnClear.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnClear.TextColor = System.Drawing.Color.White
        Me.btnClear.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnClear.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnClear.TopFont = New System.Drawing.Font("Segoe UI Semibold", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClear.TopText = Nothing
        Me.btnClear.TopTextColor = System.Drawing.Color.White
        '
        'txtAlphaPadEntry
        '
        Me.txtAlphaPadEntry.BackColor = System.Drawing.Color.SkyBlue
        Me.txtAlphaPadEntry.Font = New System.Drawing.Font("Segoe UI Semibold", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAlphaPadEntry.ForeColor = System.Drawing.Color.Black
        Me.txtAlphaPadEntry.Location = New System.Drawing.Point(92, 13)
        Me.txtAlphaPadEntry.Margin = New System.Windows.Forms.Padding(4)
        Me.txtAlphaPadEntry.Name = "txtAlphaPadEntry"
        Me.txtAlphaPadEntry.Size = New System.Drawing.Size(345, 38)
        Me.txtAlphaPadEntry.TabIndex = 131
        Me.txtAlphaPadEntry.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnAlphaPadB
        '
        Me.btnAlphaPadB.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadB.BorderWidth = 2
        Me.btnAlphaPadB.CornerRadius = 15
        Me.btnAlphaPadB.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadB.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadB.GradientBackColor = True
        Me.btnAlphaPadB.Location = New System.Drawing.Point(63, 63)
        Me.btnAlphaPadB.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadB.Name = "btnAlphaPadB"
        Me.btnAlphaPadB.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadB.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadB.TabIndex = 130
        Me.btnAlphaPadB.Text = "="
        Me.btnAlphaPadB.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadC
        '
        Me.btnAlphaPadC.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadC.BorderWidth = 2
        Me.btnAlphaPadC.CornerRadius = 15
        Me.btnAlphaPadC.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadC.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadC.GradientBackColor = True
        Me.btnAlphaPadC.Location = New System.Drawing.Point(113, 63)
        Me.btnAlphaPadC.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadC.Name = "btnAlphaPadC"
        Me.btnAlphaPadC.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadC.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadC.TabIndex = 129
        Me.btnAlphaPadC.Text = "W"
        Me.btnAlphaPadC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadD
        '
        Me.btnAlphaPadD.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadD.BorderWidth = 2
        Me.btnAlphaPadD.CornerRadius = 15
        Me.btnAlphaPadD.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadD.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadD.GradientBackColor = True
        Me.btnAlphaPadD.Location = New System.Drawing.Point(164, 63)
        Me.btnAlphaPadD.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadD.Name = "btnAlphaPadD"
        Me.btnAlphaPadD.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadD.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadD.TabIndex = 128
        Me.btnAlphaPadD.Text = "$"
        Me.btnAlphaPadD.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadF
        '
        Me.btnAlphaPadF.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadF.BorderWidth = 2
        Me.btnAlphaPadF.CornerRadius = 15
        Me.btnAlphaPadF.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadF.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadF.GradientBackColor = True
        Me.btnAlphaPadF.Location = New System.Drawing.Point(265, 63)
        Me.btnAlphaPadF.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadF.Name = "btnAlphaPadF"
        Me.btnAlphaPadF.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadF.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadF.TabIndex = 127
        Me.btnAlphaPadF.Text = "7"
        Me.btnAlphaPadF.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadE
        '
        Me.btnAlphaPadE.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadE.BorderWidth = 2
        Me.btnAlphaPadE.CornerRadius = 15
        Me.btnAlphaPadE.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadE.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadE.GradientBackColor = True
        Me.btnAlphaPadE.Location = New System.Drawing.Point(215, 63)
        Me.btnAlphaPadE.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadE.Name = "btnAlphaPadE"
        Me.btnAlphaPadE.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadE.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadE.TabIndex = 126
        Me.btnAlphaPadE.Text = "Y"
        Me.btnAlphaPadE.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlphaPadA
        '
        Me.btnAlphaPadA.BackColor = System.Drawing.Color.Black
        Me.btnAlphaPadA.BorderWidth = 2
        Me.btnAlphaPadA.CornerRadius = 15
        Me.btnAlphaPadA.Font = New System.Drawing.Font("Wingdings 2", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAlphaPadA.ForeColor = System.Drawing.Color.White
        Me.btnAlphaPadA.GradientBackColor = True
        Me.btnAlphaPadA.Location = New System.Drawing.Point(12, 63)
        Me.btnAlphaPadA.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnAlphaPadA.Name = "btnAlphaPadA"
        Me.btnAlphaPadA.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnAlphaPadA.Size = New System.Drawing.Size(34, 34)
        Me.btnAlphaPadA.TabIndex = 125
        Me.btnAlphaPadA.Text = "8"
        Me.btnAlphaPadA.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dlgAlphaPad
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(580, 323)
        Me.Controls.Add(Me.btnAlphaPadPoint)
        Me.Controls.Add(Me.BtnSingleLine1)
        Me.Controls.Add(Me.btnAlphaPadSpace)
        Me.Controls.Add(Me.BtnSingleLine2)
        Me.Controls.Add(Me.btnAlphaPadY)
        Me.Controls.Add(Me.BtnSingleLine3)
        Me.Controls.Add(Me.btnAlphaPadZ)
        Me.Controls.Add(Me.BtnSingleLine4)
        Me.Controls.Add(Me.btnAlphaPadT)
        Me.Controls.Add(Me.BtnSingleLine5)
        Me.Controls.Add(Me.btnAlphaPadU)
        Me.Controls.Add(Me.BtnSingleLine6)
        Me.Controls.Add(Me.btnAlphaPadV)
        Me.Controls.Add(Me.BtnSingleLine7)
        Me.Controls.Add(Me.btnAlphaPadX)
        Me.Controls.Add(Me.BtnSingleLine8)
        Me.Controls.Add(Me.btnAlphaPadW)
        Me.Controls.Add(Me.BtnSingleLine9)
        Me.Controls.Add(Me.btnAlphaPadS)
        Me.Controls.Add(Me.BtnSingleLine10)
        Me.Controls.Add(Me.btnAlphaPadN)
        Me.Controls.Add(Me.btnAlphaPadO)
        Me.Controls.Add(Me.btnAlphaPadP)
        Me.Controls.Add(Me.btnAlphaPadR)
        Me.Controls.Add(Me.btnAlphaPadQ)
        Me.Controls.Add(Me.btnAlphaPadM)
        Me.Controls.Add(Me.btnAlphaPadH)
        Me.Controls.Add(Me.btnAlphaPadI)
        Me.Controls.Add(Me.btnAlphaPadJ)
        Me.Controls.Add(Me.btnAlphaPadL)
        Me.Controls.Add(Me.btnAlphaPadK)
        Me.Controls.Add(Me.btnAlphaPadG)
        Me.Controls.Add(Me.btnAlphaPadCancel)
        Me.Controls.Add(Me.btnAlphaPadEnter)
        Me.Controls.Add(Me.btnAlphaPadBackspace)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.txtAlphaPadEntry)
        Me.Controls.Add(Me.btnAlphaPadB)
        Me.Controls.Add(Me.btnAlphaPadC)
        Me.Controls.Add(Me.btnAlphaPadD)
        Me.Controls.Add(Me.btnAlphaPadF)
        Me.Controls.Add(Me.btnAlphaPadE)
        Me.Controls.Add(Me.btnAlphaPadA)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgAlphaPad"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dlgAlphaPad"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnAlphaPadPoint As BtnSingleLine
    Friend WithEvents BtnSingleLine1 As BtnSingleLine
    Friend WithEvents btnAlphaPadSpace As BtnSingleLine
    Friend WithEvents BtnSingleLine2 As BtnSingleLine
    Friend WithEvents btnAlphaPadY As BtnSingleLine
    Friend WithEvents BtnSingleLine3 As BtnSingleLine
    Friend WithEvents btnAlphaPadZ As BtnSingleLine
    Friend WithEvents BtnSingleLine4 As BtnSingleLine
    Friend WithEvents btnAlphaPadT As BtnSingleLine
    Friend WithEvents BtnSingleLine5 As BtnSingleLine
    Friend WithEvents btnAlphaPadU As BtnSingleLine
    Friend WithEvents BtnSingleLine6 As BtnSingleLine
    Friend WithEvents btnAlphaPadV As BtnSingleLine
    Friend WithEvents BtnSingleLine7 As BtnSingleLine
    Friend WithEvents btnAlphaPadX As BtnSingleLine
    Friend WithEvents BtnSingleLine8 As BtnSingleLine
    Friend WithEvents btnAlphaPadW As BtnSingleLine
    Friend WithEvents BtnSingleLine9 As BtnSingleLine
    Friend WithEvents btnAlphaPadS As BtnSingleLine
    Friend WithEvents BtnSingleLine10 As BtnSingleLine
    Friend WithEvents btnAlphaPadN As BtnSingleLine
    Friend WithEvents btnAlphaPadO As BtnSingleLine
    Friend WithEvents btnAlphaPadP As BtnSingleLine
    Friend WithEvents btnAlphaPadR As BtnSingleLine
    Friend WithEvents btnAlphaPadQ As BtnSingleLine
    Friend WithEvents btnAlphaPadM As BtnSingleLine
    Friend WithEvents btnAlphaPadH As BtnSingleLine
    Friend WithEvents btnAlphaPadI As BtnSingleLine
    Friend WithEvents btnAlphaPadJ As BtnSingleLine
    Friend WithEvents btnAlphaPadL As BtnSingleLine
    Friend WithEvents btnAlphaPadK As BtnSingleLine
    Friend WithEvents btnAlphaPadG As BtnSingleLine
    Friend WithEvents btnAlphaPadCancel As BtnRoundCorner
    Friend WithEvents btnAlphaPadEnter As BtnRoundCorner
    Friend WithEvents btnAlphaPadBackspace As BtnRoundCorner
    Friend WithEvents btnClear As BtnRoundCorner
    Friend WithEvents txtAlphaPadEntry As System.Windows.Forms.TextBox
    Friend WithEvents btnAlphaPadB As BtnSingleLine
    Friend WithEvents btnAlphaPadC As BtnSingleLine
    Friend WithEvents btnAlphaPadD As BtnSingleLine
    Friend WithEvents btnAlphaPadF As BtnSingleLine
    Friend WithEvents btnAlphaPadE As BtnSingleLine
    Friend WithEvents btnAlphaPadA As BtnSingleLine
End Class
