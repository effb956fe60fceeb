<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHotKeySet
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
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.btnClearPTTHotKey = New System.Windows.Forms.Button()
        Me.txtKeyCode = New System.Windows.Forms.TextBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.btnSet = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox10.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.btnClearPTTHotKey)
        Me.GroupBox10.Controls.Add(Me.txtKeyCode)
        Me.GroupBox10.Controls.Add(Me.Label49)
        Me.GroupBox10.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox10.ForeColor = System.Drawing.Color.White
        Me.GroupBox10.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(469, 50)
        Me.GroupBox10.TabIndex = 21
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Key"
        '
        'btnClearPTTHotKey
        '
        Me.btnClearPTTHotKey.BackColor = System.Drawing.Color.SlateGray
        Me.btnClearPTTHotKey.Location = New System.Drawing.Point(252, 18)
        Me.btnClearPTTHotKey.Name = "btnClearPTTHotKey"
        Me.btnClearPTTHotKey.Size = New System.Drawing.Size(75, 23)
        Me.btnClearPTTHotKey.TabIndex = 15
        Me.btnClearPTTHotKey.Text = "Clear"
        Me.btnClearPTTHotKey.UseVisualStyleBackColor = False
        '
        'txtKeyCode
        '
        Me.txtKeyCode.BackColor = System.Drawing.Color.SlateGray
        Me.txtKeyCode.ForeColor = System.Drawing.Color.White
        Me.txtKeyCode.Location = New System.Drawing.Point(110, 18)
        Me.txtKeyCode.Margin = New System.Windows.Forms.Padding(4)
        Me.txtKeyCode.Name = "txtKeyCode"
        Me.txtKeyCode.Size = New System.Drawing.Size(113, 22)
        Me.txtKeyCode.TabIndex = 13
        '
        'Label49
        '
        Me.Label49.Location = New System.Drawing.Point(-3, 18)
        Me.Label49.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(111, 26)
        Me.Label49.TabIndex = 12
        Me.Label49.Text = "PTT KEY"
        Me.Label49.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnSet
        '
        Me.btnSet.BackColor = System.Drawing.Color.SlateGray
        Me.btnSet.Location = New System.Drawing.Point(370, 59)
        Me.btnSet.Name = "btnSet"
        Me.btnSet.Size = New System.Drawing.Size(75, 23)
        Me.btnSet.TabIndex = 16
        Me.btnSet.Text = "Set"
        Me.btnSet.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.SlateGray
        Me.btnCancel.Location = New System.Drawing.Point(252, 59)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 22
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'frmHotKeySet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(469, 94)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSet)
        Me.Controls.Add(Me.GroupBox10)
        Me.Name = "frmHotKeySet"
        Me.Text = "Key Setting"
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox10 As GroupBox
    Friend WithEvents btnClearPTTHotKey As Button
    Friend WithEvents txtKeyCode As TextBox
    Friend WithEvents Label49 As Label
    Friend WithEvents btnSet As Button
    Friend WithEvents btnCancel As Button
End Class
