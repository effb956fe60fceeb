''' <summary>
''' Names the grammar manager's database copy (btnCopyDBToP2ABinFolder) and its release data folder
''' setting use.
''' </summary>
Partial Public Class frmGrammarMgr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Settings key of the release data folder (the key Load reads into txtReleaseDataFolder).
    ''' </summary>
    Private Const Release_Data_Folder_Key As String = "ReleaseDataFolder"

    ''' <summary>
    ''' The P2A database (GetGrammarFromDB reads Pilot2ATC.mdf): its name without the extension, and
    ''' the name of its log file (SQL Server names a database's log file name_log.ldf).
    ''' </summary>
    Private Const P2ADatabaseName As String = "Pilot2ATC"
    Private Const P2ADatabaseLogName As String = P2ADatabaseName & "_log"

    ''' <summary>
    ''' The data folders of the Release and Debug builds below the P2A bin folder (the program keeps
    ''' its data in Data beside the .exe).
    ''' </summary>
    Private Const P2A_Release_Data_Dir As String = "\Release\Data"
    Private Const P2A_Debug_Data_Dir As String = "\Debug\Data"

End Class
