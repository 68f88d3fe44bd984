' Answers upgrade requests from terminals that arrive over TCP connections. Raw bytes go through
' BatchEntirePacket into a packet assembler framed by "WS" and CR LF, and each complete packet
' comes back through entirePacket_RecEntirePacket, which checks its XOR checksum, decodes the
' command and replies with a packet built by GetSendPacket. A version query is answered from
' fileUpgradeList, a list of ClassUpgradeFile entries that InitUpgradeList reads from an XML file,
' so that list must be loaded before any query can get an offer. Versions travel as four bytes and
' are compared as dotted four-part strings.
Imports System.Text
Imports System.Xml.Serialization
Imports CommonDll
Imports NetLibrary

Public Class ClassTermialUpgrade
    ''' <summary>
    ''' Frame start marker "WS", handed to the assembler and written first by GetSendPacket.
    ''' </summary>
    Dim header As Byte() = {Asc("W"), Asc("S")}
    ''' <summary>
    ''' Frame end marker CR LF, which GetSendPacket places after the checksum byte.
    ''' </summary>
    Dim ender As Byte() = {13, 10}
    Private _fileName As String
    ''' <summary>
    ''' Field initializers run before the constructor body, so this instance is built while
    ''' _fileName is still Nothing; the constructor replaces it with one bound to the given file.
    ''' </summary>
    Dim locXmlUit As New ClassXmlUtil(_fileName, "conf")
    ''' <summary>
    ''' 升级配置文件
    ''' </summary>
    ''' <remarks></remarks>
    Dim fileUpgradeList As New List(Of ClassUpgradeFile)
    ''' <summary>
    ''' 完整包处理
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents entirePacket As New ClassBatchEntirePacket(header, ender)
    ''' <summary>
    ''' 升级命令
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum EnumUpgradeCommand As Byte
        升级起始指令 = &H70
        查询升级版本 = &H71
        开始升级指令 = &H72
        升级过程状态 = &H73
        升级结束 = &H74
    End Enum


    ''' <summary>
    ''' 版本比较结果
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum EnumUpgradeCompareResult As Byte
        大于 = &H0
        等于 = &H1
        小于 = &H2
        无法比较 = &H3
    End Enum
    ''' <summary>
    ''' A failure while creating the XML helper is only logged, which leaves the instance from the
    ''' field initializer in place.
    ''' </summary>
    Public Sub New(fileName As String)
        Try
            _fileName = fileName
            locXmlUit = New ClassXmlUtil(_fileName, "conf")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTermialUpgrade_new")
        End Try
    End Sub
    ''' <summary>
    ''' 初始化
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitFile()
        ' Appends one placeholder entry to whatever the list already holds and then serializes the
        ' whole list, so calling this after InitUpgradeList writes the loaded entries plus the
        ' sample.
        Dim tmp As New ClassUpgradeFile
        tmp.FileHttp = "http://127.0.0.1/a.cla"
        tmp.FileMd5 = "adsf"
        tmp.FileSize = 12
        tmp.fileVer = "1.1.1.1"
        fileUpgradeList.Add(tmp)
        locXmlUit.SerializeToXml(fileUpgradeList)
    End Sub
    Public Function InitUpgradeList() As Boolean
        Try
            ' Clear runs before the load, so if deserialization throws, the list is left empty and
            ' the method returns False; no query will then find an upgrade.
            Me.fileUpgradeList.Clear()
            Me.fileUpgradeList = locXmlUit.DeserializeFromXml(Me.fileUpgradeList.GetType)
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InitUpgradeList")
        End Try
        Return False
    End Function
    Public Function GetUpgradeFileList() As String
        ' Each entry produces one CRLF-terminated line, and an empty list yields an empty string.
        Dim sb As New StringBuilder
        For Each tmp As ClassUpgradeFile In Me.fileUpgradeList
            sb.Append(String.Format("FileHttp:{0}, fileVer:{1}, FileSize:{2}, FileMd5:{3}" & vbCrLf, tmp.FileHttp, tmp.fileVer, tmp.FileSize, tmp.FileMd5))
        Next
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Raised by the packet handler when the received checksum does not match. The whole packet is
    ''' passed as both o and recBytes, together with the terminal id parsed from it.
    ''' </summary>
    Public Event recCrcError(ByVal o As Object, ByVal recBytes() As Byte, ByVal tid As String)
    ''' <summary>
    ''' Hands the raw received bytes and their connection to the assembler. The RecEntirePacket
    ''' handler casts the event sender to TITCP and replies on it, so the assembler must report the
    ''' connection as the sender.
    ''' </summary>
    Public Sub BatchEntirePacket(ByVal recBytes() As Byte, ByVal itcp As TITCP)
        Try
            '拼包
            entirePacket.BatchEntirePacket(recBytes, itcp)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchEntirePacket")
        End Try
    End Sub
    Private Function GetSendPacket(ByVal cmd As EnumUpgradeCommand, ByVal serialNo As Integer, tid As String, ByVal data() As Byte) As Byte()
        Try
            ' The fixed part is 25 bytes: header 2, command 1, serial 4, terminal id 16 and length
            ' 2. After it come the data, one checksum byte and the 2-byte ender, so empty data
            ' gives a 28-byte packet.
            Dim sendByte((25 + data.Length + 1 + 2) - 1) As Byte
            Dim key As Integer = 0
            Array.Copy(Me.header, 0, sendByte, key, Me.header.Length)
            key += Me.header.Length
            sendByte(key) = cmd
            key += 1
            Dim tempbuf As Byte() = ConvertInt32ToArray(serialNo)
            Array.Copy(tempbuf, 0, sendByte, key, tempbuf.Length)
            key += tempbuf.Length
            ''终端号
            tempbuf = ConvertStringToArrayPrefix(tid, 16)
            Array.Copy(tempbuf, 0, sendByte, key, tempbuf.Length)
            ' Advances by a fixed 16 rather than by the returned length, so the length field
            ' always starts at offset 23.
            key += 16

            ''消息长度
            tempbuf = ConvertShortToArray(CUShort(data.Length))
            Array.Copy(tempbuf, 0, sendByte, key, tempbuf.Length)
            key += tempbuf.Length

            Array.Copy(data, 0, sendByte, key, data.Length)
            key += data.Length
            ' Placeholder for the checksum, which is overwritten below once the rest of the frame
            ' is in place.
            sendByte(key) = 0
            key += 1
            Array.Copy(Me.ender, 0, sendByte, key, Me.ender.Length)

            '计算嵌入的CRC,放在扩展域中
            Array.Resize(tempbuf, sendByte.Length - 2 - 2 - 1)  '-包头,包尾和扩展域
            Array.Copy(sendByte, 2, tempbuf, 0, tempbuf.Length)
            sendByte(sendByte.Length - 1 - 2) = GetXorCrcBasic(tempbuf)
            Return sendByte
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetSendPacket")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Both strings go through ConvertVerToBytes. An unparsable version gives Nothing, which throws
    ''' when the byte overload indexes it and so ends as 无法比较.
    ''' </summary>
    Private Function CompareVer(ByVal v1 As String, ByVal v2 As String) As EnumUpgradeCompareResult
        Dim bytev1() As Byte = ConvertVerToBytes(v1)
        Dim bytev2() As Byte = ConvertVerToBytes(v2)
        Return CompareVer(bytev1, bytev2)
    End Function
    Private Function CompareVer(ByVal v1() As Byte, ByVal v2 As Byte()) As EnumUpgradeCompareResult
        Try
            '0＝大于，1＝等于，2＝小于，3=无法比较
            If v1(0) = v2(0) And v1(1) = v2(1) And (v1(2) > v2(2) Or (v1(2) = v2(2) And v1(3) > v2(3))) Then
                Return EnumUpgradeCompareResult.大于
            End If
            If v1(0) = v2(0) And v1(1) = v2(1) And (v1(2) = v2(2) And v1(3) = v2(3)) Then
                Return EnumUpgradeCompareResult.等于
            End If
            If v1(0) = v2(0) And v1(1) = v2(1) And (v1(2) < v2(2) Or (v1(2) = v2(2) And v1(3) < v2(3))) Then
                Return EnumUpgradeCompareResult.小于
            End If
            If v1(0) <> v2(0) Or v1(1) <> v2(1) Then
                Return EnumUpgradeCompareResult.无法比较
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CompareVer")
        End Try
        Return EnumUpgradeCompareResult.无法比较
    End Function
    ''' <summary>
    ''' Returns the first entry in list order whose version is newer than currentVer (result 小于),
    ''' which is not necessarily the newest. ucr is left holding the result of the last comparison
    ''' made, or is untouched if the list is empty, so the caller's log shows why nothing was
    ''' offered.
    ''' </summary>
    Private Function GetUpgradeConfigVer(ByVal currentVer As String, ByRef ucr As EnumUpgradeCompareResult) As ClassUpgradeFile
        Try
            For Each tmp As ClassUpgradeFile In Me.fileUpgradeList
                ucr = CompareVer(currentVer, tmp.fileVer)
                If ucr = EnumUpgradeCompareResult.小于 Then
                    Return tmp
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetUpgradeConfigVer")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Frames follow the layout that GetSendPacket builds. The handler verifies, decodes and
    ''' answers each one, and every reply carries serial number 0.
    ''' </summary>
    Private Sub entirePacket_RecEntirePacket(ByVal sender As System.Object, ByVal entirePakcet() As Byte) Handles entirePacket.RecEntirePacket
        Try
            Dim itcp As TITCP = CType(sender, TITCP)
            Dim recBytes() As Byte = entirePakcet
            ' Length minus the header, checksum and ender: the span from the command byte through
            ' the data, which matches what GetSendPacket checksums.
            Dim vbuf((((recBytes.Length - 2) - 3) - 1)) As Byte
            Array.Copy(recBytes, 2, vbuf, 0, vbuf.Length)
            Dim crcbasic As Byte = GetXorCrcBasic(vbuf)
            '命令号
            Dim index As Integer = 2
            Dim cmdtype As EnumUpgradeCommand = recBytes(index)
            index += 1

            '序列号
            GetInt32FromByteArray(recBytes, index)
            index += 4

            '电话号码
            Dim tid As String = GetStringFromByteArray(recBytes, 16, index)
            index += 16

            '内容长度
            Dim vlen As UShort = GetShortFromByteArray(recBytes, index)
            index += 2
            '内容
            Dim data(vlen - 1) As Byte
            Array.Copy(recBytes, index, data, 0, data.Length)
            index += data.Length

            '异或校验
            Dim osscrc As Byte = recBytes(index)
            index += 1

            If osscrc <> crcbasic Then
                RaiseEvent recCrcError(recBytes, recBytes, tid)
                Return

            End If
            ''回复
            Dim tempData(0) As Byte
            Array.Resize(tempData, 0)
            index = 0
            Dim verStr As String = ""
            Select Case cmdtype
                Case EnumUpgradeCommand.查询升级版本
                    verStr = GetVerFromBytes(data)
                    Dim cresult As EnumUpgradeCompareResult = EnumUpgradeCompareResult.无法比较
                    Dim ucf As ClassUpgradeFile = GetUpgradeConfigVer(verStr, cresult)
                    ' When no configured entry is newer, the terminal gets no reply and only the
                    ' log entry is written.
                    If Not (ucf Is Nothing) Then
                        tempData = ucf.ToBytes
                        itcp.Send(GetSendPacket(cmdtype, 0, tid, tempData))
                    End If
                    ClassMyLog.WriteEntry(String.Format("终端号:{0}---{1},当前版本:{2}---版本比较结果:{3},{4}", tid, System.Enum.GetName(GetType(EnumUpgradeCommand), cmdtype), verStr, System.Enum.GetName(GetType(EnumUpgradeCompareResult), cresult), Now()))
                Case EnumUpgradeCommand.开始升级指令
                    verStr = GetVerFromBytes(data)
                    itcp.Send(GetSendPacket(cmdtype, 0, tid, tempData))
                    ClassMyLog.WriteEntry(String.Format("终端号:{0}---{1},ver:{3}---{2}", tid, System.Enum.GetName(GetType(EnumUpgradeCommand), cmdtype), Now(), verStr))
                Case EnumUpgradeCommand.升级过程状态
                    ' Progress data is two Int32 values: the total file size, then the bytes
                    ' downloaded so far. They are only logged, and the reply is an empty
                    ' acknowledgement.
                    Dim fileSize As Int32 = GetInt32FromByteArray(data, index)
                    index += 4
                    Dim currentSize As Int32 = GetInt32FromByteArray(data, index)
                    itcp.Send(GetSendPacket(cmdtype, 0, tid, tempData))
                    ClassMyLog.WriteEntry(String.Format("终端号:{0}---{1},---{2},当前下载文件总大小:{3},当前已下载的大小:{4}", tid, System.Enum.GetName(GetType(EnumUpgradeCommand), cmdtype), Now(), fileSize, currentSize))
                Case EnumUpgradeCommand.升级结束
                    Dim fileSize As Int32 = GetInt32FromByteArray(data, index)
                    index += 4
                    Dim currentSize As Int32 = GetInt32FromByteArray(data, index)
                    itcp.Send(GetSendPacket(cmdtype, 0, tid, tempData))
                    ClassMyLog.WriteEntry(String.Format("终端号:{0}---{1},---{2},当前下载文件总大小:{3},当前已下载的大小:{4}", tid, System.Enum.GetName(GetType(EnumUpgradeCommand), cmdtype), Now(), fileSize, currentSize))
                Case EnumUpgradeCommand.升级起始指令
                    itcp.Send(GetSendPacket(cmdtype, 0, tid, tempData))
                    ClassMyLog.WriteEntry(String.Format("终端号:{0}---{1},---{2}", tid, System.Enum.GetName(GetType(EnumUpgradeCommand), cmdtype), Now()))
                ' Unknown commands get no reply and are logged with a hex dump of the whole
                ' packet.
                Case Else
                    ClassMyLog.WriteEntry(String.Format("收到未知命令,命令号为：{0},终端号为：{1},完整包为：{2}", cmdtype, tid, BitConverter.ToString(recBytes)))
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "entirePacket_RecEntirePacket")
        End Try
    End Sub
    ''' <summary>
    ''' Takes the four bytes starting at index as a version.
    ''' </summary>
    Private Function GetVerFromBytes(ByVal b() As Byte, index As Integer) As String
        Dim tmp(3) As Byte
        Array.Copy(b, index, tmp, 0, tmp.Length)
        Return GetVerFromBytes(tmp)
    End Function

    ''' <summary>
    ''' Joins each byte's decimal value with dots and then drops the trailing dot. An empty array
    ''' makes the Mid length negative, which throws, so the catch returns Nothing.
    ''' </summary>
    Private Function GetVerFromBytes(ByVal bVer() As Byte) As String
        Dim sb As New StringBuilder
        Try
            For Each tmp As Byte In bVer
                sb.Append(tmp & ".")
            Next
            Dim str As String = sb.ToString
            str = Mid(str, 1, str.Length - 1)
            Return str
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetVerFromBytes")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Missing parts stay 0, so "1.2" gives {1,2,0,0}. A fifth part, or a part that is non-numeric
    ''' or above 255, throws, and the method returns Nothing.
    ''' </summary>
    Private Function ConvertVerToBytes(ByVal ver As String) As Byte()
        Try
            Dim tmp() As String = ver.Split(".")
            Dim ret(3) As Byte
            For i As Integer = 0 To tmp.Length - 1
                ret(i) = CByte(tmp(i))
            Next
            Return ret
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConvertVerToBytes")
        End Try
        Return Nothing
    End Function
    Private Sub entirePacket_RecEntirePacketLog(ByVal sender As System.Object, ByVal entirePakcet() As Byte, ByVal isWriteLog As Boolean) Handles entirePacket.RecEntirePacketLog

    End Sub
