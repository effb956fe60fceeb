Public Class SceneryConfigFileReader

    Public Shared Function ReadConfigFile(FileName As String) As List(Of ConfigSceneryEntry)
        Dim csl As New List(Of ConfigSceneryEntry)
        Dim cse As ConfigSceneryEntry = Nothing

        Dim FileContents() As String = IO.File.ReadAllLines(FileName)
        'we only need data that starts at the first area title

        Dim i = 0
        ' Everything before the first line containing "[AREA" is skipped. A file with no such line
        ' yields an empty list.
        While i < FileContents.Length AndAlso FileContents(i).Contains("[AREA") = False
            i += 1
        End While

        While i < FileContents.Length
            Dim s = FileContents(i)
            'in the process we create a sceneryconfigentry for eache area title
            'and store the relevant entries in the appropriate property
            Select Case True
                Case s.Contains("[AREA")
                    'create a new entry
                    'if there is a previous one we finalize it by putting it into the List. Otherwise don't try to.
                    If (cse IsNot Nothing) Then
                        csl.Add(cse)
                    End If
                    cse = New ConfigSceneryEntry
                    ' This strips the six-character prefix and the closing bracket. For example,
                    ' "[AREA.001]" (10 chars) gives Substring(6, 3) = "001", which becomes ID 1.
                    cse.ID = s.Substring(6, s.Length - 7)
                Case s.Contains("Title")
                    ' The offsets skip "Key=", such as "Title=" at 6 chars or "TextureID=" at 10.
                    cse.Title = s.Substring(6)
                Case s.Contains("TextureID")
                    cse.TextureID = s.Substring(10)
                Case s.Contains("LocalFilePath")
                    cse.LocalFilePath = s.Substring(14)
                Case s.Contains("Layer")
                    cse.Layer = s.Substring(6)
                Case s.Contains("Active")
                    ' The text after "Active=" is converted implicitly to Boolean.
                    cse.Active = s.Substring(7)
                Case s.Contains("Required")
                    cse.Required = s.Substring(9)
                Case Else
                    'Do nothing
            End Select
            i += 1
        End While

        ' The last area has no following header, so it is added here.
        If (cse IsNot Nothing) Then
            csl.Add(cse)
        End If

        Return csl
    End Function

End Class

Public Class ConfigSceneryEntry
    Public Property ID As Integer
    Public Property Title As String
    Public Property TextureID As String
    Public Property LocalFilePath As String
    Public Property Layer As Integer
    Public Property Active As Boolean
    Public Property Required As Boolean
End Class
