Partial Class ucFltPln
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbFltPlnVFR As System.Windows.Forms.RadioButton
    Friend WithEvents rbFltPlnIFR As System.Windows.Forms.RadioButton
    Friend WithEvents dispCruiseAlt As P2A2021.Btn2LineDisplay
    Friend WithEvents dispPlanGS As P2A2021.Btn2LineDisplay
    Friend WithEvents dispETE As P2A2021.Btn2LineDisplay
    Friend WithEvents btnFPLNew As System.Windows.Forms.Button
    Friend WithEvents btnFPLValidate As System.Windows.Forms.Button
    Friend WithEvents btnFPLFile As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnWptUp As System.Windows.Forms.Button
    Friend WithEvents btnWptAdd As System.Windows.Forms.Button
    Friend WithEvents btnWptDn As System.Windows.Forms.Button
    Friend WithEvents btnWptDelete As System.Windows.Forms.Button
    Friend WithEvents btnSIDAdd As System.Windows.Forms.Button
    Friend WithEvents btnAPPRAdd As System.Windows.Forms.Button
    Friend WithEvents btnSTARAdd As System.Windows.Forms.Button
    Friend WithEvents btnFPLImport As System.Windows.Forms.Button
    Friend WithEvents btnFPLExport As System.Windows.Forms.Button
    Friend WithEvents btnFPLSave As System.Windows.Forms.Button
    Friend WithEvents btnFPLLoad As System.Windows.Forms.Button
    Friend WithEvents bsRoute As System.Windows.Forms.BindingSource
    Friend WithEvents bsFltPln As System.Windows.Forms.BindingSource
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgSaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents dispTOD As P2A2021.Btn2LineDisplay
    Friend WithEvents dispDescentRate As P2A2021.Btn2LineDisplay
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dispPlanDistance As P2A2021.Btn2LineDisplay
    Friend WithEvents btnFPLAutoPlan As System.Windows.Forms.Button
    Friend WithEvents btnExportATCFltPln As System.Windows.Forms.Button
    Friend WithEvents btnShowATCFltPln As System.Windows.Forms.Button
    Friend WithEvents dgvFltPln As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewImageColumn1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents btnPrintFPL As System.Windows.Forms.Button
    Friend WithEvents PrintDoc As System.Drawing.Printing.PrintDocument
    Friend WithEvents dispClimbRate As P2A2021.Btn2LineDisplay
    Friend WithEvents FPIcon As System.Windows.Forms.DataGridViewImageColumn
End Class