End Class
''' <summary>
''' Describes one upgrade file by its version, size, MD5 text and download address; ToBytes packs
''' these into the reply to a version query.
''' </summary>
Public Class ClassUpgradeFile
    Private fileHttpValue As String
    Private fileMd5Value As String
    Private fileSizeValue As Integer
    Private fileVerValue As String
    Public Function ToBytes() As Byte()
        Try
            Dim tempbuf As Byte() = ConvertStringToArray(FileHttp)
            ' The 40 fixed bytes must hold the version, size and MD5 bytes. The URL conversion
            ' here only sizes the buffer and is repeated at the end. If the MD5 bytes need more
            ' room, the final copy overflows and the catch returns Nothing.
            Dim sendByte(40 + tempbuf.Length - 1) As Byte
            Dim key As Integer = 0
            tempbuf = Me.ConvertVerToBytes
            ' A version that cannot be converted makes the whole encoding Nothing.
            If tempbuf Is Nothing Then
                Return Nothing
            End If
            Array.Copy(tempbuf, 0, sendByte, key, tempbuf.Length)
            key += tempbuf.Length

            tempbuf = ConvertInt32ToArray(Me.FileSize)
            Array.Copy(tempbuf, 0, sendByte, key, tempbuf.Length)
            key += tempbuf.Length

            tempbuf = ConvertStringToArray(Me.FileMd5)
            Array.Copy(tempbuf, 0, sendByte, key, tempbuf.Length)
            key += tempbuf.Length

            tempbuf = ConvertStringToArray(FileHttp)
            Array.Copy(tempbuf, 0, sendByte, key, tempbuf.Length)

            Return sendByte
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToBytes")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Parses the same way as ClassTermialUpgrade.ConvertVerToBytes: parts fill four bytes in
    ''' order, missing ones stay 0, and failures return Nothing.
    ''' </summary>
    Private Function ConvertVerToBytes() As Byte()
        Try
            Dim tmp() As String = Me.fileVer.Split(".")
            Dim ret(3) As Byte
            For i As Integer = 0 To tmp.Length - 1
                ret(i) = CByte(tmp(i))
            Next
            Return ret
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConvertVerToBytes")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Defaults are empty strings and zero. With fileVer empty, CByte("") fails, so ToBytes on a
    ''' default instance returns Nothing.
    ''' </summary>
    Public Sub New()
        FileHttp = ""
        FileMd5 = ""
        FileSize = 0
        fileVer = ""
    End Sub
    Public Property FileHttp() As String
        Get
            Return fileHttpValue
        End Get
        Set(ByVal value As String)
            fileHttpValue = value
        End Set
    End Property


    Public Property FileMd5() As String
        Get
            Return fileMd5Value
        End Get
        Set(ByVal value As String)
            fileMd5Value = value
        End Set
    End Property

    Public Property FileSize() As Integer
        Get
            Return fileSizeValue
        End Get
        Set(ByVal value As Integer)
            fileSizeValue = value
        End Set
    End Property
    ''' <summary>
    ''' Expected as at most four dotted parts, each 0–255. CompareVer only orders entries whose
    ''' first two parts match the terminal's version.
    ''' </summary>
    Public Property fileVer() As String
        Get
            Return fileVerValue
        End Get
        Set(ByVal value As String)
            fileVerValue = value
        End Set
    End Property
End Class
