' Groups string helpers: AES-CBC encryption and decryption with ISO10126 padding, MD5 digests
' returned as hex or Base64, and Base64-plus-URL escaping. The encrypt and decrypt pair only
' round-trip when given the same Key and IV. Text crosses the crypto streams through StreamWriter
' and StreamReader, whose UTF-8 defaults match each other. The escape helpers swallow every
' exception and return an empty string instead.
Imports System.IO
Imports System.Security.Cryptography

Public Module ModuleSecret
    ''' <summary>
    ''' Empty inputs are rejected with ArgumentNullException just like Nothing. Key must be 16, 24
    ''' or 32 bytes and IV 16 bytes, or assigning them throws.
    ''' </summary>
    Public Function encryptStringToBytes_AES(plainText As String, Key() As Byte, IV() As Byte) As Byte()
        ' Check arguments.
        If plainText Is Nothing OrElse plainText.Length <= 0 Then
            Throw New ArgumentNullException("plainText")
        End If
        If Key Is Nothing OrElse Key.Length <= 0 Then
            Throw New ArgumentNullException("Key")
        End If
        If IV Is Nothing OrElse IV.Length <= 0 Then
            Throw New ArgumentNullException("IV")
        End If

        ' Declared outside Try so the Finally block can close whichever streams were actually
        ' created.
        Dim ms As MemoryStream = Nothing
        Dim cs As CryptoStream = Nothing
        Dim sw As StreamWriter = Nothing
        Dim encrypted() As Byte = Nothing
        Dim aes As Aes = Nothing
        Try
            ' Create a new Aes object.
            aes = Aes.Create

            ' Create an encryptor
            aes.Key = Key
            aes.IV = IV
            aes.Mode = CipherMode.CBC
            ' ISO10126 fills padding with random bytes. Decryption must use the same mode, and
            ' identical inputs may still yield different final blocks.
            aes.Padding = PaddingMode.ISO10126
            Dim encryptor As ICryptoTransform = aes.CreateEncryptor(aes.Key, aes.IV)

            ' Create the streams used for encryption. 
            ms = New MemoryStream()
            cs = New CryptoStream(ms, encryptor, CryptoStreamMode.Write)

            sw = New StreamWriter(cs)
            'Write all data to the stream.
            sw.Write(plainText)

        Finally
            ' Clean things up.

            ' Close the stream.
            If sw IsNot Nothing Then sw.Close()
            ' Closing the writer and then the CryptoStream flushes the final padded block into ms.
            ' Reading ms before this point would lose the last block.
            If cs IsNot Nothing Then cs.Close()
            If ms IsNot Nothing Then ms.Close()

            ' Clear the aes object.
            If aes IsNot Nothing Then aes.Clear()
        End Try
        ' MemoryStream.ToArray still works after Close. For example, "hello" is 5 UTF-8 bytes,
        ' which pads to one 16-byte block, so 16 bytes come back. A 16-byte input gives 32 bytes.
        encrypted = ms.ToArray
        Return encrypted
    End Function

    ''' <summary>
    ''' Any exception raised while reading propagates to the caller after the Finally block has
    ''' closed the streams.
    ''' </summary>
    Public Function decryptStringFromBytes_AES(cipherText() As Byte, Key() As Byte, IV() As Byte) As String
        ' Check arguments.
        If cipherText Is Nothing OrElse cipherText.Length <= 0 Then
            Throw New ArgumentNullException("cipherText")
        End If
        If Key Is Nothing OrElse Key.Length <= 0 Then
            Throw New ArgumentNullException("Key")
        End If
        If IV Is Nothing OrElse IV.Length <= 0 Then
            Throw New ArgumentNullException("IV")
        End If
        ' Declare the streams used to decrypt the data.
        Dim ms As MemoryStream = Nothing
        Dim cs As CryptoStream = Nothing
        Dim sr As StreamReader = Nothing
        ' Declare the string used to hold
        ' the decrypted text.
        Dim plaintext As String = Nothing
        Dim aes As Aes = Nothing
        Try
            ' Create a new Aes object.
            aes = Aes.Create()

            ' Create a decryptor
            aes.Key = Key
            aes.IV = IV
            aes.Mode = CipherMode.CBC
            aes.Padding = PaddingMode.ISO10126
            Dim decryptor As ICryptoTransform = aes.CreateDecryptor(aes.Key, aes.IV)

            ' Create the streams used for decryption. 
            ms = New MemoryStream(cipherText)
            cs = New CryptoStream(ms, decryptor, CryptoStreamMode.Read)

            sr = New StreamReader(cs)
            ' Read the decrypted bytes from the decrypting stream
            ' and place them in a string.
            plaintext = sr.ReadToEnd

        Finally
            ' Clean things up.

            ' Close the stream.
            If sr IsNot Nothing Then sr.Close()
            If cs IsNot Nothing Then cs.Close()
            If ms IsNot Nothing Then ms.Close()

            ' Clear the aes object.
            If aes IsNot Nothing Then aes.Clear()

        End Try

        Return plaintext

    End Function

    ''' <summary>
    ''' Encoding.Default is the system code page on .NET Framework, so non-ASCII input can hash
    ''' differently from getMd5HashUtf8. The 16 digest bytes become 32 uppercase hex characters once
    ''' the dashes are removed.
    ''' </summary>
    Public Function getMd5Hash(ByVal input As String) As String
        Dim MD5Obj = MD5.Create()

        Dim data As Byte() = MD5Obj.ComputeHash(System.Text.Encoding.Default.GetBytes(input))
        Return BitConverter.ToString(data).Replace("-", "")
    End Function

    ''' <summary>
    ''' Computes exactly the same digest as getMd5Hash; no original string is recovered.
    ''' </summary>
    Public Function getStringFromMd5Hash(ByVal input As String) As String
        Dim MD5Obj = MD5.Create()
        Dim data As Byte() = MD5Obj.ComputeHash(System.Text.Encoding.Default.GetBytes(input))

        Return BitConverter.ToString(data).Replace("-", "")

    End Function


    Public Function getMd5HashUtf8(ByVal input As String) As String
        Dim MD5Obj = MD5.Create()

        Dim data As Byte() = MD5Obj.ComputeHash(System.Text.Encoding.UTF8.GetBytes(input))
        Return BitConverter.ToString(data).Replace("-", "")
    End Function

    ''' <summary>
    ''' A 16-byte digest always encodes to 24 Base64 characters ending in "==".
    ''' </summary>
    Public Function getMd5HashBase64(ByVal input As String) As String
        Dim MD5Obj = MD5.Create()

        Dim data As Byte() = MD5Obj.ComputeHash(System.Text.Encoding.UTF8.GetBytes(input))
        Return Convert.ToBase64String(data)
    End Function

    ''' <summary>
    ''' URL-encoding turns the Base64 characters +, / and = into %2B, %2F and %3D. A Nothing input
    ''' throws inside Try and yields "".
    ''' </summary>
    Public Function EscapeStr2Base64(ByVal srcStr As String) As String
        Try
            Dim byStr As Byte() = System.Text.Encoding.UTF8.GetBytes(srcStr)
            Dim encodeStr = Convert.ToBase64String(byStr)
            encodeStr = Web.HttpUtility.UrlEncode(encodeStr)
            Return encodeStr
        Catch ex As Exception

        End Try
        Return ""
    End Function

    Public Function UnescapeStrFromBase64(ByVal base64Str As String) As String

        Try
            ' UrlDecode also turns a bare '+' into a space. Values from EscapeStr2Base64
            ' round-trip, but raw Base64 containing '+' fails to decode and returns "".
            Dim decodeStr = Web.HttpUtility.UrlDecode(base64Str)
            Dim latinStr As Byte() = Convert.FromBase64String(decodeStr)
            Return System.Text.Encoding.UTF8.GetString(latinStr)
        Catch ex As Exception

        End Try
        Return ""

    End Function

    ''' <summary>
    ''' Use this for Base64 that was never URL-encoded. Invalid input returns "", which looks the
    ''' same as an empty decoded string.
    ''' </summary>
    Public Function UnescapeStrFromBase64NoDecode(ByVal base64Str As String) As String
        Try
            Dim latinStr As Byte() = Convert.FromBase64String(base64Str)
            Return System.Text.Encoding.UTF8.GetString(latinStr)
        Catch ex As Exception

        End Try
        Return ""
    End Function


End Module
