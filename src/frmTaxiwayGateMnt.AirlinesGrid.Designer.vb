Partial Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    Friend WithEvents tsmiSetPathTypeToTaxi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiSetPathTypeToRunway As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParkingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiRouteToRwyPosition As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiRouteToGate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnImportNewMakeRwysAirports As Button
    Friend WithEvents bkgwkrReadMakeRwysXMLAirports As System.ComponentModel.BackgroundWorker
    Friend WithEvents chkImportMkRWNewAirports As CheckBox
    Friend WithEvents cbTaxiMntMapSource As ComboBox
    Friend WithEvents Label23 As Label
    Friend WithEvents dgvARTCCCtlrs As DataGridView
    Friend WithEvents NameDataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents FrequencyDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents GroupBox23 As GroupBox
    Friend WithEvents txtMSFSImportFolder As TextBox
    Friend WithEvents btnMSFSRootFolder As Button
    Friend WithEvents rbImportFromMSFS As RadioButton
    Friend WithEvents rbImportFromFSX As RadioButton
    Friend WithEvents GroupBox11 As GroupBox
    Friend WithEvents txtFSXRootFolder As TextBox
    Friend WithEvents btnFSXRootWxFolder As Button
    Friend WithEvents Label30 As Label
    Friend WithEvents bsAirlines As BindingSource
    Friend WithEvents adgvAirlines As Zuby.ADGV.AdvancedDataGridView
    Friend WithEvents Panel3 As Panel
    Friend WithEvents adgAirlineToolbar As Zuby.ADGV.AdvancedDataGridViewSearchToolBar
    Friend WithEvents ICAOCodeDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents NameDataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents CallSignDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents CountryDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents FavoriteDataGridViewCheckBoxColumn As DataGridViewCheckBoxColumn
    Friend WithEvents DisplayNameDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents btnAddAirline As Button
    Friend WithEvents btnDeleteAirline As Button
    Friend WithEvents btnApplyFilter As Button
    Friend WithEvents txtFilterStr As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents btnOnTop As Button
    Friend WithEvents btnClearFilter As Button
    Friend WithEvents tabCtlrs As TabPage
    Friend WithEvents dgCtlrs As DataGridView
    Friend WithEvents Panel4 As Panel
End Class
