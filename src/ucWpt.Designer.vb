<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucWpt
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
        Me.lblFixId = New System.Windows.Forms.Label()
        Me.lblTrack = New System.Windows.Forms.Label()
        Me.lblDistance = New System.Windows.Forms.Label()
        Me.lblAlt = New System.Windows.Forms.Label()
        Me.bsWpt = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.bsWpt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblFixId
        '
        Me.lblFixId.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsWpt, "Identifier", True))
        Me.lblFixId.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblFixId.Location = New System.Drawing.Point(0, 0)
        Me.lblFixId.Name = "lblFixId"
        Me.lblFixId.Size = New System.Drawing.Size(63, 27)
        Me.lblFixId.TabIndex = 0
        Me.lblFixId.Text = Nothing
        '
        'lblTrack
        '
        Me.lblTrack.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsWpt, "Track", True))
        Me.lblTrack.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblTrack.Location = New System.Drawing.Point(63, 0)
        Me.lblTrack.Name = "lblTrack"
        Me.lblTrack.Size = New System.Drawing.Size(65, 27)
        Me.lblTrack.TabIndex = 1
        Me.lblTrack.Text = Nothing
        '
        'lblDistance
        '
        Me.lblDistance.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsWpt, "TrackDistance", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "#0.0"))
        Me.lblDistance.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblDistance.Location = New System.Drawing.Point(128, 0)
        Me.lblDistance.Name = "lblDistance"
        Me.lblDistance.Size = New System.Drawing.Size(59, 27)
        Me.lblDistance.TabIndex = 2
        Me.lblDistance.Text = Nothing
        '
        'lblAlt
        '
        Me.lblAlt.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsWpt, "AltitudeConstraintString", True))
        Me.lblAlt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAlt.Location = New System.Drawing.Point(187, 0)
        Me.lblAlt.Name = "lblAlt"
        Me.lblAlt.Size = New System.Drawing.Size(102, 27)
        Me.lblAlt.TabIndex = 3
        Me.lblAlt.Text = Nothing
        '
        'bsWpt
        '
        Me.bsWpt.DataSource = GetType(P2A2021.FPWpt)
        '
        'ucWpt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.lblAlt)
        Me.Controls.Add(Me.lblDistance)
        Me.Controls.Add(Me.lblTrack)
        Me.Controls.Add(Me.lblFixId)
        Me.Name = "ucWpt"
        Me.Size = New System.Drawing.Size(289, 27)
        CType(Me.bsWpt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblFixId As Label
    Friend WithEvents lblTrack As Label
    Friend WithEvents lblDistance As Label
    Friend WithEvents bsWpt As BindingSource
    Friend WithEvents lblAlt As Label
End Class
