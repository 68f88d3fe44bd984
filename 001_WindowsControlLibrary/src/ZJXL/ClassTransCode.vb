Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports CommonDll
Namespace ZJXL
Public Class ClassTransCode

    Public Const PUBLICKEY As String = "CTFOTRV1"     '公钥

    ''' <summary>
    ''' 加密字符串
    ''' </summary>
    ''' <param name="message"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Encode(ByVal message As String) As String
        If ((message Is Nothing) OrElse (message.Length = 0)) Then
            Return Nothing
        End If
        Dim binEncrypt() As Byte = EncryptTextToMemory(message, PUBLICKEY)
        If Not binEncrypt Is Nothing Then
            Return BitConverter.ToString(binEncrypt).Replace("-", "")
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' 字符转换为byte数组
    ''' </summary>
    ''' <param name="message"></param>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function EncryptTextToMemory(ByVal message As String, ByVal key As String) As Byte()
        Dim binKey() As Byte = System.Text.Encoding.UTF8.GetBytes(key)
        Return EncryptTextToMemory(message, binKey, binKey)
    End Function

    Public Function EncryptTextToMemory(ByVal Data As String, ByVal Key() As Byte, ByVal IV() As Byte) As Byte()
        Try
            ' Create a MemoryStream.
            Using mStream As New MemoryStream()

                ' Create a new DES object.
                Dim desAlg As DES = DES.Create()
                ' Create a CryptoStream using the MemoryStream 
                ' and the passed key and initialization vector (IV).
                Using cStream As New CryptoStream(mStream, desAlg.CreateEncryptor(Key, IV), CryptoStreamMode.Write)
                    ' Convert the passed string to a byte array.
                    Dim toEncrypt() As Byte
                    toEncrypt = System.Text.Encoding.UTF8.GetBytes(Data)
                    ' Write the byte array to the crypto stream and flush it.
                    cStream.Write(toEncrypt, 0, toEncrypt.Length)
                    cStream.FlushFinalBlock()
                    ' Get an array of bytes from the 
                    ' MemoryStream that holds the 
                    ' encrypted data.
                    Dim Ret() As Byte = mStream.ToArray()
                    ' Return the encrypted buffer.
                    Return Ret
                End Using
            End Using
        Catch ex As System.Security.Cryptography.CryptographicException
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "EncryptTextToMemory" & ex.StackTrace)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 解密
    ''' </summary>
    ''' <param name="message"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Decode(ByVal message As String) As String
        If ((message Is Nothing) OrElse (message.Length = 0)) Then
            Return Nothing
        End If
        Dim binDecrypt() As Byte = NetLibrary.ModuleHex.ConvertHexStringToArray1(message)
        If Not binDecrypt Is Nothing Then
            Return DecryptTextFromMemory(binDecrypt, PUBLICKEY)
        Else
            Return Nothing
        End If
    End Function

    Public Function DecryptTextFromMemory(ByVal message() As Byte, ByVal key As String) As String
        Dim binKey() As Byte = System.Text.Encoding.UTF8.GetBytes(key)
        Return DecryptTextFromMemory(message, binKey, binKey)
    End Function
    Public Function DecryptTextFromMemory(ByVal Data() As Byte, ByVal Key() As Byte, ByVal IV() As Byte) As String
        Try
            ' Create a new MemoryStream using the passed 
            ' array of encrypted data.
            Using msDecrypt As New MemoryStream(Data)

                ' Create a new DES object.
                Dim desAlg As DES = DES.Create()

                ' Create a CryptoStream using the MemoryStream 
                ' and the passed key and initialization vector (IV).
                Using csDecrypt As New CryptoStream(msDecrypt, desAlg.CreateDecryptor(Key, IV), CryptoStreamMode.Read)

                    ' Create buffer to hold the decrypted data.
                    Dim fromEncrypt() As Byte = New Byte(Data.Length) {}
                    ' Read the decrypted data out of the crypto stream
                    ' and place it into the temporary buffer.
                    Dim total As Integer = 0
                    Dim n As Integer
                    Do
                        n = csDecrypt.Read(fromEncrypt, total, fromEncrypt.Length - total)
                        total += n
                    Loop While n > 0 AndAlso total < fromEncrypt.Length
                    ' Convert the buffer into a string and return it.
                    Return System.Text.Encoding.UTF8.GetString(fromEncrypt, 0, total)
                End Using
            End Using
        Catch ex As System.Security.Cryptography.CryptographicException
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DecryptTextFromMemory" & ex.StackTrace)
        End Try
        Return Nothing
    End Function
End Class
End Namespace
