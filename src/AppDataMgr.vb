' Keeps a list of named string settings in an XML file under the user's application-data folder.
' The constructor builds the full path and loads the list, and falls back to an empty list when
' the file is missing or unreadable. SaveAppSettings writes the whole list back. The getters and
' setters all look entries up through GetSetting. The setters create missing entries, stamp
' LastChanged and, unless told otherwise, save at once.
Imports System.IO
Imports System.Xml.Serialization

Public Class AppDataMgr

    Public AppSettings As New List(Of AppSetting)
    Private sFilename As String

    Public Sub New(FileName As String)

        ' FileName may contain subfolders; SaveAppSettings creates that directory on demand.
        sFilename =
            Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
            & Path.DirectorySeparatorChar & FileName

        If File.Exists(sFilename) Then
            Try
                Using sr As New StreamReader(sFilename)
                    Dim ser As New XmlSerializer(AppSettings.GetType())

                    ' Any read or deserialization failure falls to the catch and leaves an empty
                    ' list, so an unreadable file is overwritten at the next save.
                    AppSettings = DirectCast(ser.Deserialize(sr), List(Of AppSetting))
                End Using

            Catch ex As Exception
                AppSettings = New List(Of AppSetting)

            End Try

        Else
            AppSettings = New List(Of AppSetting)
        End If
    End Sub


    ''' <summary>
    ''' Rewrites the whole file from the in-memory list; any exception is swallowed, so callers get
    ''' no signal that saving failed.
    ''' </summary>
    Public Sub SaveAppSettings()

        Dim pathName As String = Path.GetDirectoryName(sFilename)
        Dim sw As StreamWriter = Nothing

        Try
            If Not Directory.Exists(pathName) Then
                Dim di As DirectoryInfo = Directory.CreateDirectory(pathName)
            End If

            sw = New StreamWriter(sFilename)
            Dim ser As New XmlSerializer(AppSettings.GetType())

            ser.Serialize(sw, AppSettings)

        Catch ex As Exception
        Finally
            If sw IsNot Nothing Then sw.Close()
        End Try

    End Sub

    Public Function GetSetting(key As String) As AppSetting
        ' Names match exactly and case-sensitively; with duplicate names only the first entry is
        ' returned.
        Return (From ab As AppSetting In AppSettings
                Where ab.Name = key Select ab).FirstOrDefault
    End Function

    Public Function GetValue(key As String, Optional DefaultVal As String = "") As String
        Dim ab As AppSetting = GetSetting(key)
        If ab IsNot Nothing Then
            ' An empty or Nothing value counts as unset, so the default is returned.
            If String.IsNullOrEmpty(ab.Value) Then
                Return DefaultVal
            Else
                Return ab.Value
            End If
        Else
            Return DefaultVal
        End If
    End Function

    Public Function GetBooleanValue(key As String, Optional DefaultValue As Boolean = False) As Boolean?
        Dim ab As AppSetting = GetSetting(key)

        If ab IsNot Nothing Then

            If Not String.IsNullOrEmpty(ab.Value) Then
                ' Only "true" in any letter case gives True; any other text, such as "yes" or "1",
                ' gives False.
                Return IIf(ab.Value.ToLower = "true", True, False)
            Else
                Return DefaultValue
            End If

        Else
            Return DefaultValue
        End If

    End Function

    Public Sub SetBooleanValue(key As String, value As Boolean, Optional SaveOnSet As Boolean = True)
        Dim ab As AppSetting = GetSetting(key)

        If ab Is Nothing Then
            ab = New AppSetting() With {.Name = key}
            AppSettings.Add(ab)
        End If

        ' Written in lower case, which GetBooleanValue reads back as True.
        ab.Value = IIf(value, "true", "false")
        ab.LastChanged = Now
        If SaveOnSet Then
            SaveAppSettings()
        End If

    End Sub

    ''' <summary>
    ''' Passing SaveOnSet as False lets several changes share one later SaveAppSettings call.
    ''' </summary>
    Public Sub SetValue(key As String, value As String, Optional SaveOnSet As Boolean = True)
        Dim ab As AppSetting = GetSetting(key)

        If ab Is Nothing Then
            ab = New AppSetting() With {.Name = key}
            AppSettings.Add(ab)
        End If

        ab.Value = value
        ab.LastChanged = Now

        If SaveOnSet Then
            SaveAppSettings()
        End If
    End Sub

End Class

Public Class AppSetting
    Public Property Name As String
    Public Property Value As String
    Public Property LastChanged As Date

End Class
