Partial Class frmP2AMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents layoutPanelTop As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents dispXPDRMode As P2A2021.Btn2LineDisplay
    Friend WithEvents dispAltitude As P2A2021.Btn2LineDisplay
    Friend WithEvents dispAirspeed As P2A2021.Btn2LineDisplay
    Friend WithEvents btnDestETE As P2A2021.Btn2LineDisplay
    Friend WithEvents Btn2LineDisplay2 As P2A2021.Btn2LineDisplay
    Friend WithEvents btnTRK As P2A2021.Btn2LineDisplay
    Friend WithEvents Btn2LineDisplay4 As P2A2021.Btn2LineDisplay
    Friend WithEvents btnWPT As P2A2021.Btn2LineDisplay
    Friend WithEvents dispXPDR As P2A2021.Btn2LineDisplay
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnFLT As P2A2021.Btn2LineDisplay
    Friend WithEvents btnFltTimer As System.Windows.Forms.Button
    Friend WithEvents btnAltimeter As P2A2021.Btn2LineDisplay
    Friend WithEvents btnDestDist As P2A2021.Btn2LineDisplay
    Friend WithEvents panelBtm As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnNav1Channel As System.Windows.Forms.Button
    Friend WithEvents btnCom1Channel As System.Windows.Forms.Button
    Friend WithEvents gbCallSign As System.Windows.Forms.GroupBox
    Friend WithEvents txtCallSign As System.Windows.Forms.TextBox
    Friend WithEvents freqDisplaySTBYNav As P2A2021.ucRadioFreqDisplay
    Friend WithEvents freqDisplayActiveNav As P2A2021.ucRadioFreqDisplay
    Friend WithEvents freqDispComSTBY As P2A2021.ucRadioFreqDisplay
    Friend WithEvents freqDispComActive As P2A2021.ucRadioFreqDisplay
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents btnOnTop As System.Windows.Forms.Button
    Friend WithEvents btnMini As System.Windows.Forms.Button
    Friend WithEvents btnCom2Channel As System.Windows.Forms.Button
    Friend WithEvents btnNav2Channel As System.Windows.Forms.Button
    Friend WithEvents panelRight As System.Windows.Forms.Panel
    Friend WithEvents layoutPanelRigh As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnConfig As System.Windows.Forms.Button
    Friend WithEvents btnDirect As System.Windows.Forms.Button
    Friend WithEvents btnFPL As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents btnTERPs As System.Windows.Forms.Button
    Friend WithEvents btnTaxiMnt As System.Windows.Forms.Button
    Friend WithEvents PanelLeft As System.Windows.Forms.Panel
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnPTT As System.Windows.Forms.Button
End Class
