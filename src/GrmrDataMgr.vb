' Holds the grammar phrase entries in one in-memory list, filled from XML when constructed and
' written back by SaveGrmrData. The constructor prefers the per-user file and otherwise reads the
' Data folder beside the program. Any read error leaves an empty list. Lookups filter that list by
' phrase name, interaction type and allowed controller type, and NewItem and DeleteItem edit it in
' place, so edits persist only after SaveGrmrData runs.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Windows

Public Class GrmrDataMgr

    Public GrmrDataItems As List(Of GrammarData) = New List(Of GrammarData)
    ''' <summary>
    ''' The per-user path under the application data folder; saving always targets it, so the first
    ''' save creates the user's own copy even when the shipped file was read.
    ''' </summary>
    Private FpathName As String

    Public Sub New()
        FpathName = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Pilot2ATC\GrammarData.xml"

        ' Until the user saves a list of their own, the list shipped beside the program is read.
        Dim readPath As String = If(File.Exists(FpathName), FpathName, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "GrammarData.xml"))
        If File.Exists(readPath) Then
            Try
                Using reader As New StreamReader(readPath)
                    ' Built from the list's runtime type, List(Of GrammarData), which matches the
                    ' cast on the next line.
                    Dim serializer As New XmlSerializer(GrmrDataItems.GetType)
                    GrmrDataItems = CType(serializer.Deserialize(reader), List(Of GrammarData))
                End Using
            Catch ex As Exception ' Create a new data item
                GrmrDataItems = New List(Of GrammarData)
            End Try
        Else ' Create a new data item
            GrmrDataItems = New List(Of GrammarData)
        End If

    End Sub

    Public Sub SaveGrmrData()
        Dim absPath = Path.GetDirectoryName(FpathName)
        ' Creates the missing folder so the StreamWriter below can open the file on a first save.
        If Not Directory.Exists(absPath) Then
            Dim di As DirectoryInfo = Directory.CreateDirectory(absPath)
        End If
        Dim writer As New StreamWriter(FpathName)
        Dim serializer As New XmlSerializer(GrmrDataItems.GetType)
        serializer.Serialize(writer, GrmrDataItems)
        writer.Close()
    End Sub

    Public Function GetAllGrmrDataItems() As List(Of GrammarData)
        ' Returns the live list itself, so callers' changes are what gets saved.
        Return GrmrDataItems
    End Function

    ''' <summary>
    ''' Builds a new list, but its entries are the same objects held in GrmrDataItems.
    ''' </summary>
    Public Function GetGrmrDataItems(ByVal CtlrType As ATCControllerType)
        Return GrmrDataItems.Where(Function(cc) cc.AllowedControllerTypes.Contains(CtlrType)).Select(Function(s) s).ToList
    End Function

    Public Function GetGrmrDataItem(ByVal PhraseName As String) As GrammarData
        ' Returns Nothing when no entry has this name; with duplicates, only the first is
        ' returned.
        Return GrmrDataItems.Where(Function(cc) cc.PhraseName = PhraseName).Select(Function(s) s).FirstOrDefault
    End Function

    Public Function GetGrmrPhrases(ByVal Type As SpeechInteractionType, ByVal PhraseName As String) As List(Of GrammarData)
        Return GrmrDataItems.Where(Function(cc) cc.Type = Type AndAlso cc.PhraseName = PhraseName).Select(Function(s) s).ToList
    End Function

    Public Function GetGrmrPhrases(ByVal CtlrType As ATCControllerType, ByVal Type As SpeechInteractionType, ByVal PhraseName As String) As List(Of GrammarData)
        Return GrmrDataItems.Where(Function(cc) cc.AllowedControllerTypes.Contains(CtlrType) AndAlso cc.Type = Type AndAlso cc.PhraseName = PhraseName).Select(Function(s) s).ToList
    End Function

    ''' <summary>
    ''' Reuses an existing entry of the same name, so calling NewItem("X") twice adds one entry.
    ''' </summary>
    Public Function NewItem(ByVal PhraseName As String) As GrammarData
        Dim CmndText As GrammarData = GetGrmrDataItem(PhraseName)
        If CmndText Is Nothing Then
            Dim dd As New GrammarData With {.PhraseName = PhraseName}
            GrmrDataItems.Add(dd)
            Return dd
        Else
            Return CmndText
        End If
    End Function

    Public Function DeleteItem(ByVal PhraseName As String) As Boolean
        Dim dd As GrammarData = GetGrmrDataItem(PhraseName)
        If dd Is Nothing Then
            Return False
        End If
        ' Removes only the first entry with this name.
        GrmrDataItems.Remove(dd)
        Return True
    End Function

    Public Sub RemovesItem(ByVal Item As GrammarData)
        ' The result of Remove is discarded, so an item not in the list is ignored.
        Dim Ok = GrmrDataItems.Remove(Item)
    End Sub

End Class
