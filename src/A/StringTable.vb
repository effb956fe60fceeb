Imports P2A2021
Namespace Global.A

''' <summary>
''' Holds the decoded string table, loaded once from an embedded resource; Lookup reads entries by
''' byte offset.
''' </summary>
Friend NotInheritable Class StringTable

    Friend Shared ReadOnly Data As Byte()

    Shared Sub New()
        If Data Is Nothing Then
            Dim resourceName As String = "UGlsb3QyQVRDXzIwMjEk"
            Dim nameBytes As Byte() = System.Convert.FromBase64String(resourceName)
            resourceName = System.Text.Encoding.UTF8.GetString(nameBytes, 0, nameBytes.Length)
            Dim stream As System.IO.Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName)
            ' Runs once, before Data is first used; every Lookup offset indexes the array filled
            ' here.
            Data = StringTableDecoder.Decode(97L, stream)
        End If
    End Sub

    Public Sub New()
    End Sub

    '''<summary>
    ''' Returns the length-prefixed string stored at the given offset, or an empty string if its length is zero.
    '''</summary>
    Friend Shared Function Lookup(index As Int32) As String
        ' Index must be the offset where an entry's length prefix starts, or text bytes get read
        ' as a length.
        Dim length As Int32 = 0
        ' No table (its decoder is not in the sources): an entry stands as its own number in braces.
        If Data Is Nothing Then Return "{" & index & "}"

        ' A clear top bit means a one-byte length from 0 to 127.
        If ((Data(index) And &H80) = 0) Then
            length = Data(index)
            index += 1
        ElseIf ((Data(index) And &H40) = 0) Then
            length = ((CInt(Data(index)) And Not &H80) << 8)
            length = (length Or Data(index + 1))
            index += 2
        Else
            length = ((CInt(Data(index)) And Not &HC0) << 24)
            length = (length Or (CInt(Data(index + 1)) << 16))
            length = (length Or (CInt(Data(index + 2)) << 8))
            length = (length Or Data(index + 3))
            index += 4
        End If

        If length < 1 Then
            Return String.Empty
        End If

        ' The length counts bytes of UTF-16 text, so 260 bytes yield 130 characters.
        Dim value As String = System.Text.Encoding.Unicode.GetString(Data, index, length)
        ' Interning makes repeated lookups of an entry return one shared instance.
        Return String.Intern(value)
    End Function
End Class
End Namespace
