Imports P2A2021
Namespace Global.A

''' <summary>
''' Stands in the place of the obfuscator's decoder for the string table, which is not among the
''' program's sources. It decodes nothing: the table's embedded resource is absent and no decoder is
''' written, so there is no table and StringTable.Lookup gives each entry as its own number in braces
''' ("{264968}"), the way acab names settings keys; the strings stay unavailable at run time.
''' </summary>
Friend NotInheritable Class StringTableDecoder

    Friend Shared Function Decode(key As Long, stream As System.IO.Stream) As Byte()
        Return Nothing
    End Function
End Class

''' <summary>
''' The obfuscated name under which the program's pieces call StringTable.Lookup.
''' </summary>
Friend NotInheritable Class c4505d28677d81a80ebe93044d4d901f7

    Friend Shared Function cddec01bc22d789e32dafc8f71135f511(index As Int32) As String
        Return StringTable.Lookup(index)
    End Function
End Class

''' <summary>
''' A.L(n): a further short name for StringTable.Lookup, used by one piece of FltPlan.
''' </summary>
<Global.Microsoft.VisualBasic.HideModuleName()>
Friend Module StringTableL
    Friend Function L(index As Int32) As String
        Return StringTable.Lookup(index)
    End Function
End Module
End Namespace
