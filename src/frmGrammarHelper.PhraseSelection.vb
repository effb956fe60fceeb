Option Explicit On
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.MapProviders
Imports System.Data.OleDb
Imports P2A2021.Utils
Imports Equin.ApplicationFramework

Partial Public Class frmGrammarHelper
    Inherits System.Windows.Forms.Form

    Private Sub bsPhrases_CurrentChanged(sender As Object, e As EventArgs) Handles bsPhrases.CurrentChanged
        ' With an empty list Current is Nothing, and the label keeps its old text.
        If bsPhrases.Current IsNot Nothing Then
            ' Phrase is read through late binding, so Option Strict must stay off.
            lblSayThis.Text = PhraseSpokenString(CStr(bsPhrases.Current.Phrase), False) & """"
        End If
    End Sub

End Class
