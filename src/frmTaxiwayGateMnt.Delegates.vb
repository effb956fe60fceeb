' Declares private delegate types for this form that describe calls setting a form's cursor or a
' label's text.
Imports System.Data.Entity
Imports System.Data.Entity.Migrations
Imports Equin.ApplicationFramework
Imports System.Math
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports adsCommon
Imports GMap.NET.MapProviders

Partial Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    Private Delegate Sub cDisplayCursor(Curs As Windows.Forms.Cursor, frm As Windows.Forms.Form)
    Private Delegate Sub cDisplayLabelText(txt As String, lbl As Windows.Forms.Label)
    ''' <summary>
    ''' Same shape as cDisplayLabelText but with the label first, so any method bound to it must
    ''' take its arguments in this order.
    ''' </summary>
    Private Delegate Sub cSetLabelValue(lbl As Windows.Forms.Label, value As String)

End Class
