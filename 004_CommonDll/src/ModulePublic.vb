' Shared helpers that keep no common state: removing directories and files by age, deep copy by a
' serializer round trip, big-endian conversion between Int32 and four bytes, Unix-millisecond
' time, type conversion, IPv4 checks and lookup, and MD5 of text. The cleanup, copy and DNS
' routines catch exceptions and log them through ClassMyLog instead of throwing. ModuleZip writes
' its length headers with ConvertInt32ToArray and reads them back with GetInt32FromByteArray.
Imports System.IO

Public Module ModulePublic
    ''' <summary>
    ''' Checks only direct subdirectories, by creation time: with lastDays 7, a DateDiff of 7 keeps
    ''' a directory and 8 deletes it. With isRemoveAllInSub False, a non-empty directory throws, and
    ''' that exception ends the whole pass.
    ''' </summary>
    Public Sub TryDeleteDir(fileDir As String, lastDays As Integer, isRemoveAllInSub As Boolean)
        Try
            ClassMyLog.WriteEntry("开始处理删除")
            Dim d As String() = Directory.GetDirectories(fileDir)
            Dim s As New List(Of String)
            For Each fileone In d
                Dim dc As Date = System.IO.Directory.GetCreationTime(fileone)
                If DateDiff(DateInterval.Day, dc, Now) > lastDays Then
                    s.Add(fileone)


                End If

            Next
            For Each itm In s
                Directory.Delete(itm, isRemoveAllInSub)
                Console.WriteLine($"要删除:{itm}")
            Next
            ClassMyLog.WriteEntry("结束处理删除")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"TryDeleteDir,{fileDir},{lastDays},{ex.StackTrace}")
        End Try
    End Sub


    ''' <summary>
    ''' Uses the same age rule on files directly in fileDir; one failing File.Delete stops the loop,
    ''' so later old files remain.
    ''' </summary>
    Public Sub TryDeleteFile(fileDir As String, lastDays As Integer)
        Try
            ClassMyLog.WriteEntry("开始处理删除")
            Dim d As String() = Directory.GetFiles(fileDir)
            Dim s As New List(Of String)
            For Each fileone In d
                Dim dc As Date = System.IO.File.GetCreationTime(fileone)
                If DateDiff(DateInterval.Day, dc, Now) > lastDays Then
                    s.Add(fileone)
                End If

            Next
            For Each itm In s
                File.Delete(itm)
            Next
            ClassMyLog.WriteEntry("结束处理删除")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"TryDeleteFile,{fileDir},{lastDays},{ex.StackTrace}")
        End Try
    End Sub
    ''' <summary>
    ''' searchParten is a GetFiles wildcard such as "*.log", and AllDirectories extends the check
    ''' into every subfolder; only files are ever deleted.
    ''' </summary>
    Public Sub TryDeleteFile(dir As String, lastDays As Integer, searchParten As String, searchOption As SearchOption)
        Try
            ClassMyLog.WriteEntry($"开始处理删除,{dir}下超过{lastDays}时间的sp:{searchParten},so:{searchOption}")
            Dim d As String() = Directory.GetFiles(dir, searchParten, searchOption)
            Dim s As New List(Of String)
            For Each fileone In d
                Dim dc As Date = System.IO.File.GetCreationTime(fileone)
                If DateDiff(DateInterval.Day, dc, Now) > lastDays Then
                    s.Add(fileone)
                End If

            Next
            For Each itm In s
                File.Delete(itm)
            Next
            ClassMyLog.WriteEntry($"结束处理删除,{dir}下超过{lastDays}时间的sp:{searchParten},so:{searchOption}")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "TryDeleteFile" & ex.StackTrace)
        End Try
    End Sub
    Public Function GetCurrentRunningDir() As String
        ' Callers append a file name to it, so it ends with the separator also where the domain's
        ' base directory is given without one (a test runner's domain).
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        If Not dir.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then dir &= IO.Path.DirectorySeparatorChar
        Return dir
    End Function
    ''' <summary>
    ''' Writes obj to memory with a DataContractSerializer for T and reads it back, so everything
    ''' reachable from obj must be data-contract serializable. On failure it logs src with obj as
    ''' JSON and returns Nothing, the default of T.
    ''' </summary>
    Public Function DeepCopyByReflect(Of T)(obj As T, Optional src As String = "") As T

        Try
            Dim serializer1 As New Runtime.Serialization.DataContractSerializer(GetType(T))
            Using ms1 = New MemoryStream()
                serializer1.WriteObject(ms1, obj)
                ms1.Seek(0, SeekOrigin.Begin)
                Return CType(serializer1.ReadObject(ms1), T)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"DeepCopyByReflect,src:{src},{ex.StackTrace},{ClassJSONHelper.JsSerializeShared(obj)}")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Big-endian: 0x01020304 gives {1, 2, 3, 4}, and -1 gives four 255 bytes because each byte is
    ''' masked after the shift.
    ''' </summary>
    Public Function ConvertInt32ToArray(para As Integer) As Byte()
        Dim j As Integer = 0
        Dim backBytes As Byte()
        ReDim backBytes(3)
        backBytes(j) = (para >> 24) And &HFF
        j += 1
        backBytes(j) = (para >> 16) And &HFF
        j += 1
        backBytes(j) = (para >> 8) And &HFF
        j += 1
        backBytes(j) = (para) And &HFF

        Return backBytes
    End Function
    Public Function ConvertInt32ToArray(para As UInt32) As Byte()
        Dim j As Integer = 0
        Dim backBytes As Byte()
        ReDim backBytes(3)
        backBytes(j) = (para >> 24) And &HFFUL
        j += 1
        backBytes(j) = (para >> 16) And &HFFUL
        j += 1
        backBytes(j) = (para >> 8) And &HFFUL
        j += 1
        backBytes(j) = (para) And &HFFUL

        Return backBytes
    End Function

    ''' <summary>
    ''' Multiplies milliseconds since the Unix epoch by 10,000 ticks each, so 86,400,000 lands one
    ''' day after the epoch; no conversion to local time is done.
    ''' </summary>
    Public Function GetDateFromUtcMs(t As Long) As DateTime
        Dim dtStart As DateTime = New DateTime(1970, 1, 1, 0, 0, 0)
        Return dtStart.AddTicks(CLng(t * 10000.0))
    End Function
    ''' <summary>
    ''' Reads big-endian, the inverse of ConvertInt32ToArray: {0, 0, 1, 0} gives 256 and {128, 0, 0,
    ''' 0} gives Integer.MinValue. index + 3 must lie inside recBytes.
    ''' </summary>
    Public Function GetInt32FromByteArray(recBytes As Byte(), index As Integer) As Integer
        Dim intValue As Integer

        intValue = recBytes(index)
        intValue = intValue << 8
        index += 1
        intValue = intValue + recBytes(index)
        intValue = intValue << 8
        index += 1
        intValue = intValue + recBytes(index)
        intValue = intValue << 8
        index += 1
        intValue = intValue + recBytes(index)

        Return intValue
    End Function

    ''' <summary>
    ''' Returns -1 both when there is no zero and when tmp is empty.
    ''' </summary>
    Public Function GetZeroIndex(tmp As Byte()) As Integer
        Dim index As Integer = 0
        For Each itm As Byte In tmp
            If itm = 0 Then Return index
            index += 1
        Next

        Return -1
    End Function
    Public Function ChangeType(obj As Object, conversionType As Type) As Object
        Return ChangeType(obj, conversionType, System.Threading.Thread.CurrentThread.CurrentCulture)
    End Function
    ''' <summary>
    ''' A Nullable target maps a null obj to Nothing and otherwise converts to the inner type, so
    ''' "3" into Integer? gives 3. An Enum target parses obj.ToString as a name or number,
    ''' case-sensitively, and a null obj fails there.
    ''' </summary>
    Public Function ChangeType(obj As Object, conversionType As Type, provider As IFormatProvider) As Object
        Dim underlyingType As Type = Nullable.GetUnderlyingType(conversionType)
        If underlyingType IsNot Nothing Then
            If obj Is Nothing Then
                Return Nothing
            End If
            Return Convert.ChangeType(obj, underlyingType, provider)
        Else
            If GetType([Enum]).IsAssignableFrom(conversionType) Then
                Return [Enum].Parse(conversionType, obj.ToString())
            Else
                Return Convert.ChangeType(obj, conversionType, provider)
            End If
        End If
    End Function

    ''' <summary>
    ''' True only for a dotted IPv4 address of four numbers 0 to 255, such as "127.0.0.1"; a host
    ''' name gives False.
    ''' </summary>
    Public Function IsValideAddr(ip As String) As Boolean
        If ip Is Nothing Then Return False
        Dim parts As String() = ip.Trim.Split("."c)
        If parts.Length <> 4 Then Return False
        For Each p As String In parts
            Dim n As Integer
            ' Testing the digits first rejects parts that TryParse would accept, such as " 1" or
            ' "+1"; leading zeros as in "010" still pass.
            If p.Length = 0 OrElse Not p.All(AddressOf Char.IsDigit) OrElse Not Integer.TryParse(p, n) OrElse n > 255 Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' The first IPv4 address that DNS gives for hostName; on failure it logs and returns "".
    ''' </summary>
    Public Function GetHostIPaddr(hostName As String) As String
        Try
            ' Only InterNetwork (IPv4) entries count, so a host with only IPv6 addresses gives "".
            For Each addr As Net.IPAddress In Net.Dns.GetHostAddresses(hostName)
                If addr.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then Return addr.ToString
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "GetHostIPaddr " & hostName)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' MD5 of the UTF-8 text as 32 lowercase hex characters.
    ''' </summary>
    Public Function MD5_Calc(s As String) As String
        Using md5 = Security.Cryptography.MD5.Create()
            Return BitConverter.ToString(md5.ComputeHash(Text.Encoding.UTF8.GetBytes(s))).Replace("-", "").ToLower
        End Using
    End Function

End Module
