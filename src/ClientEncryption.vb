' Holds one AES key per session and uses it to encrypt objects for a server and to decrypt
' replies. Init must run first: it stores the session Guid, creates a random 256-bit AES key and
' wraps that key with the server's RSA public key, and all of this lives in the shared SessionKey.
' EncryptObject turns an object into XML text with DataContractSerializer, and EncryptData then
' puts a fresh random IV in front of the AES ciphertext; DecryptObjectBytes reverses both steps.
' The list methods repeat this for each element, and the object methods return Nothing while no
' session key exists.
Imports System.Text
Imports System.Security.Cryptography
Imports System.IO
Public Class ClientEncryption

    ''' <summary>
    ''' Shared by every call in the process and replaced whole by each Init, so later calls use the
    ''' newest key.
    ''' </summary>
    Friend Shared Property SessionKey As sessionKeyCls

    Friend NotInheritable Class sessionKeyCls
        Public guid As Guid
        Public AES256Key As Byte()
        ''' <summary>
        ''' The AES key encrypted with RSA-OAEP under serverPublicKey, which only the matching
        ''' private key can recover.
        ''' </summary>
        Public RSAEncryptedAESKey As Byte()
        Public serverPublicKey As RSAParameters
    End Class


    Public Shared Sub Init(guid As Guid, publicRSAStr As String)
        InitSessionKey(guid, publicRSAStr)
    End Sub

    Friend Shared Sub InitSessionKey(guid As Guid, publicRSAStr As String)

        SessionKey = New sessionKeyCls
        SessionKey.guid = guid
        Dim AES_ As Aes = Aes.Create()
        Try
            ' For AES, LegalKeySizes(0).MaxSize is 256 bits, so reading Key after this gives 32
            ' random bytes.
            AES_.KeySize = AES_.LegalKeySizes(0).MaxSize
            SessionKey.AES256Key = AES_.Key
        Finally
            If AES_ IsNot Nothing Then AES_.Dispose()
        End Try

        Using RSA As New RSACryptoServiceProvider()
            RSA.FromXmlString(publicRSAStr)
            ' ExportParameters(False) keeps only the public modulus and exponent, so the XML needs
            ' to hold just the public key.
            SessionKey.serverPublicKey = RSA.ExportParameters(False)
            ' True selects OAEP padding, which the party holding the private key must also use to
            ' unwrap the key.
            SessionKey.RSAEncryptedAESKey = RSA.Encrypt(SessionKey.AES256Key, True)
        End Using


    End Sub

    Public Shared Function EncryptData(AESkey As Byte(), data As String) As Byte()

        ' Create an Aes object
        ' with the specified key.
        Using AES As Aes = Aes.Create

            AES.Key = AESkey
            ' A new random IV on each call means equal inputs give different outputs.
            AES.GenerateIV()
            AES.Padding = PaddingMode.PKCS7

            ' Create an encryptor to perform the stream transform.
            Dim encryptor As ICryptoTransform = AES.CreateEncryptor()
            Try

                ' Trim removes leading and trailing whitespace, so that whitespace does not
                ' survive the round trip.
                Dim plainBuffer As Byte() = System.Text.Encoding.UTF8.GetBytes(data.Trim)
                Dim encryptBuffer As Byte() = encryptor.TransformFinalBlock(plainBuffer, 0, plainBuffer.Length)

                ' The layout is the IV and then the ciphertext. BlockSize/8 is 16, so a 5-byte
                ' UTF-8 string pads to one 16-byte block and the result is 32 bytes.
                Dim result(CInt(AES.BlockSize / 8 + encryptBuffer.Length - 1)) As Byte
                Array.Copy(AES.IV, result, CInt(AES.BlockSize / 8))
                Array.Copy(encryptBuffer, 0, result, CInt(AES.BlockSize / 8), encryptBuffer.Length)

                Return result

            Finally
                If encryptor IsNot Nothing Then encryptor.Dispose()
            End Try
        End Using


    End Function


    Public Shared Function DecryptData(AESkey As Byte(), data As Byte()) As String

        Using AES As Aes = Aes.Create

            AES.Key = AESkey
            AES.Padding = PaddingMode.PKCS7
            ' The first 16 bytes are the IV that EncryptData wrote. Data shorter than that makes
            ' Array.Copy throw.
            Dim IV(0 To CInt(AES.BlockSize / 8 - 1)) As Byte
            Array.Copy(data, IV, IV.Length)
            AES.IV = IV
            Dim encryptBuffer(0 To data.Length - IV.Length - 1) As Byte
            Array.Copy(data, IV.Length, encryptBuffer, 0, encryptBuffer.Length)

            Dim decryptor As ICryptoTransform = AES.CreateDecryptor()
            Try
                ' A wrong key or altered bytes usually fail the PKCS7 padding check and throw
                ' here.
                Dim decryptBuffer As Byte() = decryptor.TransformFinalBlock(encryptBuffer, 0, encryptBuffer.Length)
                Return System.Text.Encoding.UTF8.GetString(decryptBuffer)
            Finally
                If decryptor IsNot Nothing Then decryptor.Dispose()
            End Try
        End Using

    End Function

