Public Class BGLSectionPointer

    ' BGL File can have multiple "section pointers" to Section Headers
    ' Section Pointer = reference to a Section header

    Public Property SectionType As Integer
    Public Property unknown As Integer
    Public Property NumberOfSubSections As Integer
    ''' <summary>
    ''' This offset and size locate the section header that this pointer references.
    ''' </summary>
    Public Property FileOffsetofSectionHeader As Integer
    Public Property SizeOfSectionHeader As Integer

End Class
