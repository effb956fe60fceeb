' Declares private delegate types on the form, each pairing a target control with the text or
' image meant for it.
Imports P2A2021.Custom.ehsas
Imports ADGV
Imports System.Runtime.CompilerServices

' ''=========================================================
' ''================ Part 6 =================================
' ''=========================================================
Partial Public Class frmAutoPilot
    Inherits Form

    Private Delegate Sub DelTxtBox(TxtBox As TextBox, txt As String)
    Private Delegate Sub DelLabel(Lbl As Label, txt As String)
    ''' <summary>
    ''' Only the custom BtnRoundCorner type fits this signature, not a standard Button.
    ''' </summary>
    Private Delegate Sub DelImage(btn As BtnRoundCorner, img As Image)

End Class
