Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
<DefaultEvent("Click")>
Partial Class ucRadioFreqDisplay
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.layoutCom1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblFreqName = New System.Windows.Forms.Label()
        Me.btnCom = New P2A2021.Btn2LineDisplay()
        Me.layoutCom1.SuspendLayout()
        Me.SuspendLayout()
        '
        'layoutCom1
        '
        Me.layoutCom1.ColumnCount = 1
        Me.layoutCom1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.layoutCom1.Controls.Add(Me.lblFreqName, 0, 1)
        Me.layoutCom1.Controls.Add(Me.btnCom, 0, 0)
        Me.layoutCom1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.layoutCom1.Location = New System.Drawing.Point(0, 0)
        Me.layoutCom1.Name = "layoutCom1"
        Me.layoutCom1.RowCount = 2
        Me.layoutCom1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.layoutCom1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.layoutCom1.Size = New System.Drawing.Size(150, 180)
        Me.layoutCom1.TabIndex = 9
        '
        'lblFreqName
        '
        Me.lblFreqName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFreqName.Font = New System.Drawing.Font("Courier New", 7.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFreqName.ForeColor = System.Drawing.Color.White
        Me.lblFreqName.Location = New System.Drawing.Point(3, 90)
        Me.lblFreqName.Name = "lblFreqName"
        Me.lblFreqName.Size = New System.Drawing.Size(144, 90)
        Me.lblFreqName.TabIndex = 0
        Me.lblFreqName.Text = "ADF1"
        Me.lblFreqName.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnCom
        '
        Me.btnCom.BotAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCom.BotFont = New System.Drawing.Font("Courier New", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCom.BotHeightPercent = 60
        Me.btnCom.BotText = "ADF1"
        Me.btnCom.BotTextColor = System.Drawing.Color.Lime
        Me.btnCom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCom.Location = New System.Drawing.Point(3, 3)
        Me.btnCom.Name = "btnCom"
        Me.btnCom.Size = New System.Drawing.Size(144, 84)
        Me.btnCom.TabIndex = 1
        Me.btnCom.TopAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCom.TopFont = New System.Drawing.Font("Courier New", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCom.TopHeightPercent = 40
        Me.btnCom.TopText = "COM 123"
        Me.btnCom.TopTextColor = System.Drawing.Color.White
        '
        'ucRadioFreqDisplay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.layoutCom1)
        Me.Name = "ucRadioFreqDisplay"
        Me.Size = New System.Drawing.Size(150, 180)
        Me.layoutCom1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents layoutCom1 As TableLayoutPanel
    Friend WithEvents lblFreqName As Label
    Friend WithEvents btnCom As Btn2LineDisplay
End Class
