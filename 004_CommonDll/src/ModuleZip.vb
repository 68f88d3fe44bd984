' Text compression helpers with several formats that must be paired exactly. ZipNs, UnZipNs and
' the Unicode pair put a big-endian byte count in front of raw Deflate data. Zip and UnZip put a
' machine-order BitConverter count in front of GZip data. The GBK functions use bare GZip bytes,
' and the NoHead functions bare Deflate in Base64. Every public function catches and logs its own
' exceptions; a ByRef hasError is only ever set to True, so callers must start it at False.
Imports System.IO
Imports System.IO.Compression
Public Module ModuleZip

    ''' <summary>
    ''' The result is Base64 of a four-byte big-endian length of the UTF-8 input followed by the
    ''' Deflate data, so "abc" starts with bytes 0, 0, 0, 3. Null or empty input returns Nothing,
    ''' not "". Line breaks added through b64o are ignored by Convert.FromBase64String.
    ''' </summary>
    Public Function ZipNs(s As String, b64o As System.Base64FormattingOptions) As String
        Dim backString As String = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                Dim arr As Byte() = System.Text.Encoding.UTF8.GetBytes(s)
                Using ms = New MemoryStream
                    ' leaveOpen True lets disposal flush the final Deflate block without closing
                    ' ms, which is read right after.
                    Using zs = New DeflateStream(ms, CompressionMode.Compress, True) 'Deflate是gzip的核心
                        zs.Write(arr, 0, arr.Length)
                    End Using
                    ms.Position = 0
                    Dim arr2((ms.Length - 1)) As Byte
                    ms.Read(arr2, 0, arr2.Length)
                    Dim backArr As Byte() = New Byte(arr2.Length + 4 - 1) {}
                    Buffer.BlockCopy(arr2, 0, backArr, 4, arr2.Length)
                    ' The header goes into the four bytes left free in front; it holds the
                    ' uncompressed byte count that UnZipNs uses to size its buffer.
                    Buffer.BlockCopy(ConvertInt32ToArray(arr.Length), 0, backArr, 0, 4)

                    Return Convert.ToBase64String(backArr, b64o)
                End Using
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(Zip))
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads only ZipNs output: the big-endian header sizes a buffer of exactly that many bytes,
    ''' and the rest is inflated into it. If the data ends early, the unfilled tail stays zero and
    ''' decodes as NUL characters; a header of 0 gives "". Null or empty s returns "" and leaves
    ''' hasError alone.
    ''' </summary>
    Public Function UnZipNs(s As String, ByRef hasError As Boolean) As String

        Dim backString As String = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                Dim arr As Byte() = Convert.FromBase64String(s)
                Using ms = New MemoryStream()
                    Dim maxLen As Integer = GetInt32FromByteArray(arr, 0)
                    '前面4个字节的长度
                    ms.Write(arr, 4, arr.Length - 4)

                    ms.Position = 0
                    Dim backArr((maxLen) - 1) As Byte
                    Using zs = New DeflateStream(ms, CompressionMode.Decompress)

                        ReadAll(zs, backArr, backArr.Length)
                    End Using

                    Return Text.Encoding.UTF8.GetString(backArr)
                End Using
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(UnZip))
            hasError = True

        End Try
        Return backString
    End Function

    ''' <summary>
    ''' Same layout as ZipNs, but the text is UTF-16LE, so the header counts two bytes per UTF-16
    ''' unit: "ab" gives 4.
    ''' </summary>
    Public Function ZipNsUnicode(s As String, b64o As System.Base64FormattingOptions) As String
        Dim backString As String = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                Dim arr As Byte() = System.Text.Encoding.Unicode.GetBytes(s)
                Using ms = New MemoryStream
                    Using zs = New DeflateStream(ms, CompressionMode.Compress, True) 'Deflate是gzip的核心
                        zs.Write(arr, 0, arr.Length)
                    End Using
                    ms.Position = 0
                    Dim arr2((ms.Length - 1)) As Byte
                    ms.Read(arr2, 0, arr2.Length)
                    Dim backArr As Byte() = New Byte(arr2.Length + 4 - 1) {}
                    Buffer.BlockCopy(arr2, 0, backArr, 4, arr2.Length)
                    Buffer.BlockCopy(ConvertInt32ToArray(arr.Length), 0, backArr, 0, 4)

                    Return Convert.ToBase64String(backArr, b64o)
                End Using
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(Zip))
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Needs ZipNsUnicode output; reading these bytes as UTF-8 through UnZipNs would garble the
    ''' text.
    ''' </summary>
    Public Function UnZipNsUnicode(s As String, ByRef hasError As Boolean) As String

        Dim backString As String = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                Dim arr As Byte() = Convert.FromBase64String(s)
                Using ms = New MemoryStream()
                    Dim maxLen As Integer = GetInt32FromByteArray(arr, 0)
                    '前面4个字节的长度
                    ms.Write(arr, 4, arr.Length - 4)

                    ms.Position = 0
                    Dim backArr((maxLen) - 1) As Byte
                    Using zs = New DeflateStream(ms, CompressionMode.Decompress)

                        ReadAll(zs, backArr, backArr.Length)
                    End Using

                    Return Text.Encoding.Unicode.GetString(backArr)
                End Using
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(UnZip))
            hasError = True

        End Try
        Return backString
    End Function
    ''' <summary>
    ''' Uses GZip framing and writes the length with BitConverter.GetBytes in machine byte order, so
    ''' this output cannot be read by UnZipNs. Empty input returns "", and the Base64 has no line
    ''' breaks.
    ''' </summary>
    Public Function Zip(s As String) As String
        Dim backString As String = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                Dim arr As Byte() = System.Text.Encoding.UTF8.GetBytes(s)
                Using ms = New MemoryStream
                    Using zs = New GZipStream(ms, CompressionMode.Compress, True) 'Deflate是gzip的核心
                        zs.Write(arr, 0, arr.Length)
                    End Using
                    ms.Position = 0
                    Dim arr2((ms.Length - 1)) As Byte
                    ms.Read(arr2, 0, arr2.Length)
                    Dim backArr As Byte() = New Byte(arr2.Length + 4) {}
                    Buffer.BlockCopy(arr2, 0, backArr, 4, arr2.Length)
                    Buffer.BlockCopy(System.BitConverter.GetBytes(arr.Length), 0, backArr, 0, 4)

                    Return Convert.ToBase64String(backArr)
                End Using
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(Zip))
        End Try
        Return backString
    End Function

    ''' <summary>
    ''' Decodes Base64, skips the four-byte header and reads the rest as UTF-8 without
    ''' decompressing, so it yields text only when the payload is uncompressed. Exactly four decoded
    ''' bytes give "".
    ''' </summary>
    Public Function FromBase64NoZip(s As String, ByRef hasError As Boolean) As String

        Dim backString As String = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                Dim arr As Byte() = Convert.FromBase64String(s)
                Dim byteoffset As Integer = 0

                Dim arr2((arr.Length - 5)) As Byte
                Array.Copy(arr, 4, arr2, 0, arr2.Length)

                Return Text.Encoding.UTF8.GetString(arr2)


            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(UnZip))
            hasError = True

        End Try
        Return backString
    End Function


    ''' <summary>
    ''' Reads only Zip output: BitConverter.ToInt32 reads the header in the same machine byte order
    ''' Zip used to write it.
    ''' </summary>
    Public Function UnZip(s As String, ByRef hasError As Boolean) As String

        Dim backString As String = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                Dim arr As Byte() = Convert.FromBase64String(s)
                Using ms = New MemoryStream()
                    Dim maxLen As Integer = BitConverter.ToInt32(arr, 0) '前面4个字节的长度
                    ms.Write(arr, 4, arr.Length - 4)

                    ms.Position = 0
                    ' An upper bound of maxLen makes maxLen + 1 bytes, and ReadAll fills at most
                    ' maxLen, so the last byte stays zero.
                    Dim backArr((maxLen)) As Byte
                    Using zs = New GZipStream(ms, CompressionMode.Decompress)
                        ReadAll(zs, backArr, maxLen)
                    End Using
                    ' Cuts at the first zero: header 3 with "abc" gives the buffer a, b, c, 0 and
                    ' index 3. A NUL character inside the text also ends it here, because UTF-8
                    ' writes a zero byte only for NUL.
                    Dim zeroIndex As Integer = GetZeroIndex(backArr)
                    If zeroIndex < 0 Then
                        Return Text.Encoding.UTF8.GetString(backArr)

                    Else
                        ' Holds zeroIndex bytes; a zero at index 0 gives an empty array and "".
                        Dim arr2((zeroIndex - 1)) As Byte
                        Array.Copy(backArr, 0, arr2, 0, arr2.Length)

                        Return Text.Encoding.UTF8.GetString(arr2)
                    End If
                End Using
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(UnZip))
            hasError = True

        End Try
        Return backString
    End Function

    ''' <summary>
    ''' Takes raw GZip bytes with no header or Base64 and inflates them fully with CopyTo, so the
    ''' size need not be known. The result is decoded as GBK; a failure, null zipdata included,
    ''' returns "" and sets hasError.
    ''' </summary>
    Public Function UnZipGBKGZip(zipdata As Byte(), ByRef hasError As Boolean) As String
        Dim backString As String = String.Empty
        Try

            Using ms = New MemoryStream(zipdata)

                ms.Position = 0
                Using retStream = New MemoryStream()


                    Using zs = New GZipStream(ms, CompressionMode.Decompress)
                        zs.CopyTo(retStream)
                    End Using
                    Return System.Text.Encoding.GetEncoding("gbk").GetString(retStream.ToArray)

                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(UnZip))
            hasError = True

        End Try
        Return backString

    End Function

    ''' <summary>
    ''' Encodes the text as GBK and gzips it with no header, the counterpart of UnZipGBKGZip.
    ''' Disposing the GZipStream closes ms, but MemoryStream.ToArray still works on a closed stream,
    ''' so the bytes come back whole.
    ''' </summary>
    Public Function ZipGBKGZip(zipString As String, ByRef hasError As Boolean) As Byte()

        Try
            Dim arr As Byte() = System.Text.Encoding.GetEncoding("gbk").GetBytes(zipString)

            Using ms = New MemoryStream()
                ms.Position = 0
                Using zs1 = New GZipStream(ms, CompressionMode.Compress)
                    zs1.Write(arr, 0, arr.Length)
                End Using
                Return ms.ToArray
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(ZipGBKGZip))
            hasError = True
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same GZip step for bytes that are already encoded; a null wb logs, sets hasError and returns
    ''' Nothing.
    ''' </summary>
    Public Function ZipGBKGZip(wb As Byte(), ByRef hasError As Boolean) As Byte()

        Try


            Using ms = New MemoryStream()
                ms.Position = 0
                Using zs1 = New GZipStream(ms, CompressionMode.Compress)
                    zs1.Write(wb, 0, wb.Length)
                End Using
                Return ms.ToArray
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(ZipGBKGZip))
            hasError = True
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' URL-encodes the Base64 so that '+', '/' and '=' survive in a query string. It returns only
    ''' if hasError is False after compressing, so a caller that passes True in gets Nothing even on
    ''' success.
    ''' </summary>
    Public Function ZipGBKGZipBase64(wb As Byte(), ByRef hasError As Boolean) As String

        Try


            Dim zipResult As Byte() = ZipGBKGZip(wb, hasError)
            If Not hasError Then Return Web.HttpUtility.UrlEncode(Convert.ToBase64String(zipResult))
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(ZipGBKGZip))
            hasError = True
        End Try
        Return Nothing
    End Function

