' Keeps a list of name and URL pairs and stores it as an XML file under the user's
' application-data folder. The constructor and every read of URL_List reload the file and replace
' the in-memory list. Changes made with AddURL or DeleteURL must therefore be saved before the
' next read, or they are lost.
Imports System.IO
Imports System.Xml.Serialization

Public Class URLManager
    ''' <summary>
    ''' Save creates the FlightLesson folder when it is missing, because StreamWriter does not
    ''' create missing folders.
    ''' </summary>
    Private FileName As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\FlightLesson\LessonManager.xml"
    Private theURLList As New List(Of URLObject)
    ''' <summary>
    ''' Built once for List(Of URLObject); Load and Save both use it, so the file holds that list's
    ''' XML form.
    ''' </summary>
    Private _serializer As XmlSerializer = New XmlSerializer(theURLList.GetType)

    Public Sub New()
        If File.Exists(FileName) Then
            Load()
        End If
    End Sub

    Public ReadOnly Property URL_List As Object
        Get
            Load()
            Return theURLList
        End Get
    End Property

    Public Sub AddURL(ByVal NewURL As URLObject)
        theURLList.Add(NewURL)
    End Sub

    Public Sub DeleteURL(ByVal URLToDelete As URLObject)
        ' Remove matches by reference, because URLObject does not override Equals, so only an
        ' instance taken from this list is removed.
        Dim status As Boolean = theURLList.Remove(URLToDelete)
    End Sub

    Public Function GetURLByName(ByVal URLName As String) As URLObject
        Return (From c In Me.theURLList Where c.Name = URLName Select c).FirstOrDefault
    End Function

    Public Function getURLByURL(ByVal URL As String) As URLObject
        Return (From c In Me.theURLList Where c.URL = URL Select c).FirstOrDefault
    End Function

    Public Sub Load()
        If File.Exists(FileName) Then
            Using reader As New StreamReader(FileName)
                theURLList = CType(_serializer.Deserialize(reader), List(Of URLObject))
            End Using
            'sort list by name
            theURLList = (From c In theURLList Order By c.Name Select c).ToList()
        End If
    End Sub

    Public Sub Save()
        Directory.CreateDirectory(Path.GetDirectoryName(FileName))
        Dim writer As New StreamWriter(FileName)
        _serializer.Serialize(writer, theURLList)
        writer.Close()
    End Sub
End Class

Public Class URLObject
    Public Property URL As String
    Public Property Name As String

    ''' <summary>
    ''' XmlSerializer needs this public parameterless constructor to rebuild each item while
    ''' loading.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
