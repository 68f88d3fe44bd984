' Builds and parses the XML messages exchanged with the LED server. Each builder fills a list of
' key/value entries, stamps it with the next number from GetSN, and passes it to CreateXmlStr
' (bytes) or CreateXmlStrForSubList (text). Those two wrap the entries in a Command element by way
' of CreateNode, AppendElement and AppendAttr. The parsers read incoming byte buffers with an
' XmlReader, taking either the command from the root's name attribute or named child elements. The
' sequence counter is the only state shared by the builders, and failures are logged and turned
' into an empty array, an empty string, none or ByRef outputs left as they were.
Imports CommonDll
Imports System.Xml

''' <summary>
''' xml字符串的处理
''' </summary>
Public Class ClassLedXml
    ''' <summary>
    ''' Written into the version attribute of every Command element by CreateNode.
    ''' </summary>
    Public Const version As String = "1.0.0"
    ''' <summary>
    ''' Counter behind GetSN, shared by every builder on this instance; it starts at 0, so the first
    ''' message gets 1.
    ''' </summary>
    Dim sn As Int32 = 0

    ''' <summary>
    ''' 获取序列号
    ''' </summary>
    Public Function GetSN() As Int32
        sn += 1
        ' The counter runs from 1 to 65536 (&H10000); the call that would yield 65537 resets it
        ' and returns 0, so each later cycle starts at 0.
        If sn > &H10000 Then
            sn = 0
        End If
        Return sn
    End Function
    ''' <summary>
    ''' Zero-length array returned by the byte builders when building fails, so callers get an empty
    ''' buffer rather than Nothing.
    ''' </summary>
    Dim emptyData(-1) As Byte

    ''' <summary>
    ''' 创建LOGINREQ服务指令
    ''' </summary>
    Public Function CreateLoginReqStr(name As String, pass As String) As Byte()
        Dim nvList As New List(Of DictionaryEntry)
        Dim nv As DictionaryEntry
        nv = New DictionaryEntry
        nv.Key = "UserID"
        nv.Value = name
        ' DictionaryEntry is a structure, so Add stores a copy and nv can be reused for the next
        ' entry without changing the one already added.
        nvList.Add(nv)
        nv.Key = "UserPWD"
        ' The password travels as Base64 of its UTF-8 bytes, and GetLoginInfo reverses this; for
        ' example "abc" becomes "YWJj".
        pass = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(pass))
        nv.Value = pass
        nvList.Add(nv)

        Return CreateXmlStr(EnumLedCommand.LOGIN_REQ, GetSN(), nvList)
    End Function

    ''' <summary>
    ''' 创建LINK数据
    ''' </summary>
    Public Function CreateLink() As Byte()
        Try
            Dim nvList As New List(Of DictionaryEntry)
            Dim nv As DictionaryEntry
            nv = New DictionaryEntry
            nv.Key = "Time"
            ' Local time in year-month-day hour:minute:second form on a 24-hour clock.
            nv.Value = Now.ToString("yyyy-MM-dd HH:mm:ss")
            nvList.Add(nv)
            Return CreateXmlStr(EnumLedCommand.LINK, GetSN(), nvList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateLink")
        End Try
        Return emptyData
    End Function
    ''' <summary>
    ''' 创建CHANGEOFSTATE_INFO
    ''' </summary>
    Public Function CreateCHANGEOFSTATE_INFO(tid As String, isOnline As Boolean) As Byte()
        Try
            Dim nvList As New List(Of DictionaryEntry)
            Dim nv As DictionaryEntry
            nv = New DictionaryEntry
            nv.Key = "TerminalID"
            nv.Value = tid
            nvList.Add(nv)
            nv.Key = "Value"
            ' Value is 1 when the terminal is online and 0 when it is offline.
            If isOnline Then
                nv.Value = 1
            Else
                nv.Value = 0
            End If
            nvList.Add(nv)
            Return CreateXmlStr(EnumLedCommand.CHANGEOFSTATE_INFO, GetSN(), nvList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateCHANGEOFSTATE_INFO")
        End Try
        Return emptyData
    End Function
    ''' <summary>
    ''' 创建CHANGEOFSTATE_INFO
    ''' </summary>
    Public Function CreateCHANGEOFSTATE_INFOEx(vi As ClassVehicleInfo, isOnline As Boolean) As Byte()
        Try
            Dim nvList As New List(Of DictionaryEntry)
            Dim nv As DictionaryEntry
            nv = New DictionaryEntry
            nv.Key = "TerminalID"
            ' Unlike CreateCHANGEOFSTATE_INFO, the TerminalID element carries vehicle number,
            ' terminal ID and group name joined by commas, the same form CreateGETONLINELISTRESPEx
            ' sends for known vehicles.
            nv.Value = vi.VehicleNO & "," & vi.TerminalID & "," & vi.groupName

            nvList.Add(nv)
            nv.Key = "Value"
            If isOnline Then
                nv.Value = 1
            Else
                nv.Value = 0
            End If
            nvList.Add(nv)
            Return CreateXmlStr(EnumLedCommand.CHANGEOFSTATE_INFO, GetSN(), nvList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateCHANGEOFSTATE_INFOEx")
        End Try
        Return emptyData
    End Function

    ''' <summary>
    ''' 从中间服务器获取待下行的数据
    ''' </summary>
    Public Sub GetLedDownLoadDataFromLedServer(buf() As Byte, ByRef tid As String, ByRef data() As Byte)
        Try
            Using ms As New IO.MemoryStream(buf)
                Using xmlRead As System.Xml.XmlReader = System.Xml.XmlReader.Create(ms)
                    ' Scans every node, and only an element named TerminalID triggers a read. The
                    ' element after it must be Data, since ReadElementString throws when the next
                    ' element has another name.
                    Do While xmlRead.Read()
                        If xmlRead.Name = "TerminalID" Then
                            ' ReadElementString returns the text and leaves the reader past the
                            ' end tag, which is why Data can be read straight after it.
                            tid = xmlRead.ReadElementString("TerminalID")
                            Dim db As String = xmlRead.ReadElementString("Data")
                            ' Data holds two hex digits per byte, as
                            ' CreateLedDownLoadDataToLedServer writes it; "/" is floating
                            ' division, so the quotient is rounded when stored in the Int32.
                            Dim k As Int32 = db.Length / 2
                            Dim t As Int32 = 0
                            Dim data1(k - 1) As Byte
                            Do While t < k
                                ' Mid is 1-based, so byte t comes from characters 2t+1 and 2t+2:
                                ' for "0A1F", k is 2, t=0 reads "0A" (10) and t=1 reads "1F" (31).
                                data1(t) = Convert.ToByte(Mid(db, 2 * t + 1, 2), 16)
                                t += 1
                            Loop
                            ' Both ByRef outputs keep their incoming values when no TerminalID
                            ' element is found; if Data fails after tid was read, tid is updated
                            ' but data is not.
                            data = data1
                        End If
                    Loop
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLedDownLoadDataFromLedServer")
        End Try
    End Sub

    ''' <summary>
    ''' 创建UploadData
    ''' </summary>
    Public Function CreateLedDownLoadDataToLedServer(tid As String, data() As Byte) As Byte()
        Try
            Dim nvList As New List(Of DictionaryEntry)
            Dim nv As DictionaryEntry
            nv = New DictionaryEntry
            nv.Key = "TerminalID"
            nv.Value = tid
            nvList.Add(nv)
            nv.Key = "Data"
            ' BitConverter gives dash-separated upper-case pairs such as "0A-1F"; removing the
            ' dashes gives "0A1F", the form GetLedDownLoadDataFromLedServer decodes.
            Dim s As String = BitConverter.ToString(data)
            s = s.Replace("-", "")
            nv.Value = s
            nvList.Add(nv)
            Return CreateXmlStr(EnumLedCommand.UPLOADDATA, GetSN(), nvList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateLedDownLoadDataToLedServer")
        End Try
        Return emptyData
    End Function
    ''' <summary>
    ''' Text overload: the string is first encoded to gb2312 bytes, then hex-encoded in the same way
    ''' as the byte-array overload.
    ''' </summary>
    Public Function CreateLedDownLoadDataToLedServer(tid As String, data As String) As Byte()
        Try
            Dim nvList As New List(Of DictionaryEntry)
            Dim nv As DictionaryEntry
            nv = New DictionaryEntry
            nv.Key = "TerminalID"
            nv.Value = tid
            nvList.Add(nv)
            nv.Key = "Data"
            Dim s As String = BitConverter.ToString(System.Text.Encoding.GetEncoding("gb2312").GetBytes(data))
            s = s.Replace("-", "")
            nv.Value = s
            nvList.Add(nv)
            Return CreateXmlStr(EnumLedCommand.UPLOADDATA, GetSN(), nvList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateLedDownLoadDataToLedServer")
        End Try
        Return emptyData
    End Function
    ''' <summary>
    ''' 创建GETONLINELIST_RESP指令
    ''' </summary>
    Public Function CreateGETONLINELISTRESP(tl As List(Of ClassTerminalLoginInfo)) As String
        Try
            Dim nvList As New List(Of DictionaryEntry)
            ' One id element per logged-in terminal, in list order; an empty list still yields a
            ' message with Count 0 and an empty TerminalList.
            For Each x As ClassTerminalLoginInfo In tl
                Dim nv As DictionaryEntry
                nv = New DictionaryEntry
                nv.Key = "id"
                nv.Value = x.terminalID
                nvList.Add(nv)
            Next
            Return CreateXmlStrForSubList(EnumLedCommand.GETONLINELIST_RESP, GetSN(), nvList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateGETONLINELISTRESP")
        End Try
        Return String.Empty
    End Function


    ''' <summary>
    ''' 创建GETONLINELIST_RESPEx指令
    ''' </summary>
    Public Function CreateGETONLINELISTRESPEx(tl As List(Of ClassTerminalLoginInfo), vm As ClassVehicleInfoManager, dbStr As String, csn As Int32) As String
        Try
            Dim nvList As New List(Of DictionaryEntry)
            For Each x As ClassTerminalLoginInfo In tl
                Dim nv As DictionaryEntry
                nv = New DictionaryEntry
                nv.Key = "id"
                Dim vi As ClassVehicleInfo
                ' Each terminal is looked up in the vehicle manager. A match gives
                ' "VehicleNO,terminalID,groupName", and otherwise the bare terminal ID is sent.
                vi = vm.GetVehicleInfoByTid(x.terminalID, dbStr, False, True, csn)
                If vi IsNot Nothing Then
                    nv.Value = vi.VehicleNO & "," & x.terminalID & "," & vi.groupName
                Else
                    nv.Value = x.terminalID
                End If
                nvList.Add(nv)
            Next
            Return CreateXmlStrForSubList(EnumLedCommand.GETONLINELIST_RESPEx, GetSN(), nvList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateGETONLINELISTRESPEx")
        End Try
        Return String.Empty
    End Function


    ''' <summary>
    ''' 创建LOGIN_RESP指令
    ''' </summary>
    Public Function CreateLoginResp(isLogin As Boolean) As Byte()
        Try
            Dim nvList As New List(Of DictionaryEntry)
            Dim nv As DictionaryEntry
            nv = New DictionaryEntry
            nv.Key = "Result"
            ' Result is 0 for success and 1 for failure, and Description is empty on success and
            ' "error" on failure.
            If isLogin Then
                nv.Value = 0
            Else
                nv.Value = 1
            End If
            nvList.Add(nv)
            nv.Key = "Description"
            nv.Value = ""
            If isLogin = False Then
                nv.Value = "error"
            End If
            nvList.Add(nv)

            Return CreateXmlStr(EnumLedCommand.LOGIN_RESP, GetSN(), nvList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateLoginResp")
        End Try
        Return emptyData
    End Function

    ''' <summary>
    ''' 获取服务指令
    ''' </summary>
    Public Function GetLEDCmd(buf() As Byte) As EnumLedCommand
        Try
            Using ms As New IO.MemoryStream(buf)
                Using xmlRead As System.Xml.XmlReader = System.Xml.XmlReader.Create(ms)
                    ' MoveToContent skips the declaration and whitespace to the root element; its
                    ' node type is tested as a Boolean, so only None (0) skips the parse.
                    If xmlRead.MoveToContent() Then
                        xmlRead.MoveToAttribute("name")
                        ' The root's name attribute holds the command name written by CreateNode,
                        ' so name="LINK" parses to EnumLedCommand.LINK; a missing or unknown name
                        ' throws, is logged and yields none.
                        Return CType([Enum].Parse(GetType(EnumLedCommand), xmlRead.GetAttribute("name")), EnumLedCommand)
                    End If
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLEDCmd")
        End Try
        Return EnumLedCommand.none
    End Function

    ''' <summary>
    ''' 获取LOGIN_REQ的用户和密码
    ''' </summary>
    Public Sub GetLoginInfo(buf() As Byte, ByRef name As String, ByRef pass As String)
        Try
            ' The buffer is read as gb2312 text so its declaration can be rewritten. The replace
            ' is case-sensitive, so a lower-case utf-8 declaration, as this class writes, stays
            ' unchanged, and then the buffer is parsed as the UTF-8 bytes it holds.
            Dim s As String = System.Text.Encoding.GetEncoding("gb2312").GetString(buf)
            '旧的版本有UTF-8 类型 需要修改编码
            If s.Contains("UTF-8") Then
                s = s.Replace("UTF-8", "gb2312")
                buf = System.Text.Encoding.GetEncoding("gb2312").GetBytes(s)
            End If

            Using ms As New IO.MemoryStream(buf)
                Using xmlRead As System.Xml.XmlReader = System.Xml.XmlReader.Create(ms)
                    Do While xmlRead.Read()
                        If xmlRead.Name = "UserID" Then
                            name = xmlRead.ReadElementString("UserID")
                        End If
                        ' A separate If rather than ElseIf: ReadElementString leaves the reader on
                        ' the following element, so a UserPWD right after UserID is handled in the
                        ' same pass instead of being skipped by the next Read.
                        If xmlRead.Name = "UserPWD" Then
                            pass = xmlRead.ReadElementString("UserPWD")
                            ' Undoes the Base64 encoding applied by CreateLoginReqStr.
                            pass = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(pass))
                        End If
                    Loop
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLoginInfo")
        End Try
    End Sub

    ''' <summary>
    ''' 创建带有子列表的XML字符串
    ''' </summary>
    Public Function CreateXmlStrForSubList(ByVal ledCommand As EnumLedCommand, ByVal commandSN As Int32, ByVal nvList As List(Of DictionaryEntry)) As String
        Try
            Dim doc As System.Xml.XmlDocument
            doc = New System.Xml.XmlDocument

            '<?xml version="1.0" encoding="utf-8" standalone="yes"?>
            Dim xmlDec As System.Xml.XmlDeclaration
            xmlDec = doc.CreateXmlDeclaration("1.0", "utf-8", "yes")
            doc.AppendChild(xmlDec)

            Dim node As System.Xml.XmlNode
            ' Layout: a Command element with name, sn and version attributes, a Count child
            ' holding the entry count, then a TerminalList child with one element per entry.
            node = CreateNode(doc, "Command", ledCommand, commandSN)
            AppendElement(doc, node, "Count", nvList.Count)
            Dim node2 As System.Xml.XmlNode
            node2 = CreateNode(doc, "TerminalList")
            node.AppendChild(node2)
            Dim x As DictionaryEntry
            For Each x In nvList
                AppendElement(doc, node2, x.Key, x.Value)
            Next

            Dim sb As New System.Text.StringBuilder
            ' The text comes from this writer and not from doc; writing into a StringBuilder makes
            ' the writer add its own declaration with encoding utf-16.
            Using w1 As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sb)
                node.WriteTo(w1)
            End Using
            ' That declaration is rewritten to say utf-8, and the text is returned ending in CR
            ' LF, as CreateXmlStr ends its bytes.
            sb.Replace("utf-16", "utf-8")
            Return sb.ToString() & vbCrLf
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateXmlStr")
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' 创建LedXML字符串
    ''' </summary>
    Public Function CreateXmlStr(ByVal ledCommand As EnumLedCommand, ByVal commandSN As Int32, ByVal nvList As List(Of DictionaryEntry)) As Byte()
        Try
            Dim doc As System.Xml.XmlDocument
            doc = New System.Xml.XmlDocument

            '<?xml version="1.0" encoding="utf-8" standalone="yes"?>
            Dim xmlDec As System.Xml.XmlDeclaration
            xmlDec = doc.CreateXmlDeclaration("1.0", "utf-8", "yes")
            doc.AppendChild(xmlDec)

            Dim node As System.Xml.XmlNode
            ' The same Command element as in CreateXmlStrForSubList, but the entries become direct
            ' children, e.g. <Command name="LINK" sn="5" version="1.0.0"><Time>…</Time></Command>.
            node = CreateNode(doc, "Command", ledCommand, commandSN)
            Dim x As DictionaryEntry
            For Each x In nvList
                AppendElement(doc, node, x.Key, x.Value)
            Next
            Using msOut As New IO.MemoryStream
                ' 创建写入设置
                Dim settingsw As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
                ' Encoding.UTF8 makes the writer emit a 3-byte byte-order mark before its
                ' lower-case utf-8 declaration, and the copy below drops that mark.
                settingsw.Encoding = System.Text.Encoding.UTF8
                ' 通过XmlWriterSettings参数创建实例，然后把XmlDoc写入字节流
                Using w As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(msOut, settingsw)
                    node.WriteTo(w)
                End Using
                ' 把XmlDoc写入字节流后，读字节流转换成字节数组并去掉带标识的3个字节
                Dim bufAll = msOut.ToArray()
                Dim buffNone(-1) As Byte
                ' An upper bound of Length-4 gives Length-3 elements: for 103 bytes written,
                ' buffNone holds the 100 bytes after the mark.
                ReDim Preserve buffNone(bufAll.Length - 4)
                System.Array.Copy(bufAll, 3, buffNone, 0, buffNone.Length)
                Dim g = buffNone.Length
                ' Grows the array by two and ends the message with CR LF (0x0D 0x0A), giving 102
                ' bytes in that example.
                ReDim Preserve buffNone(buffNone.Length + 1)
                buffNone(g) = &HD
                buffNone(g + 1) = &HA
                Return buffNone
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateXmlStr")

        End Try
        Return New Byte(-1) {}
    End Function

    ''' <summary>
    ''' 创建XML节点
    ''' </summary>
    Public Function CreateNode(ByVal doc As System.Xml.XmlDocument, ByVal nodeName As String, _
                               ByVal subCommandName As EnumLedCommand, ByVal subCommandSN As Int32) As System.Xml.XmlNode
        Try
            Dim cmdName As String, node As System.Xml.XmlNode
            node = doc.CreateNode(System.Xml.XmlNodeType.Element, nodeName, "")
            ' Enum.GetName supplies the member name that GetLEDCmd later parses back; a value with
            ' no named member gives Nothing.
            cmdName = [Enum].GetName(GetType(EnumLedCommand), subCommandName)
            AppendAttr(doc, node, "name", cmdName)
            ' AppendAttr takes a String, so the Int32 sequence number is converted implicitly to
            ' its decimal text.
            AppendAttr(doc, node, "sn", subCommandSN)
            AppendAttr(doc, node, "version", version)
            Return node
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateNode")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 创建XML节点
    ''' </summary>
    Public Function CreateNode(ByVal doc As XmlDocument, ByVal nodeName As String) As XmlNode
        Try
            ' Plain element with no attributes, used for the TerminalList wrapper.
            Return doc.CreateNode(XmlNodeType.Element, nodeName, "")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateNode")

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 在指定节点上添加新节点
    ''' </summary>
    Public Sub AppendElement(ByVal doc As XmlDocument, ByVal node As XmlNode, ByVal elementName As String, ByVal elementText As String)
        Try
            Dim subNode As XmlNode = doc.CreateNode(XmlNodeType.Element, elementName, "")
            ' InnerText escapes markup characters. Object values from the entry lists, such as 1
            ' or 0, reach this method already converted to text through the String parameter.
            subNode.InnerText = elementText
            node.AppendChild(subNode)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AppendElement")

        End Try
    End Sub

    ''' <summary>
    ''' 在指定节点添加属性
    ''' </summary>
    Public Sub AppendAttr(ByVal doc As XmlDocument, ByVal node As XmlNode, ByVal attrName As String, ByVal attrValue As String)
        Try
            Dim subNode As XmlAttribute
            subNode = doc.CreateAttribute(attrName)
            subNode.Value = attrValue
            ' Attributes are appended in call order, so CreateNode writes name, sn and version in
            ' that order.
            node.Attributes.Append(subNode)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AppendAttr")

        End Try
    End Sub


End Class
