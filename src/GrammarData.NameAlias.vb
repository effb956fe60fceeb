Partial Public Class GrammarData

    ''' <summary>The phrase name under the name the phrase list displays (same as PhraseName).</summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property Name As String
        Get
            Return PhraseName
        End Get
        Set(value As String)
            PhraseName = value
        End Set
    End Property

End Class
