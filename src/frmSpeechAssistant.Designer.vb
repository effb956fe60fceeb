<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSpeechAssistant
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
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.splitPhrases = New System.Windows.Forms.SplitContainer()
        Me.lbPhraseTypes = New System.Windows.Forms.ListBox()
        Me.lbPhrases = New System.Windows.Forms.ListBox()
        Me.splitPhraseBuilder = New System.Windows.Forms.SplitContainer()
        Me.txtPhrase = New System.Windows.Forms.TextBox()
        Me.txtConversation = New System.Windows.Forms.RichTextBox()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        CType(Me.splitPhrases, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitPhrases.Panel1.SuspendLayout()
        Me.splitPhrases.Panel2.SuspendLayout()
        Me.splitPhrases.SuspendLayout()
        CType(Me.splitPhraseBuilder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitPhraseBuilder.Panel1.SuspendLayout()
        Me.splitPhraseBuilder.Panel2.SuspendLayout()
        Me.splitPhraseBuilder.SuspendLayout()
        Me.SuspendLayout()
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 0)
        Me.splitMain.Name = "splitMain"
        Me.splitMain.Panel1MinSize = 0
        Me.splitMain.Panel2MinSize = 0
        Me.splitMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.splitMain.Panel1.Controls.Add(Me.splitPhrases)
        Me.splitMain.Panel2.Controls.Add(Me.splitPhraseBuilder)
        Me.splitMain.Size = New System.Drawing.Size(484, 461)
        Me.splitMain.SplitterDistance = 260
        Me.splitMain.TabIndex = 0
        '
        'splitPhrases
        '
        Me.splitPhrases.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitPhrases.Location = New System.Drawing.Point(0, 0)
        Me.splitPhrases.Name = "splitPhrases"
        Me.splitPhrases.Panel1MinSize = 0
        Me.splitPhrases.Panel2MinSize = 0
        Me.splitPhrases.Panel1.Controls.Add(Me.lbPhraseTypes)
        Me.splitPhrases.Panel2.Controls.Add(Me.lbPhrases)
        Me.splitPhrases.Size = New System.Drawing.Size(484, 260)
        Me.splitPhrases.SplitterDistance = 160
        Me.splitPhrases.TabIndex = 0
        '
        'lbPhraseTypes
        '
        Me.lbPhraseTypes.BackColor = System.Drawing.Color.Black
        Me.lbPhraseTypes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbPhraseTypes.ForeColor = System.Drawing.Color.Gold
        Me.lbPhraseTypes.FormattingEnabled = True
        Me.lbPhraseTypes.Name = "lbPhraseTypes"
        Me.lbPhraseTypes.TabIndex = 0
        '
        'lbPhrases
        '
        Me.lbPhrases.BackColor = System.Drawing.Color.Black
        Me.lbPhrases.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbPhrases.ForeColor = System.Drawing.Color.Gold
        Me.lbPhrases.FormattingEnabled = True
        Me.lbPhrases.Name = "lbPhrases"
        Me.lbPhrases.TabIndex = 0
        '
        'splitPhraseBuilder
        '
        Me.splitPhraseBuilder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitPhraseBuilder.Location = New System.Drawing.Point(0, 0)
        Me.splitPhraseBuilder.Name = "splitPhraseBuilder"
        Me.splitPhraseBuilder.Panel1MinSize = 0
        Me.splitPhraseBuilder.Panel2MinSize = 0
        Me.splitPhraseBuilder.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.splitPhraseBuilder.Panel1.Controls.Add(Me.txtPhrase)
        Me.splitPhraseBuilder.Panel2.Controls.Add(Me.txtConversation)
        Me.splitPhraseBuilder.Size = New System.Drawing.Size(484, 197)
        Me.splitPhraseBuilder.SplitterDistance = 40
        Me.splitPhraseBuilder.TabIndex = 0
        '
        'txtPhrase
        '
        Me.txtPhrase.BackColor = System.Drawing.Color.Black
        Me.txtPhrase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPhrase.ForeColor = System.Drawing.Color.White
        Me.txtPhrase.Multiline = True
        Me.txtPhrase.Name = "txtPhrase"
        Me.txtPhrase.TabIndex = 0
        '
        'txtConversation
        '
        Me.txtConversation.BackColor = System.Drawing.Color.Black
        Me.txtConversation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtConversation.ForeColor = System.Drawing.Color.White
        Me.txtConversation.Name = "txtConversation"
        Me.txtConversation.ReadOnly = True
        Me.txtConversation.TabIndex = 0
        '
        'frmSpeechAssistant
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(484, 461)
        Me.Controls.Add(Me.splitMain)
        Me.Name = "frmSpeechAssistant"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Speech Assistant"
        Me.splitPhraseBuilder.Panel1.ResumeLayout(False)
        Me.splitPhraseBuilder.Panel1.PerformLayout()
        Me.splitPhraseBuilder.Panel2.ResumeLayout(False)
        CType(Me.splitPhraseBuilder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitPhraseBuilder.ResumeLayout(False)
        Me.splitPhrases.Panel1.ResumeLayout(False)
        Me.splitPhrases.Panel2.ResumeLayout(False)
        CType(Me.splitPhrases, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitPhrases.ResumeLayout(False)
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents splitPhrases As System.Windows.Forms.SplitContainer
    Friend WithEvents lbPhraseTypes As System.Windows.Forms.ListBox
    Friend WithEvents lbPhrases As System.Windows.Forms.ListBox
    Friend WithEvents splitPhraseBuilder As System.Windows.Forms.SplitContainer
    Friend WithEvents txtPhrase As System.Windows.Forms.TextBox
    Friend WithEvents txtConversation As System.Windows.Forms.RichTextBox

End Class
