''' <summary>
''' One header per section. NumberOfRecords counts the sub-sections that start at
''' FileOffsetToRecords.
''' </summary>
Public Class BGLSectionHeader

    ' BGL Section Header = start of a Section  
    '          + sections can have multiple sub-sections (records)

    Public Property ID As Integer
    Public Property NumberOfRecords As Integer
    Public Property FileOffsetToRecords As Integer
    Public Property SizeOfSubSection As Object

End Class
