' Declares private delegate types for frmAptInfo, each pairing a target control with the text or
' color to apply to it.
Imports System.Web.Configuration
Imports System.Windows.Forms.ListView
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

Partial Public Class frmAptInfo
    Inherits System.Windows.Forms.Form


#Region "Forms Deligates for multi-threading"
    Private Delegate Sub AddDispText(Disp As Display2Column, txt As String)
    Private Delegate Sub AddLabelText(Lbl As Label, txt As String)
    Private Delegate Sub AddGroupBoxText(GpBox As GroupBox, txt As String)
    ''' <summary>
    ''' Same parameters as AddDispText but a separate delegate type, so instances of the two are not
    ''' interchangeable.
    ''' </summary>
    Private Delegate Sub AddDispSpecial(Disp As Display2Column, txt As String)
    Private Delegate Sub AddTxtBox(TxtBox As TextBox, txt As String)
    Private Delegate Sub AddDispTextColor(Disp As Display2Column, Clr As Drawing.Color)
#End Region


End Class
