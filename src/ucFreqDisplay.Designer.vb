<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFreqDisplay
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
        Me.RndPanel1 = New P2A2021.RndPanel()
        Me.listFreqs = New System.Windows.Forms.ListBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.numRange = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RndPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.numRange, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RndPanel1
        '
        Me.RndPanel1.BackColor = System.Drawing.Color.Black
        Me.RndPanel1.BorderColor = System.Drawing.Color.PowderBlue
        Me.RndPanel1.BorderWidth = 5.0!
        Me.RndPanel1.Controls.Add(Me.listFreqs)
        Me.RndPanel1.Controls.Add(Me.Panel1)
        Me.RndPanel1.Controls.Add(Me.Label1)
        Me.RndPanel1.CornerRadius = 15
        Me.RndPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RndPanel1.ForeColor = System.Drawing.Color.PowderBlue
        Me.RndPanel1.Location = New System.Drawing.Point(4, 5)
        Me.RndPanel1.Margin = New System.Windows.Forms.Padding(2)
        Me.RndPanel1.Name = "RndPanel1"
        Me.RndPanel1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.RndPanel1.Size = New System.Drawing.Size(212, 409)
        Me.RndPanel1.TabIndex = 2
        '
        'listFreqs
        '
        Me.listFreqs.AccessibleName = "CMBFreqs"
        Me.listFreqs.BackColor = System.Drawing.Color.Black
        Me.listFreqs.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.listFreqs.DisplayMember = "ShortNameAndFreq"
        Me.listFreqs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listFreqs.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.listFreqs.ForeColor = System.Drawing.Color.Aqua
        Me.listFreqs.FormattingEnabled = True
        Me.listFreqs.ItemHeight = 16
        Me.listFreqs.Location = New System.Drawing.Point(4, 61)
        Me.listFreqs.Margin = New System.Windows.Forms.Padding(2)
        Me.listFreqs.Name = "listFreqs"
        Me.listFreqs.Size = New System.Drawing.Size(204, 343)
        Me.listFreqs.TabIndex = 4
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.numRange)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(4, 33)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(204, 28)
        Me.Panel1.TabIndex = 3
        '
        'numRange
        '
        Me.numRange.AccessibleName = "NUDRngFreq"
        Me.numRange.BackColor = System.Drawing.Color.Black
        Me.numRange.Dock = System.Windows.Forms.DockStyle.Left
        Me.numRange.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numRange.ForeColor = System.Drawing.Color.Aqua
        Me.numRange.Increment = New Decimal(New Integer() {25, 0, 0, 0})
        Me.numRange.Location = New System.Drawing.Point(65, 0)
        Me.numRange.Margin = New System.Windows.Forms.Padding(2)
        Me.numRange.Maximum = New Decimal(New Integer() {250, 0, 0, 0})
        Me.numRange.Minimum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.numRange.Name = "numRange"
        Me.numRange.Size = New System.Drawing.Size(56, 19)
        Me.numRange.TabIndex = 7
        Me.numRange.Value = New Decimal(New Integer() {25, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(0, 0)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 28)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Max Range"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(4, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(204, 28)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Nearby Controllers"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ucFreqDisplay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.RndPanel1)
        Me.ForeColor = System.Drawing.Color.PowderBlue
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MinimumSize = New System.Drawing.Size(188, 406)
        Me.Name = "ucFreqDisplay"
        Me.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Size = New System.Drawing.Size(220, 419)
        Me.RndPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.numRange, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RndPanel1 As RndPanel
    Friend WithEvents listFreqs As System.Windows.Forms.ListBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents numRange As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
