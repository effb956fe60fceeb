' Holds the import state shared across the parts of this form: the Entity Framework context, the
' current airport's name, counts of scanned and processed records, the last taxi path and taxi
' point keys, and whether a background run finished without errors.
#Region "Imports directives"
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.IO
Imports System.ServiceModel
Imports System.Windows
Imports Equin.ApplicationFramework
#End Region

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    ' Entities Framework Datacontext
    Friend dbProxy As P2ADataModelContainer

    ' Current airport name
    Private msCurrentAirport As String

    ' Number of records scanned
    Private miRecsScanned As Integer

    ' Number of records processed
    Private miRecsProcessed As Integer

    Private iLastKeyTaxiPath As Integer

    Private iLastKeyTaxiPoint As Integer


    Private bBackgroundRunWithoutErrors As Boolean

#Region "Airport With taxiway and gates Addition -  Airport file generated with Air Chart Systems runway airport viewer"


#End Region

End Class