#Region "新压缩算法"


    ''' <summary>
    ''' Bare Deflate in Base64 with no length header, which UnZipNoHeadFromBase64 reads; null or
    ''' empty s returns Nothing.
    ''' </summary>
    Public Function ZipNoHeadToBase64(s As String, b64o As System.Base64FormattingOptions) As String
        Dim backString As String = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then

                Dim strString As String
                Dim arr As Byte() = System.Text.Encoding.UTF8.GetBytes(s)
                Using ms = New MemoryStream
                    Using zs = New DeflateStream(ms, CompressionMode.Compress, True) 'Deflate是gzip的核心
                        zs.Write(arr, 0, arr.Length)
                    End Using
                    ms.Position = 0
                    Dim arr2((ms.Length - 1)) As Byte
                    ms.Read(arr2, 0, arr2.Length)

                    strString = Convert.ToBase64String(arr2, b64o)

                    Return strString
                End Using
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ZipNsNoHeadToBase64")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same steps and same output as the string overload of ZipNoHeadToBase64.
    ''' </summary>
    Public Function ZipNoHeadToBase64Lib(s As String, b64o As System.Base64FormattingOptions) As String
        Dim backString As String = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then

                Dim strString As String
                Dim arr As Byte() = System.Text.Encoding.UTF8.GetBytes(s)
                Using ms = New MemoryStream
                    Using zs = New DeflateStream(ms, CompressionMode.Compress, True) 'Deflate是gzip的核心
                        zs.Write(arr, 0, arr.Length)
                    End Using
                    ms.Position = 0
                    Dim arr2((ms.Length - 1)) As Byte
                    ms.Read(arr2, 0, arr2.Length)

                    strString = Convert.ToBase64String(arr2, b64o)

                    Return strString
                End Using
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ZipNsNoHeadToBase64")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The byte overload has no empty check; a null array logs and returns Nothing.
    ''' </summary>
    Public Function ZipNoHeadToBase64(byteSource() As Byte, b64o As System.Base64FormattingOptions) As String
        Dim backString As String = String.Empty
        Try

            Using ms = New MemoryStream
                Using zs = New DeflateStream(ms, CompressionMode.Compress, True) 'Deflate是gzip的核心
                    zs.Write(byteSource, 0, byteSource.Length)
                End Using
                ms.Position = 0
                Dim arr2((ms.Length - 1)) As Byte
                ms.Read(arr2, 0, arr2.Length)

                Return Convert.ToBase64String(arr2, b64o)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ZipNsNoHeadToBase64")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Without a header the output size is unknown, and a DeflateStream cannot rewind. So the data
    ''' is inflated twice: one pass counts bytes with ReadByte and res is resized to that count,
    ''' then a second pass fills it. Null or empty s returns "" and leaves hasError alone.
    ''' </summary>
    Public Function UnZipNoHeadFromBase64(s As String, ByRef hasError As Boolean) As String
        Dim backString As String = String.Empty
        Try
            If Not String.IsNullOrEmpty(s) Then
                Dim arr As Byte() = Convert.FromBase64String(s)

                Dim res(-1) As Byte
                Using ms2 = New MemoryStream()
                    ms2.Write(arr, 0, arr.Length)

                    ms2.Position = 0
                    Dim retLen As Integer = 0
                    Using zs = New DeflateStream(ms2, CompressionMode.Decompress)
                        While True
                            Dim d = zs.ReadByte()
                            If d = -1 Then
                                Exit While
                            End If
                            retLen += 1
                        End While

                    End Using


                    Array.Resize(res, retLen)

                End Using
                ' A fresh stream is needed because disposing the first DeflateStream closed ms2.
                Using ms = New MemoryStream()
                    ms.Write(arr, 0, arr.Length)

                    ms.Position = 0

                    Using zs = New DeflateStream(ms, CompressionMode.Decompress)

                        ReadAll(zs, res, res.Length)
                    End Using

                    Return Text.Encoding.UTF8.GetString(res)
                End Using
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(UnZip))
            hasError = True

        End Try
        Return backString
    End Function

#End Region

    ''' <summary>
    ''' One Read may give fewer bytes than asked, so it is repeated until count bytes or the end.
    ''' </summary>
    Private Sub ReadAll(source As Stream, data As Byte(), count As Integer)
        ' count must not exceed data.Length; on an early end the rest of data stays untouched,
        ' which the callers' new buffers show as zero bytes.
        Dim total As Integer = 0
        Do While total < count
            Dim n As Integer = source.Read(data, total, count - total)
            If n = 0 Then Exit Do
            total += n
        Loop
    End Sub
End Module
