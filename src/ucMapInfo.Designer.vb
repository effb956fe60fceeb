<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ucMapInfo
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.gbInfo = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblLeft = New System.Windows.Forms.Label()
        Me.lblRightBot = New System.Windows.Forms.Label()
        Me.lblRight = New System.Windows.Forms.Label()
        Me.gbInfo.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbInfo
        '
        Me.gbInfo.Controls.Add(Me.TableLayoutPanel1)
        Me.gbInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbInfo.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbInfo.ForeColor = System.Drawing.SystemColors.Control
        Me.gbInfo.Location = New System.Drawing.Point(0, 0)
        Me.gbInfo.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.gbInfo.Name = "gbInfo"
        Me.gbInfo.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.gbInfo.Size = New System.Drawing.Size(281, 93)
        Me.gbInfo.TabIndex = 0
        Me.gbInfo.TabStop = False
        Me.gbInfo.Text = "Info"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblLeft, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblRightBot, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblRight, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(2, 14)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 60.21505!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 39.78495!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(277, 77)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'lblLeft
        '
        Me.lblLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblLeft.Location = New System.Drawing.Point(2, 0)
        Me.lblLeft.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLeft.Name = "lblLeft"
        Me.TableLayoutPanel1.SetRowSpan(Me.lblLeft, 2)
        Me.lblLeft.Size = New System.Drawing.Size(134, 77)
        Me.lblLeft.TabIndex = 0
        '
        'lblRightBot
        '
        Me.lblRightBot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRightBot.Location = New System.Drawing.Point(140, 46)
        Me.lblRightBot.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblRightBot.Name = "lblRightBot"
        Me.lblRightBot.Size = New System.Drawing.Size(135, 31)
        Me.lblRightBot.TabIndex = 1
        '
        'lblRight
        '
        Me.lblRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRight.Location = New System.Drawing.Point(140, 0)
        Me.lblRight.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblRight.Name = "lblRight"
        Me.lblRight.Size = New System.Drawing.Size(135, 46)
        Me.lblRight.TabIndex = 2
        '
        'ucMapInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.gbInfo)
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Name = "ucMapInfo"
        Me.Size = New System.Drawing.Size(281, 93)
        Me.gbInfo.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gbInfo As GroupBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents lblRightBot As Label
    Friend WithEvents lblLeft As Label
    Friend WithEvents lblRight As Label
End Class
