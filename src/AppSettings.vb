' Keeps program settings as child elements of an applicationSettings root in an XML file under the
' user's application data folder. Load must run first: it reads the file, or keeps an empty
' document if reading fails, and ensures the root exists. SetProperty changes only the in-memory
' document, and Save writes it back.
Imports System.Environment
Imports System.IO
Imports System.Xml


Public Class AppSettings

    Private m_SettingsFileName As String
    Private m_XmlDoc As XmlDocument

    Sub New()
        m_SettingsFileName = GetFolderPath(SpecialFolder.ApplicationData) & "\Pilot2ATC_2021\ProgramSettings.xml"
    End Sub

    Function GetProperty(ByVal name As String) As String
        If m_XmlDoc Is Nothing Then Return ""
        ' The name goes into the XPath as is, so it must be a valid element name; a missing
        ' element gives "", the same as an unloaded document.
        Dim n As XmlNode = m_XmlDoc.SelectSingleNode("//applicationSettings/" & name)
        If n Is Nothing Then Return ""
        Return n.InnerText
    End Function

    Sub SetProperty(ByVal name As String, ByVal value As String)
        Dim n As XmlNode = m_XmlDoc.SelectSingleNode("//applicationSettings/" & name)
        If Not IsNothing(n) Then
            n.InnerText = value
            Return
        End If
        ' A new setting is appended under the root, which Load guarantees.
        n = m_XmlDoc.CreateNode(XmlNodeType.Element, name, Nothing)
        n.InnerText = value
        Dim n2 As XmlNode = m_XmlDoc.SelectSingleNode("applicationSettings").AppendChild(n)
    End Sub

    Sub Load()
        Try
            m_XmlDoc = New XmlDocument
            m_XmlDoc.Load(m_SettingsFileName)
        Catch ex As Exception

        End Try

        ' A missing or unreadable file leaves the new empty document, so the root is added here
        ' for later calls.
        If m_XmlDoc.SelectSingleNode("applicationSettings") Is Nothing Then
            Dim n1 As XmlNode = m_XmlDoc.AppendChild(m_XmlDoc.CreateElement("applicationSettings", Nothing))
        End If
    End Sub


    Sub Save()
        Try
            Dim settingsFolder = Path.GetDirectoryName(m_SettingsFileName)
            If Not Directory.Exists(settingsFolder) Then
                Dim di = Directory.CreateDirectory(settingsFolder)
            End If
            ' Write errors are swallowed, so a failed save leaves the changes only in memory.
            m_XmlDoc.Save(m_SettingsFileName)
        Catch ex As Exception
        End Try
    End Sub
End Class
