' Declares part of a Windows Forms window class, holding its disposal logic, two buttons exposed
' with events, and a set of private flags and saved states; Dispose releases the designer's
' component container before the base form cleans up.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmAutoPilot
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose, when disposing is True, not
            ' when called from finalization.
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            ' Sitting in Finally, the base Dispose still runs if components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnLevel As BtnRoundCorner
    Friend WithEvents btnOnTop As Button

    Private formContext As System.Windows.Forms.WindowsFormsSynchronizationContext
    Private firstRefresh As Boolean = True
    Private headingChanged As Boolean
    Private courseChanged As Boolean
    Private iasChanged As Boolean
    Private altitudeChanged As Boolean
    Private vsChanged As Boolean
    Private buttonsChanged As Boolean
    Private modesChanged As Boolean
    Private userEditing As Boolean
    Private refreshEnabled As Boolean = True
    ''' <summary>
    ''' Typed Object and starting as a boxed True, so it can hold a value of any type.
    ''' </summary>
    Private lastApState As Object = True
    Private showHeading As Boolean = True
    Private showCourse As Boolean = True
    Private showSpeed As Boolean = True
    Private isClosing As Boolean
    Private lastModeState As Object

    ''' <summary>
    ''' The New clause gives each form instance its own context, created when the form is
    ''' constructed.
    ''' </summary>
    Public Property SynchContext As New Windows.Forms.WindowsFormsSynchronizationContext

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
