Imports P2A2021
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucATCFreq
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblFreq = New System.Windows.Forms.Label()
        Me.bsATCCtlr = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.bsATCCtlr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.Color.Transparent
        Me.lblName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsATCCtlr, "Name", True))
        Me.lblName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.ForeColor = System.Drawing.Color.Aqua
        Me.lblName.Location = New System.Drawing.Point(0, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(186, 25)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Label4"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFreq
        '
        Me.lblFreq.BackColor = System.Drawing.Color.Transparent
        Me.lblFreq.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsATCCtlr, "CurrentFreq", True))
        Me.lblFreq.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblFreq.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFreq.ForeColor = System.Drawing.Color.Aqua
        Me.lblFreq.Location = New System.Drawing.Point(119, 0)
        Me.lblFreq.Name = "lblFreq"
        Me.lblFreq.Size = New System.Drawing.Size(67, 25)
        Me.lblFreq.TabIndex = 2
        Me.lblFreq.Text = "123.45"
        Me.lblFreq.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'bsATCCtlr
        '
        Me.bsATCCtlr.DataSource = GetType(ATCController)
        '
        'ucATCFreq
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.lblFreq)
        Me.Controls.Add(Me.lblName)
        Me.Name = "ucATCFreq"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 25, 0)
        Me.Size = New System.Drawing.Size(211, 25)
        CType(Me.bsATCCtlr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblFreq As System.Windows.Forms.Label
    Friend WithEvents bsATCCtlr As System.Windows.Forms.BindingSource
End Class
