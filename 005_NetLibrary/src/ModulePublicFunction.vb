Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports CommonDll

''' <summary>
''' Collects shared helpers: Modbus on/off byte pairs, Base64 and binary serialization of objects,
''' rounding of coordinates, parsing of user input with -1 as the failure value, sign-magnitude byte
''' conversion, date-based table names, and simple tag-based HTML cutting and replacing.
''' ObjectToString and StringToObject are inverses built on ObjectToBytes and BytesToObject. The
''' HTML helpers find an element's tags by their enum name: SetHtmlElement builds on GetHtmlElement,
''' and SetHtmlElementWithOuter builds on GetHtmlElementOutSide. Most methods catch their own
''' exceptions, log them through ClassMyLog, and return an empty string or array instead of
''' throwing.
''' </summary>
Public Module ModulePublicFunction

    ''' <summary>
    ''' Modbus三菱文件
    ''' </summary>
    Public ReadOnly modbusOnData As Byte() = New Byte() {&HFF, 0}

    ''' <summary>
    ''' Two zero bytes, the counterpart of the &amp;HFF, 0 pair above; a Modbus single-coil write
    ''' uses FF00 for on and 0000 for off.
    ''' </summary>
    Public ReadOnly modbusOffData As Byte() = New Byte(1) {}

    ''' <summary>
    ''' 获取文件名
    ''' </summary>
    ''' <param name="u"></param>
    ''' <returns></returns>
    Public Function GetFileNameFromUri(u As String) As String
        Dim parsedUri = New Uri(u)
        Return parsedUri.Segments.Last()
    End Function

    ''' <summary>
    ''' 把对象序列化, 再转Base64，可以存数据库
    ''' </summary>
    Public Function ObjectToString(obj As Object) As String
        ' The object graph must be serializable by BinaryFormatter; StringToObject reverses this,
        ' Base64 first and then BytesToObject.
        Dim bytes() = ObjectToBytes(obj)
        Return Convert.ToBase64String(bytes)
    End Function

    ''' <summary>
    ''' 反序列化
    ''' </summary>
    Public Function StringToObject(src As String) As Object
        Dim bytes() As Byte = Convert.FromBase64String(src)
        Return BytesToObject(bytes)
    End Function

    Public Enum EnumSortMode As Byte
        asc
        desc
    End Enum

    ''' <summary>
    ''' 序列化对象到字节数组
    ''' </summary>
    Public Function ObjectToBytes(obj As Object) As Byte()
        Dim bytes() As Byte
        Using stream As Stream = New MemoryStream()
            Dim formatter As IFormatter = New BinaryFormatter()
            formatter.Serialize(stream, obj)
            ReDim bytes(stream.Length - 1)
            ' ToArray copies the whole stream contents regardless of its current position.
            bytes = TryCast(stream, MemoryStream).ToArray
        End Using
        Return bytes
    End Function

    ''' <summary>
    ''' 把字节数组反序列化成对象
    ''' </summary>
    Public Function BytesToObject(bytes() As Byte) As Object
        Dim obj As Object
        ' The stream wraps the given bytes and Deserialize reads from position 0.
        Using stream As Stream = New MemoryStream(bytes)
            Dim formatter As IFormatter = New BinaryFormatter
            obj = formatter.Deserialize(stream)
        End Using
        Return obj
    End Function


    Public Function FormatLng(d As Double) As Double
        ' Keeps six decimals; CType to Int64 rounds to nearest with ties to even, e.g. 116.1234567
        ' → 116123456.7 → 116123457 → 116.123457.
        Return CType(d * 1000000, Int64) / 1000000
    End Function

    Public Function GetSystemRunningInfo() As String
        Using CurrentProcess = Process.GetCurrentProcess()
            ' Figures come from the process snapshot taken when GetCurrentProcess ran; Now is the
            ' time the line was written.
            Return String.Format("当前进程：{0},分页内存占用量:{1},无分页内存占用量：{2}，专用内存占用量：{3}，线程数量：{4},句柄数量：{5},启动时间：{6}，记录时间{7}", CurrentProcess.ProcessName, CurrentProcess.PagedMemorySize64, CurrentProcess.NonpagedSystemMemorySize64, CurrentProcess.PrivateMemorySize64, CurrentProcess.Threads.Count, CurrentProcess.HandleCount, CurrentProcess.StartTime, Now)
        End Using
    End Function


    ''' <summary>
    ''' Blank, Nothing (Trim turns it into "") and non-numeric input all give -1, so a real -1
    ''' cannot be told apart; IsNumeric accepts "2.5", which CInt rounds to even (2), and values
    ''' past Integer range make CInt throw.
    ''' </summary>
    Public Function GetIntFromInput(inputValue As String) As Integer
        Dim s As String = Trim(inputValue)
        If (s.Length = 0) Then
            Return -1
        End If
        If (IsNumeric(s)) Then
            Return CInt(s)
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Same rules as GetIntFromInput, with CDec keeping the fraction, so "2.5" stays 2.5.
    ''' </summary>
    Public Function GetDecimalFromInput(inputValue As String) As Decimal
        Dim s As String = Trim(inputValue)
        If (s.Length = 0) Then
            Return -1
        End If
        If (IsNumeric(s)) Then
            Return CDec(s)
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Stop only sends the request and does not wait for the stopped state; s is logged on success,
    ''' while any failure is logged with "StopService" appended and swallowed.
    ''' </summary>
    Public Sub StopService(s As String, serviceName As String)
        Try
            Using service = New ServiceProcess.ServiceController(serviceName)
                service.Stop()
            End Using
            ClassMyLog.WriteEntry(s)
        Catch ex As Exception
            ClassMyLog.WriteEntry(ex.Message & "StopService")
        End Try
    End Sub

    ''' <summary>
    ''' Decodes sign-magnitude: bit 7 is the sign and the low seven bits the size, so &amp;H85 → -5,
    ''' &amp;H05 → 5, and &amp;H80 → 0.
    ''' </summary>
    Public Function GetTempNum(b As Byte) As SByte
        Dim ret As SByte = 0
        If b >> 7 = 1 Then
            Dim valueMini = CInt(b And &H7F)
            ret = (valueMini * -1)
        Else
            ret = b
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Inverse of the Byte overload: -5 → &amp;H85 and 20 → &amp;H14; magnitudes above 127 give 0,
    ''' the same as input 0.
    ''' </summary>
    Public Function GetTempNum(b As Integer) As Byte
        If (Math.Abs(b) > 127) Then
            Return 0
        End If
        Dim ret = CByte(Math.Abs(b))
        If (b < 0) Then
            ret = ret Or &H80
        End If
        Return ret
    End Function


    Public Enum EnumHtmlElement As Byte
        tbody
        tr
        td
        font
    End Enum

    ''' <summary>
    ''' 得到表名
    ''' </summary>
    ''' <param name="recDate">日期</param>
    ''' <returns></returns>
    Public Function GetTableName(recDate As Date, tableName As ModuleEnum.EnumTableName, Optional isDaily As ModuleEnum.EnumTableStoreType = ModuleEnum.EnumTableStoreType.byMonth) As String
        Try
            ' byDaily appends yyyyMMdd, byMonth only the two-digit month (March → "03", so the
            ' same month of every year shares one table), and 数据表 uses the bare prefix; any other
            ' value falls through to String.Empty.
            Select Case isDaily
                Case ModuleEnum.EnumTableStoreType.byDaily
                    Return GetTablePrefixName(tableName) & recDate.ToString("yyyyMMdd")
                Case ModuleEnum.EnumTableStoreType.byMonth
                    Return GetTablePrefixName(tableName) & recDate.Month.ToString("d2")
                Case ModuleEnum.EnumTableStoreType.数据表
                    Return GetTablePrefixName(tableName)
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTableName")
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' The month's daily report table (001's ClassDailyReport names it by the date alone).
    ''' </summary>
    Public Function GetTableName(recDate As Date) As String
        ' Leaves the store type at its byMonth default.
        Return GetTableName(recDate, ModuleEnum.EnumTableName.dailyReport)
    End Function

    Public Function GetTablePrefixName(tableName As ModuleEnum.EnumTableName) As String
        Dim s As String = String.Empty
        Try
            ' The prefix is the enum member's own name; an undefined value makes GetName return
            ' Nothing rather than throw.
            Return [Enum].GetName(GetType(ModuleEnum.EnumTableName), tableName)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Resume, "GetTablePrefixName:")
        End Try
        Return s
    End Function

    Public Function ArrayCompare(arr1 As Byte(), arr2 As Byte()) As Boolean
        ' And and Or evaluate both sides, which is harmless here because neither side dereferences
        ' an array.
        If arr1 Is Nothing And arr2 Is Nothing Then Return True
        If arr1 Is Nothing Or arr2 Is Nothing Then Return False
        If arr1.Length <> arr2.Length Then Return False
        For i = 0 To arr1.Length - 1
            If arr1(i) <> arr2(i) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Pairs the first "&lt;name" with the first "&lt;/name&gt;" found from startPos (0-based) and
    ''' sets endPos just past that closing tag. For "x&lt;td&gt;a&lt;/td&gt;" with startPos 0, the
    ''' tags are found at 1 and 6, endPos = 11, and Mid (1-based) returns "&lt;td&gt;a&lt;/td&gt;".
    ''' A missing opening tag makes Mid start at 0 and throw, and the catch returns "".
    ''' </summary>
    Public Function GetHtmlElement(he As EnumHtmlElement, elementContent As String, startPos As Integer, ByRef endPos As Integer) As String
        Try
            '<font color="red">关于我们 &gt; 概况介绍</font>
            Dim headerName = String.Format("<{0}", [Enum].GetName(GetType(EnumHtmlElement), he))
            Dim tailName = String.Format("</{0}>", [Enum].GetName(GetType(EnumHtmlElement), he))
            Dim headerStartPos = elementContent.IndexOf(headerName, startPos)
            Dim tailStartPos = elementContent.IndexOf(tailName, startPos)
            endPos = tailStartPos + tailName.Length
            Return Mid(elementContent, headerStartPos + 1, tailStartPos - headerStartPos + tailName.Length)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "GetHtmlElement")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' 取得元素，返回元素开始，与元素结束部分数组
    ''' </summary>
    ''' <param name="startIndex">最后一个元素名称最后一个字符位置（已做“前移位”处理，与其他函数有差异）</param>
    ''' <returns>string(0)值是元素开始部分；string(1)值是元素结束部分</returns>
    Public Function GetHtmlElementOutSide(he As EnumHtmlElement, elementContent As String, startIndex As Integer) As String()
        Try
            '<font color="red">关于我们 &gt; 概况介绍</font>
            Dim headerName = String.Format("<{0}", [Enum].GetName(GetType(EnumHtmlElement), he))
            Dim tailName = String.Format("</{0}>", [Enum].GetName(GetType(EnumHtmlElement), he))
            Dim headerStartPos = elementContent.IndexOf(headerName, startIndex)
            Dim tailStartPos = elementContent.IndexOf(tailName, startIndex)
            Dim header = Mid(elementContent, 1, headerStartPos)
            Dim trailer = Mid(elementContent, tailStartPos + tailName.Length + 1)
            Return New String() {header, trailer}
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "GetHtmlElementOutSide")
        End Try
        Return New String() {"", ""}
    End Function

    Public Function SetHtmlElement(he As EnumHtmlElement, srcContent As String, replaceContent As String) As String
        Try
            ' Takes the first element from position 0; the literal passed for endPos receives
            ' nothing the caller keeps, and the result holds only this element, not the rest of
            ' srcContent.
            Dim content = GetHtmlElement(he, srcContent, 0, 0)
            Dim headerEndIndex = content.IndexOf(">")
            ' Inner content is the span from the first ">" to the next "<", so "<td>a</td>" with
            ' "NEW" gives "<td>NEW</td>"; a child tag inside would end the replaced span early.
            Dim tailBeginIndex = content.IndexOf("<", headerEndIndex)
            Dim header = Mid(content, 1, headerEndIndex + 1)
            Dim trailer = Mid(content, tailBeginIndex + 1)
            Return String.Format("{0}{1}{2}", header, replaceContent, trailer)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "SetHtmlElement")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Replaces the whole element, tags included, while keeping the surrounding text:
    ''' "x&lt;td&gt;a&lt;/td&gt;y" with "Z" gives "xZy".
    ''' </summary>
    Public Function SetHtmlElementWithOuter(he As EnumHtmlElement, srcContent As String, replaceContent As String, startIndex As Integer) As String
        Try
            Dim content = GetHtmlElementOutSide(he, srcContent, startIndex)
            Return String.Format("{0}{1}{2}", content(0), replaceContent, content(1))
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "SetHtmlElementWithOuter")
        End Try
        Return ""
    End Function

    Public Function FormatLngLat(d As Decimal) As Decimal
        ' Keeps three decimals, rounding ties to even, e.g. 31.23456 → 31234.56 → 31235 → 31.235.
        Return CType(d * 1000, Int64) / 1000
    End Function


End Module
