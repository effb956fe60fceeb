''' <summary>
''' Fixed file header fields, plus Unknown(2), which holds three Int32 slots.
''' </summary>
Public Class BGLFileHeader

    ' BGLFileHeader = BGL file Header

    Public Unknown(2) As Int32  ' 12 bytes

    ' BGL File Properties
    Public Property ID As Short
    Public Property Version As Short
    Public Property HeaderSize As Integer
    Public Property NumberOfSectionPtrsInHeader As Integer

End Class
