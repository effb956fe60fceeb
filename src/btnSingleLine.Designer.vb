<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class BtnSingleLine
    Inherits UserControl

    'UserControl overskriver Dispose for at rydde komponentlisten op.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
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

    'Krævet af Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'BEMÆRK: Den følgende procedure er påkrævet af Windows Form Designer.
    'Kan modificeres i Windows Form Designer.  
    'Må ikke modificeres i brugerkodeeditoren.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Label1 = New Label()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.BackColor = Color.Transparent
        Label1.Dock = DockStyle.Fill
        Label1.Location = New Point(0, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(150, 72)
        Label1.TabIndex = 0
        Label1.Text = "Label1"
        Label1.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' btnSingleLine
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.Black
        Controls.Add(Label1)
        Name = "btnSingleLine"
        Size = New Size(150, 72)
        ResumeLayout(False)
    End Sub

    Friend WithEvents Label1 As Label

End Class
