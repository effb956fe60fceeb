' Keeps a list of ATC voice settings in an XML file in the user's application-data folder. Load
' reads that list back. If the file is missing, it builds one entry per name from
' GetInstalledVoiceNames and saves the list straight away. Save writes the current list.
Imports System.IO
Imports System.Xml.Serialization

Public Class ATCVoice
    Public Property Name As String
    Public Property VoiceName As String
    Public Property VoiceRate As Single
    Public Property VoiceVolume As Integer
    Public Property Regions As List(Of String)
End Class

Public Class ATCVoices
    Public Property Voices As New List(Of ATCVoice)
    Sub Save(ByVal FileName As String)

        Dim FullPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\" + FileName


        ' FileMode.Create truncates any existing file, so each save fully replaces the earlier
        ' list.
        Dim fs As System.IO.FileStream = New System.IO.FileStream(FullPath, IO.FileMode.Create, IO.FileAccess.ReadWrite)
        Dim sw As New System.IO.StreamWriter(fs)

        Dim serializer As XmlSerializer

        ' The list type itself is serialized, matching the type Load deserializes.
        serializer = New XmlSerializer(GetType(List(Of ATCVoice)))
        serializer.Serialize(sw, Voices)
        sw.Close()
        sw.Dispose()
        fs.Close()

    End Sub
    Sub Load(ByVal FileName As String)
        Dim FullPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\" + FileName

        Dim AllVoiceNames As List(Of String) = GetInstalledVoiceNames()

        If System.IO.File.Exists(FullPath) Then
            Try
                Using fs As System.IO.FileStream = New System.IO.FileStream(FullPath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)

                    Dim deserializer As XmlSerializer = New XmlSerializer(GetType(List(Of ATCVoice)))
                    ' If reading or parsing throws, the error is only traced and Voices keeps its
                    ' earlier contents.
                    Voices = deserializer.Deserialize(fs)

                End Using
            Catch ex As Exception
                Trace.WriteLine("Error Loading ATCVoices.xml File.")
                Trace.WriteLine(ex.ToString)
            End Try
        Else ' The file doesn't exist, so simply create a new one...
            For Each VoiceName As String In AllVoiceNames
                ' Each default entry uses the installed name for both names, rate 0 and volume 75,
                ' and leaves Regions Nothing.
                Dim TheVoice As New ATCVoice With {.Name = VoiceName, .VoiceName = VoiceName, .VoiceRate = 0.0, .VoiceVolume = 75}
                Voices.Add(TheVoice)
            Next
            Save(FileName)
        End If
    End Sub
End Class
