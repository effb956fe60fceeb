<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgNumPad
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnPlusMinus = New P2A2021.BtnSingleLine()
        Me.txtFreqEnter = New System.Windows.Forms.TextBox()
        Me.btnNum0 = New P2A2021.BtnSingleLine()
        Me.btnNum9 = New P2A2021.BtnSingleLine()
        Me.btnNum2 = New P2A2021.BtnSingleLine()
        Me.btnNum3 = New P2A2021.BtnSingleLine()
        Me.btnNum4 = New P2A2021.BtnSingleLine()
        Me.btnNum7 = New P2A2021.BtnSingleLine()
        Me.btnNum8 = New P2A2021.BtnSingleLine()
        Me.btnNum6 = New P2A2021.BtnSingleLine()
        Me.btnNum5 = New P2A2021.BtnSingleLine()
        Me.btnNum1 = New P2A2021.BtnSingleLine()
        Me.btnCancel = New P2A2021.BtnRoundCorner()
        Me.btnEnter = New P2A2021.BtnRoundCorner()
        Me.btnBackspace = New P2A2021.BtnRoundCorner()
        Me.btnClear = New P2A2021.BtnRoundCorner()
        Me.SuspendLayout()
        '
        'btnPlusMinus
        '
        Me.btnPlusMinus.BackColor = System.Drawing.Color.Black
        Me.btnPlusMinus.BorderWidth = 2
        Me.btnPlusMinus.CornerRadius = 15
        Me.btnPlusMinus.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPlusMinus.ForeColor = System.Drawing.Color.White
        Me.btnPlusMinus.GradientBackColor = True
        Me.btnPlusMinus.Location = New System.Drawing.Point(64, 277)
        Me.btnPlusMinus.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnPlusMinus.Name = "btnPlusMinus"
        Me.btnPlusMinus.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnPlusMinus.Size = New System.Drawing.Size(45, 45)
        Me.btnPlusMinus.TabIndex = 47
        Me.btnPlusMinus.Text = "+/-"
        Me.btnPlusMinus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtFreqEnter
        '
        Me.txtFreqEnter.BackColor = System.Drawing.Color.SkyBlue
        Me.txtFreqEnter.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFreqEnter.Location = New System.Drawing.Point(104, 18)
        Me.txtFreqEnter.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFreqEnter.Name = "txtFreqEnter"
        Me.txtFreqEnter.Size = New System.Drawing.Size(132, 38)
        Me.txtFreqEnter.TabIndex = 42
        Me.txtFreqEnter.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnNum0
        '
        Me.btnNum0.BackColor = System.Drawing.Color.Black
        Me.btnNum0.BorderWidth = 2
        Me.btnNum0.CornerRadius = 15
        Me.btnNum0.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNum0.ForeColor = System.Drawing.Color.White
        Me.btnNum0.GradientBackColor = True
        Me.btnNum0.Location = New System.Drawing.Point(140, 277)
        Me.btnNum0.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnNum0.Name = "btnNum0"
        Me.btnNum0.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnNum0.Size = New System.Drawing.Size(45, 45)
        Me.btnNum0.TabIndex = 41
        Me.btnNum0.Text = "0"
        Me.btnNum0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnNum9
        '
        Me.btnNum9.BackColor = System.Drawing.Color.Black
        Me.btnNum9.BorderWidth = 2
        Me.btnNum9.CornerRadius = 15
        Me.btnNum9.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNum9.ForeColor = System.Drawing.Color.White
        Me.btnNum9.GradientBackColor = True
        Me.btnNum9.Location = New System.Drawing.Point(216, 208)
        Me.btnNum9.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnNum9.Name = "btnNum9"
        Me.btnNum9.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnNum9.Size = New System.Drawing.Size(45, 45)
        Me.btnNum9.TabIndex = 40
        Me.btnNum9.Text = "9"
        Me.btnNum9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnNum2
        '
        Me.btnNum2.BackColor = System.Drawing.Color.Black
        Me.btnNum2.BorderWidth = 2
        Me.btnNum2.CornerRadius = 15
        Me.btnNum2.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNum2.ForeColor = System.Drawing.Color.White
        Me.btnNum2.GradientBackColor = True
        Me.btnNum2.Location = New System.Drawing.Point(140, 71)
        Me.btnNum2.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnNum2.Name = "btnNum2"
        Me.btnNum2.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnNum2.Size = New System.Drawing.Size(45, 45)
        Me.btnNum2.TabIndex = 39
        Me.btnNum2.Text = "2"
        Me.btnNum2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnNum3
        '
        Me.btnNum3.BackColor = System.Drawing.Color.Black
        Me.btnNum3.BorderWidth = 2
        Me.btnNum3.CornerRadius = 15
        Me.btnNum3.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNum3.ForeColor = System.Drawing.Color.White
        Me.btnNum3.GradientBackColor = True
        Me.btnNum3.Location = New System.Drawing.Point(216, 71)
        Me.btnNum3.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnNum3.Name = "btnNum3"
        Me.btnNum3.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnNum3.Size = New System.Drawing.Size(45, 45)
        Me.btnNum3.TabIndex = 38
        Me.btnNum3.Text = "3"
        Me.btnNum3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnNum4
        '
        Me.btnNum4.BackColor = System.Drawing.Color.Black
        Me.btnNum4.BorderWidth = 2
        Me.btnNum4.CornerRadius = 15
        Me.btnNum4.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNum4.ForeColor = System.Drawing.Color.White
        Me.btnNum4.GradientBackColor = True
        Me.btnNum4.Location = New System.Drawing.Point(64, 140)
        Me.btnNum4.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnNum4.Name = "btnNum4"
        Me.btnNum4.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnNum4.Size = New System.Drawing.Size(45, 45)
        Me.btnNum4.TabIndex = 37
        Me.btnNum4.Text = "4"
        Me.btnNum4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnNum7
        '
        Me.btnNum7.BackColor = System.Drawing.Color.Black
        Me.btnNum7.BorderWidth = 2
        Me.btnNum7.CornerRadius = 15
        Me.btnNum7.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNum7.ForeColor = System.Drawing.Color.White
        Me.btnNum7.GradientBackColor = True
        Me.btnNum7.Location = New System.Drawing.Point(64, 208)
        Me.btnNum7.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnNum7.Name = "btnNum7"
        Me.btnNum7.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnNum7.Size = New System.Drawing.Size(45, 45)
        Me.btnNum7.TabIndex = 36
        Me.btnNum7.Text = "7"
        Me.btnNum7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnNum8
        '
        Me.btnNum8.BackColor = System.Drawing.Color.Black
        Me.btnNum8.BorderWidth = 2
        Me.btnNum8.CornerRadius = 15
        Me.btnNum8.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNum8.ForeColor = System.Drawing.Color.White
        Me.btnNum8.GradientBackColor = True
        Me.btnNum8.Location = New System.Drawing.Point(140, 208)
        Me.btnNum8.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnNum8.Name = "btnNum8"
        Me.btnNum8.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnNum8.Size = New System.Drawing.Size(45, 45)
        Me.btnNum8.TabIndex = 35
        Me.btnNum8.Text = "8"
        Me.btnNum8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnNum6
        '
        Me.btnNum6.BackColor = System.Drawing.Color.Black
        Me.btnNum6.BorderWidth = 2
        Me.btnNum6.CornerRadius = 15
        Me.btnNum6.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNum6.ForeColor = System.Drawing.Color.White
        Me.btnNum6.GradientBackColor = True
        Me.btnNum6.Location = New System.Drawing.Point(216, 140)
        Me.btnNum6.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnNum6.Name = "btnNum6"
        Me.btnNum6.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnNum6.Size = New System.Drawing.Size(45, 45)
        Me.btnNum6.TabIndex = 34
        Me.btnNum6.Text = "6"
        Me.btnNum6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnNum5
        '
        Me.btnNum5.BackColor = System.Drawing.Color.Black
        Me.btnNum5.BorderWidth = 2
        Me.btnNum5.CornerRadius = 15
        Me.btnNum5.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNum5.ForeColor = System.Drawing.Color.White
        Me.btnNum5.GradientBackColor = True
        Me.btnNum5.Location = New System.Drawing.Point(140, 140)
        Me.btnNum5.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnNum5.Name = "btnNum5"
        Me.btnNum5.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnNum5.Size = New System.Drawing.Size(45, 45)
        Me.btnNum5.TabIndex = 33
        Me.btnNum5.Text = "5"
        Me.btnNum5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnNum1
        '
        Me.btnNum1.BackColor = System.Drawing.Color.Black
        Me.btnNum1.BorderWidth = 2
        Me.btnNum1.CornerRadius = 15
        Me.btnNum1.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNum1.ForeColor = System.Drawing.Color.White
        Me.btnNum1.GradientBackColor = True
        Me.btnNum1.Location = New System.Drawing.Point(64, 71)
        Me.btnNum1.Margin = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.btnNum1.Name = "btnNum1"
        Me.btnNum1.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnNum1.Size = New System.Drawing.Size(45, 45)
        Me.btnNum1.TabIndex = 32
        Me.btnNum1.Text = "1"
        Me.btnNum1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnCancel
        '
        Me.btnCancel.BorderColor = System.Drawing.Color.AliceBlue
        Me.btnCancel.BorderWidth = 2.0!
        Me.btnCancel.CornerRadius = 15
        Me.btnCancel.DrawBorder = False
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.GradientBackColor = True
        Me.btnCancel.HelpText = Nothing
        Me.btnCancel.Image = Global.P2A2021.My.Resources.Pics_32x.cancel
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCancel.Location = New System.Drawing.Point(13, 330)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RepeatEnabled = False
        Me.btnCancel.RepeatInterval = 200
        Me.btnCancel.RepeatIntervalInitial = 400
        Me.btnCancel.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnCancel.Size = New System.Drawing.Size(85, 52)
        Me.btnCancel.TabIndex = 46
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCancel.TextColor = System.Drawing.Color.White
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnCancel.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCancel.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.TopText = Nothing
        Me.btnCancel.TopTextColor = System.Drawing.Color.White
        '
        'btnEnter
        '
        Me.btnEnter.BorderColor = System.Drawing.Color.AliceBlue
        Me.btnEnter.BorderWidth = 2.0!
        Me.btnEnter.CornerRadius = 15
        Me.btnEnter.DrawBorder = False
        Me.btnEnter.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEnter.ForeColor = System.Drawing.Color.White
        Me.btnEnter.GradientBackColor = True
        Me.btnEnter.HelpText = Nothing
        Me.btnEnter.Image = Global.P2A2021.My.Resources.Pics_32x.accept
        Me.btnEnter.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnEnter.Location = New System.Drawing.Point(242, 330)
        Me.btnEnter.Margin = New System.Windows.Forms.Padding(4)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.RepeatEnabled = False
        Me.btnEnter.RepeatInterval = 200
        Me.btnEnter.RepeatIntervalInitial = 400
        Me.btnEnter.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnEnter.Size = New System.Drawing.Size(85, 52)
        Me.btnEnter.TabIndex = 45
        Me.btnEnter.Text = "Enter"
        Me.btnEnter.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnEnter.TextColor = System.Drawing.Color.White
        Me.btnEnter.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnEnter.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnEnter.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEnter.TopText = Nothing
        Me.btnEnter.TopTextColor = System.Drawing.Color.White
        '
        'btnBackspace
        '
        Me.btnBackspace.BorderColor = System.Drawing.Color.AliceBlue
        Me.btnBackspace.BorderWidth = 2.0!
        Me.btnBackspace.CornerRadius = 15
        Me.btnBackspace.DrawBorder = False
        Me.btnBackspace.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBackspace.ForeColor = System.Drawing.Color.White
        Me.btnBackspace.GradientBackColor = True
        Me.btnBackspace.HelpText = Nothing
        Me.btnBackspace.Image = Global.P2A2021.My.Resources.Pics_32x.arrow_left
        Me.btnBackspace.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnBackspace.Location = New System.Drawing.Point(242, 13)
        Me.btnBackspace.Margin = New System.Windows.Forms.Padding(4)
        Me.btnBackspace.Name = "btnBackspace"
        Me.btnBackspace.RepeatEnabled = False
        Me.btnBackspace.RepeatInterval = 200
        Me.btnBackspace.RepeatIntervalInitial = 400
        Me.btnBackspace.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnBackspace.Size = New System.Drawing.Size(85, 52)
        Me.btnBackspace.TabIndex = 44
        Me.btnBackspace.Text = "Backspace"
        Me.btnBackspace.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnBackspace.TextColor = System.Drawing.Color.White
        Me.btnBackspace.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnBackspace.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnBackspace.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBackspace.TopText = Nothing
        Me.btnBackspace.TopTextColor = System.Drawing.Color.White
        '
        'btnClear
        '
        Me.btnClear.BorderColor = System.Drawing.Color.AliceBlue
        Me.btnClear.BorderWidth = 2.0!
        Me.btnClear.CornerRadius = 15
        Me.btnClear.DrawBorder = False
        Me.btnClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClear.ForeColor = System.Drawing.Color.White
        Me.btnClear.GradientBackColor = True
        Me.btnClear.HelpText = Nothing
        Me.btnClear.Image = Global.P2A2021.My.Resources.Pics_32x.arrow_redo
        Me.btnClear.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnClear.Location = New System.Drawing.Point(13, 13)
        Me.btnClear.Margin = New System.Windows.Forms.Padding(4)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.RepeatEnabled = False
        Me.btnClear.RepeatInterval = 200
        Me.btnClear.RepeatIntervalInitial = 400
        Me.btnClear.ShadeColor = System.Drawing.Color.SkyBlue
        Me.btnClear.Size = New System.Drawing.Size(85, 52)
        Me.btnClear.TabIndex = 43
        Me.btnClear.Text = "Clear"
        Me.btnClear.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnClear.TextColor = System.Drawing.Color.White
        Me.btnClear.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnClear.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnClear.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClear.TopText = Nothing
        Me.btnClear.TopTextColor = System.Drawing.Color.White
        '
        'dlgNumPad
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(338, 396)
        Me.Controls.Add(Me.btnPlusMinus)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.btnBackspace)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.txtFreqEnter)
        Me.Controls.Add(Me.btnNum0)
        Me.Controls.Add(Me.btnNum9)
        Me.Controls.Add(Me.btnNum2)
        Me.Controls.Add(Me.btnNum3)
        Me.Controls.Add(Me.btnNum4)
        Me.Controls.Add(Me.btnNum7)
        Me.Controls.Add(Me.btnNum8)
        Me.Controls.Add(Me.btnNum6)
        Me.Controls.Add(Me.btnNum5)
        Me.Controls.Add(Me.btnNum1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgNumPad"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Num Pad"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnPlusMinus As BtnSingleLine
    Friend WithEvents btnCancel As BtnRoundCorner
    Friend WithEvents btnEnter As BtnRoundCorner
    Friend WithEvents btnBackspace As BtnRoundCorner
    Friend WithEvents btnClear As BtnRoundCorner
    Friend WithEvents txtFreqEnter As TextBox
    Friend WithEvents btnNum0 As BtnSingleLine
    Friend WithEvents btnNum9 As BtnSingleLine
    Friend WithEvents btnNum2 As BtnSingleLine
    Friend WithEvents btnNum3 As BtnSingleLine
    Friend WithEvents btnNum4 As BtnSingleLine
    Friend WithEvents btnNum7 As BtnSingleLine
    Friend WithEvents btnNum8 As BtnSingleLine
    Friend WithEvents btnNum6 As BtnSingleLine
    Friend WithEvents btnNum5 As BtnSingleLine
    Friend WithEvents btnNum1 As BtnSingleLine
End Class
