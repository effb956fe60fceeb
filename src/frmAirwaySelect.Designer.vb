<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAirwaySelect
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
        Me.ucAirwaySelect1 = New ucAirwaySelect()
        Me.SuspendLayout()
        '
        'ucAirwaySelect1
        '
        Me.ucAirwaySelect1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucAirwaySelect1.Location = New System.Drawing.Point(0, 0)
        Me.ucAirwaySelect1.Name = "ucAirwaySelect1"
        Me.ucAirwaySelect1.Size = New System.Drawing.Size(341, 517)
        Me.ucAirwaySelect1.TabIndex = 0
        '
        'frmAirwaySelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(341, 517)
        Me.Controls.Add(Me.ucAirwaySelect1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmAirwaySelect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Airway"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ucAirwaySelect1 As ucAirwaySelect

End Class