#Region "object serialize/deserialize "

    Private Shared Function deserializeObject(Of T)(json As String) As T

        ' Null or empty text, like any failure in the Try below, yields Nothing, the default of T.
        If String.IsNullOrEmpty(json) Then Return Nothing

        Try

            Dim jsonSerializer As New System.Runtime.Serialization.DataContractSerializer(GetType(T))

            Using ms As MemoryStream = New MemoryStream
                Dim msbIn As Byte() = System.Text.Encoding.UTF8.GetBytes(json.Trim)
                ms.Write(msbIn, 0, msbIn.Length)
                ms.Position = 0
                Dim o As Object = jsonSerializer.ReadObject(ms)
                Dim obj As T = CType(o, T)
                Return obj
            End Using
        Catch ex As Exception

            Return Nothing
        End Try
    End Function

    Private Shared Function serializeObject(Of T)(obj As T) As String

        If obj Is Nothing Then Return Nothing
        Try
            ' DataContractSerializer writes XML. If T can't be serialized, the catch returns
            ' Nothing.
            Dim jsonSerializer As New System.Runtime.Serialization.DataContractSerializer(GetType(T))
            Using ms As MemoryStream = New MemoryStream
                jsonSerializer.WriteObject(ms, obj)
                ms.Position = 0

                Using sr As New StreamReader(ms)
                    Return sr.ReadToEnd()
                End Using

            End Using
        Catch ex As Exception

            Return Nothing
        End Try

    End Function


#End Region


    Public Shared Function EncryptObject(Of T)(subjectObj As T) As Byte()
        ' Without Init there is no key, so the method returns Nothing instead of throwing.
        If SessionKey Is Nothing Then Return Nothing
        Dim jsonstr As String = serializeObject(subjectObj)
        Return EncryptData(SessionKey.AES256Key, jsonstr)

    End Function

    Public Shared Function EncryptObjectList(Of T)(list As List(Of T)) As Byte()()
        Dim result As New List(Of Byte())
        If list IsNot Nothing Then
            For Each l As T In list
                ' Each item gets its own IV and buffer, so each item can be decrypted on its own.
                result.Add(EncryptObject(l))
            Next
        End If
        Return result.ToArray
    End Function

    Public Shared Function DecryptObjectBytes(Of T)(bytes As Byte()) As T
        If SessionKey Is Nothing Then Return Nothing
        Return deserializeObject(Of T)(DecryptData(SessionKey.AES256Key, bytes))
    End Function


    Public Shared Function DecryptObjectListBytes(Of T)(list As Byte()()) As List(Of T)
        Dim result As New List(Of T)
        If list IsNot Nothing Then

            For Each encryptedObj As Byte() In list
                ' Null entries are skipped, so the result can be shorter than the input. Entries
                ' whose XML fails to parse still add the default of T.
                If encryptedObj IsNot Nothing Then
                    result.Add(DecryptObjectBytes(Of T)(encryptedObj))
                End If
            Next

        End If
        Return result
    End Function


End Class
