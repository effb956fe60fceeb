Partial Class ucMap
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents panelTopHeader As System.Windows.Forms.Panel
    Friend WithEvents layoutTopPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents bsFltPlanRoute As System.Windows.Forms.BindingSource
    Friend WithEvents bsFlightPlan As System.Windows.Forms.BindingSource
    Friend WithEvents ContextMenu_GMap1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents bgWkrLoadForm As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgWkrDisplayAirports As System.ComponentModel.BackgroundWorker
    Friend WithEvents panelBottom As System.Windows.Forms.Panel
    Friend WithEvents panelRight As System.Windows.Forms.Panel
    Friend WithEvents panelLeft As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents panelLocationInfo As System.Windows.Forms.Panel
    Friend WithEvents GMap1 As GMap.NET.WindowsForms.GMapControl
    Friend WithEvents btnSatMap As System.Windows.Forms.Button
    Friend WithEvents btnHiIFRMap As System.Windows.Forms.Button
    Friend WithEvents btnRlfMap As System.Windows.Forms.Button
    Friend WithEvents btnStrMap As System.Windows.Forms.Button
    Friend WithEvents btnTerMap As System.Windows.Forms.Button
    Friend WithEvents btnChtMap As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnVORs As System.Windows.Forms.Button
    Friend WithEvents btnCenterRte As System.Windows.Forms.Button
    Friend WithEvents btnIntersection As System.Windows.Forms.Button
    Friend WithEvents btnNDBs As System.Windows.Forms.Button
    Friend WithEvents btnApts As System.Windows.Forms.Button
    Friend WithEvents btnMapMode As Btn2LineDisplay
    Friend WithEvents btnZoomIn As System.Windows.Forms.Button
    Friend WithEvents btnZoomOut As System.Windows.Forms.Button
    Friend WithEvents btnSearch As Btn2LineDisplay
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents btnFreq As System.Windows.Forms.Button
    Friend WithEvents btnRwys As System.Windows.Forms.Button
    Friend WithEvents btnTaxi As System.Windows.Forms.Button
    Friend WithEvents btnWx As System.Windows.Forms.Button
    Friend WithEvents btnCenterAcft As System.Windows.Forms.Button
    Friend WithEvents btnCenterApt As System.Windows.Forms.Button
End Class
