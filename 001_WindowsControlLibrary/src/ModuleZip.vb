' Turns strings into Base64 text and back, with the uncompressed byte count in a 4-byte header
' ahead of the compressed bytes. A compressor encodes the text, compresses it into a MemoryStream,
' prefixes the length, and Base64-encodes the result. A decompressor reverses those steps, sizes
' its output from the header, and fills it through ReadAll. Both sides must use the same text
' encoding: the Unicode pair uses UTF-16 and the others use UTF-8. Failures are logged as
' Critical.
Imports System.IO
Imports System.IO.Compression
Imports System.Text

''' <summary>
''' There are two incompatible layouts. The Ns functions write raw Deflate behind a 4-byte length
''' from CommonDll.ModulePublic. Zip and UnZip write GZip behind a BitConverter length. Each output must go
''' back through its own partner.
''' </summary>
Public Module ModuleZip
    ''' <summary>
    ''' Null or empty input, and any failure, return Nothing rather than an empty string.
    ''' </summary>
    Public Function ZipNs(ByVal s As String, ByVal b64o As Base64FormattingOptions) As String
        Dim ret As String = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                ' The header records this byte count, not the character count: héllo is 5
                ' characters but 6 UTF-8 bytes.
                Dim inBuffer As Byte() = Text.Encoding.UTF8.GetBytes(s)
                Using memory As New MemoryStream
                    ' leaveOpen is True so that disposing the DeflateStream, which flushes its
                    ' last block, still leaves memory readable.
                    Using gzip As New DeflateStream(memory, CompressionMode.Compress, True)
                        gzip.Write(inBuffer, 0, inBuffer.Length)
                    End Using
                    ' Rewind first, otherwise Read starts at the end and copies nothing.
                    memory.Position = 0
                    Dim gzBuffer(CType(memory.Length - 1, Int32)) As Byte
                    memory.Read(gzBuffer, 0, gzBuffer.Length)
                    ' Four header bytes plus the compressed bytes, so 30 compressed bytes give a
                    ' 34-byte array.
                    Dim outData(gzBuffer.Length + 4 - 1) As Byte
                    Buffer.BlockCopy(gzBuffer, 0, outData, 4, gzBuffer.Length)
                    Buffer.BlockCopy(CommonDll.ModulePublic.ConvertInt32ToArray((CType(inBuffer.Length, UInt32))), 0, outData, 0, 4)
                    ' b64o may insert line breaks, and Convert.FromBase64String in the partner
                    ' ignores that white space.
                    Return Convert.ToBase64String(outData, b64o)
                End Using
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Zip")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' UTF-16 twin of ZipNs: abc becomes 6 bytes with a header of 6, so only UnZipNsUnicode reads
    ''' it back correctly.
    ''' </summary>
    Public Function ZipNsUnicode(ByVal s As String, ByVal b64o As Base64FormattingOptions) As String
        Dim ret As String = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                Dim inBuffer As Byte() = Text.Encoding.Unicode.GetBytes(s)
                Using memory As New MemoryStream
                    Using gzip As New DeflateStream(memory, CompressionMode.Compress, True)
                        gzip.Write(inBuffer, 0, inBuffer.Length)
                    End Using
                    memory.Position = 0
                    Dim gzBuffer(CType(memory.Length - 1, Int32)) As Byte
                    memory.Read(gzBuffer, 0, gzBuffer.Length)
                    Dim outData(gzBuffer.Length + 4 - 1) As Byte
                    Buffer.BlockCopy(gzBuffer, 0, outData, 4, gzBuffer.Length)
                    Buffer.BlockCopy(CommonDll.ModulePublic.ConvertInt32ToArray((CType(inBuffer.Length, UInt32))), 0, outData, 0, 4)
                    Return Convert.ToBase64String(outData, b64o)
                End Using
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Zip")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Null or empty input returns an empty string and leaves hasError untouched. hasError is only
    ''' ever set to True, so the caller must reset it before each call.
    ''' </summary>
    Public Function UnZipNs(ByVal s As String, ByRef hasError As Boolean) As String
        Dim depressed As String = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                Dim gzBuffer As Byte() = Convert.FromBase64String(s)
                Using memory As New MemoryStream
                    ' This header alone sizes the output, so it must equal the byte count that
                    ' ZipNs stored.
                    Dim msgLength As Int32 = CommonDll.ModulePublic.GetInt32FromByteArray(gzBuffer, 0)
                    ' A payload shorter than four bytes cannot get past this Write and ends in the
                    ' catch.
                    memory.Write(gzBuffer, 4, gzBuffer.Length - 4)
                    memory.Position = 0
                    ' A header of 0 gives an empty array and an empty result; a negative header
                    ' throws and sets hasError.
                    Dim buffer As Byte() = New Byte(msgLength - 1) {}
                    Using gzip As New DeflateStream(memory, CompressionMode.Decompress)
                        ' If the stream ends early, the unfilled bytes stay zero and decode as NUL
                        ' characters. Data past the header length is never read.
                        ReadAll(gzip, buffer)
                    End Using
                    depressed = System.Text.Encoding.UTF8.GetString(buffer)
                End Using
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UnZip")
            hasError = True
        End Try
        Return depressed
    End Function
    Public Function UnZipNsUnicode(ByVal s As String, ByRef hasError As Boolean) As String
        Dim depressed As String = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                Dim gzBuffer As Byte() = Convert.FromBase64String(s)
                Using memory As New MemoryStream
                    Dim msgLength As Int32 = CommonDll.ModulePublic.GetInt32FromByteArray(gzBuffer, 0)
                    memory.Write(gzBuffer, 4, gzBuffer.Length - 4)
                    memory.Position = 0
                    Dim buffer As Byte() = New Byte(msgLength - 1) {}
                    Using gzip As New DeflateStream(memory, CompressionMode.Decompress)
                        ReadAll(gzip, buffer)
                    End Using
                    depressed = System.Text.Encoding.Unicode.GetString(buffer)
                End Using
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UnZip")
            hasError = True
        End Try
        Return depressed
    End Function

    ''' <summary>
    ''' GZip counterpart of ZipNs. Empty input or any failure returns String.Empty, not Nothing.
    ''' </summary>
    Public Function Zip(ByVal s As Object) As String
        Dim ret As String = String.Empty
        Try
            If Not String.IsNullOrEmpty(CType(s, String)) Then
                Dim inBuffer As Byte() = Text.Encoding.UTF8.GetBytes(s)
                Using memory As New MemoryStream
                    Using gzip As New GZipStream(memory, CompressionMode.Compress, True)
                        gzip.Write(inBuffer, 0, inBuffer.Length)
                    End Using
                    memory.Position = 0
                    Dim gzBuffer(CType(memory.Length, Int32)) As Byte
                    memory.Read(gzBuffer, 0, gzBuffer.Length)
                    Dim outData(gzBuffer.Length + 4) As Byte
                    Buffer.BlockCopy(gzBuffer, 0, outData, 4, gzBuffer.Length)
                    ' BitConverter writes the count in the machine's byte order, little-endian on
                    ' x86 and x64, so the reader must use BitConverter too.
                    Buffer.BlockCopy(BitConverter.GetBytes(inBuffer.Length), 0, outData, 0, 4)
                    ret = Convert.ToBase64String(outData)
                End Using
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Zip")
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Reverses Zip by reading the header with BitConverter. It otherwise behaves like UnZipNs,
    ''' including the hasError flag that is only ever set.
    ''' </summary>
    Public Function UnZip(ByVal s As String, ByRef hasError As Boolean) As String
        Dim depressed As String = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                Dim gzBuffer As Byte() = Convert.FromBase64String(s)
                Using memory As New MemoryStream
                    Dim msgLength As Int32 = BitConverter.ToInt32(gzBuffer, 0)
                    memory.Write(gzBuffer, 4, gzBuffer.Length - 4)
                    memory.Position = 0
                    Dim buffer As Byte() = New Byte(msgLength - 1) {}
                    Using gzip As New GZipStream(memory, CompressionMode.Decompress)
                        ReadAll(gzip, buffer)
                    End Using
                    depressed = Text.Encoding.UTF8.GetString(buffer)
                End Using
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UnZip")
            hasError = True
        End Try
        Return depressed
    End Function

    ''' <summary>
    ''' Stream.Read may return fewer bytes than requested, which decompression streams often do.
    ''' This loop therefore runs until data is full or Read returns 0 at the end of the stream. For
    ''' example, a 100-byte buffer filled by reads of 64 and 36 bytes stops with total at 100.
    ''' </summary>
    Private Sub ReadAll(ByVal source As Stream, ByVal data As Byte())
        Dim total As Int32 = 0
        Do While total < data.Length
            Dim n As Int32 = source.Read(data, total, data.Length - total)
            If n = 0 Then Exit Do
            total += n
        Loop
    End Sub
End Module
