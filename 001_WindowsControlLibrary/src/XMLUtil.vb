' Serializes objects to and from XML files, strings and streams, and keeps a list of commands,
' each with sub-commands, that it writes to and reads back from a two-level XML file. ClassXmlUtil
' holds one file path and root element name, and every root-named serializer goes through a shared
' cache. ClassXMLOpr gathers ClassXmlCmd entries in memory with Add, merging entries that share a
' main command. WriteToFile turns that list into elements, and ReadFromFile rebuilds a new list
' from such a file without touching the in-memory one. ClassXmlCmd also has a "~" and "#"
' delimited string form.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports CommonDll

Public Class ClassXmlUtil
    Private xmlFilePath As String
    Private xmlRootName As String
    Public Sub New(fp As String, rootName As String)
        Me.xmlFilePath = fp
        Me.xmlRootName = rootName
    End Sub
    ''' <summary>
    ''' Cache keyed by type and root name. The framework caches only serializers built from a type
    ''' alone, so each XmlSerializer built with an XmlRootAttribute would otherwise generate a new
    ''' assembly.
    ''' </summary>
    Private Shared ReadOnly rootSerializers As New Dictionary(Of Tuple(Of Type, String), XmlSerializer)
    ''' <summary>
    ''' Returns the cached serializer for the pair, building and storing it on first use, so later
    ''' calls with the same type and root name get the same instance.
    ''' </summary>
    Private Shared Function GetRootSerializer(type As Type, rootName As String) As XmlSerializer
        Dim key = Tuple.Create(type, rootName)
        ' The dictionary is shared by all instances, so lookup and insert happen under one lock
        ' and two callers cannot add the same key.
        SyncLock rootSerializers
            Dim xs As XmlSerializer = Nothing
            If Not rootSerializers.TryGetValue(key, xs) Then
                xs = New XmlSerializer(type, New XmlRootAttribute(rootName))
                rootSerializers.Add(key, xs)
            End If
            Return xs
        End SyncLock
    End Function
    Public Sub SerializeToXml(srcObject As Object)
        Try
            ' A missing target file is created empty first. When srcObject is Nothing, nothing is
            ' serialized, so the file is left as it was apart from the cleanup below.
            If Not FileIO.FileSystem.FileExists(xmlFilePath) Then
                FileIO.FileSystem.WriteAllText(xmlFilePath, "", False)
            End If
            If srcObject IsNot Nothing And Not String.IsNullOrEmpty(xmlFilePath) Then
                Using sw As New StreamWriter(xmlFilePath, False)
                    Dim xs As XmlSerializer
                    ' Without a root name the type's own root element is used and the cache is
                    ' bypassed.
                    If String.IsNullOrEmpty(xmlRootName) Then
                        xs = New XmlSerializer(srcObject.GetType)
                    Else
                        xs = GetRootSerializer(srcObject.GetType, xmlRootName)
                    End If

                    xs.Serialize(sw, srcObject)


                End Using

            End If
            ' The cleanup reads the whole file back and rewrites it, so it works on exactly what
            ' the serializer just wrote.
            If FileIO.FileSystem.FileExists(xmlFilePath) Then
                Dim strxml = FileIO.FileSystem.ReadAllText(xmlFilePath)
                ' The serializer writes NUL characters as the reference "&#x0;", which XML 1.0
                ' does not allow. Removing it drops those characters from the file.
                strxml = strxml.Replace("&#x0;", "")
                FileIO.FileSystem.WriteAllText(xmlFilePath, strxml, False)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SerializeToXml")
            ' The failure is logged and then rethrown, so callers still see it.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Returns the XML as text decoded with the same encoding that wrote it. On Nothing input or
    ''' any failure it returns "", and the exception is only logged.
    ''' </summary>
    Public Function SerializeToXmlStr(Of T)(ByVal srcObject As T, encoding As Encoding) As String
        Try
            If srcObject IsNot Nothing Then
                Using ms As New MemoryStream()
                    Dim bytes As Byte()

                    Using writer As New StreamWriter(ms, encoding)
                        ' AutoFlush pushes each write into the MemoryStream as it happens.
                        writer.AutoFlush = True
                        Dim xs As XmlSerializer
                        Dim xmlRoot As New XmlRootAttribute()
                        ' The empty namespace keeps the root element free of a namespace when a
                        ' root name is given.
                        xmlRoot.Namespace = ""
                        xmlRoot.ElementName = Me.xmlRootName
                        If String.IsNullOrEmpty(Me.xmlRootName) Then
                            xs = New XmlSerializer(srcObject.GetType)
                        Else
                            xs = New XmlSerializer(srcObject.GetType, xmlRoot)
                        End If
                        Dim xns As New XmlSerializerNamespaces
                        ' An empty prefix mapped to an empty namespace stops the serializer from
                        ' adding the xsi and xsd namespace declarations to the root.
                        xns.Add("", "")
                        xs.Serialize(writer, srcObject, xns)
                    End Using

                    ' Disposing the writer closes the MemoryStream, but ToArray still returns its
                    ' contents after close.
                    bytes = ms.ToArray()
                    Return encoding.GetString(bytes)
                End Using
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SerializeToXml")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Reads the object from the instance's file through the cached serializer. It returns Nothing
    ''' when the file does not exist, and serializer exceptions reach the caller.
    ''' </summary>
    Function DeserializeFromXml(type As Type) As Object
        Dim ret As Object = Nothing
        If File.Exists(xmlFilePath) Then
            Using sw As StreamReader = New StreamReader(xmlFilePath)

                Dim xs As XmlSerializer = GetRootSerializer(type, xmlRootName)
                ret = xs.Deserialize(sw)
            End Using
        End If
        Return ret
    End Function
    ''' <summary>
    ''' The StreamReader takes the caller's stream and disposes it when the Using block ends, so the
    ''' stream cannot be used after this call.
    ''' </summary>
    Function DeserializeFromXml(type As Type, ioStream As IO.Stream, xmlRootName As String) As Object
        Dim ret As Object = Nothing

        Using sw As StreamReader = New StreamReader(ioStream)
            Dim xs As XmlSerializer = GetRootSerializer(type, xmlRootName)
            ret = xs.Deserialize(sw)
        End Using
        Return ret
    End Function
    ''' <summary>
    ''' The string is turned into UTF-16 little-endian bytes and deserialized from memory. Any
    ''' failure returns Nothing.
    ''' </summary>
    Function DeserializeFromXml(type As Type, xmlStr As String, xmlRootName As String) As Object
        Try
            Dim buf() As Byte = Encoding.Unicode.GetBytes(xmlStr)
            Using ms As New MemoryStream(buf)
                ms.Read(buf, 0, buf.Length)
                ' The Read above moves the stream to its end, so the position is reset before
                ' deserializing.
                ms.Position = 0
                Dim xs As XmlSerializer = GetRootSerializer(type, xmlRootName)
                Return xs.Deserialize(ms)
            End Using
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
End Class
''' <summary>
''' Builds a command list in memory and writes it as XML, and parses such files back into a separate
''' list.
''' </summary>
Public Class ClassXMLOpr
    Dim xmlCmdList As New List(Of ClassXmlCmd)
    Public Function GetXmlCmdListCount() As Integer
        Return xmlCmdList.Count
    End Function


    Public Sub Init()
        Try
            xmlCmdList.Clear()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Init")
        End Try
    End Sub
    ''' <summary>
    ''' Merges by main command and keeps the order of first appearance. For example, Add(A,x,"1"),
    ''' Add(B,y,"2") and Add(A,z,"3") give A with {x,z}, then B with {y}.
    ''' </summary>
    Public Sub Add(cmd As EnumXMLCommand, subCmd As EnumXMLSubCommand, value As String)
        Try
            Dim xcc As New ClassXmlCmd(cmd, subCmd, value)
            Dim index = GetCmdIndex(cmd, xmlCmdList)
            If (index = -1) Then
                xmlCmdList.Add(xcc)
            Else
                ' The constructor puts exactly one sub-command in the new entry, so item 0 is the
                ' one just added.
                xmlCmdList(index).SubCmdList.Add(xcc.SubCmdList(0))
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Add")
        End Try

    End Sub
    ''' <summary>
    ''' Linear search that returns the position of the first entry with this main command, or -1
    ''' when there is none.
    ''' </summary>
    Private Function GetCmdIndex(cmd As EnumXMLCommand, xcl As List(Of ClassXmlCmd)) As Integer
        Try
            Dim intcount = 0
            For Each xc In xcl
                If xc.Cmd = cmd Then
                    Return intcount
                End If
                intcount += 1
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetCmdIndex")
        End Try

        Return -1
    End Function
    Public Function ReadFromFile(fn As String) As List(Of ClassXmlCmd)
        Try
            ' Returns Nothing when the file cannot be opened or the XML is malformed. Elements
            ' deeper than level 2 are ignored.
            Using reader As XmlReader = XmlReader.Create(fn)
                Dim tmplist As New List(Of ClassXmlCmd)
                Dim main_cmd As EnumXMLCommand
                Dim main_ok As Boolean = False
                ' Parse the file. 
                reader.MoveToElement()
                Do While reader.Read()
                    ' First handle all of the element nodes. 
                    If reader.NodeType = XmlNodeType.Element Then
                        ' The subtree starts at the root, so depth 0 is the root, depth 1 a main
                        ' command and depth 2 a sub-command.
                        Using sub_reader As XmlReader = reader.ReadSubtree
                            Dim positioned As Boolean = False
                            ' After ReadElementContentAsString the reader already stands on the
                            ' next node, and the flag skips one Read so that node is not missed.
                            ' In <A><x>1</x><y>2</y></A>, reading x leaves the reader on <y>, and
                            ' a Read would step past it.
                            Do While positioned OrElse sub_reader.Read
                                positioned = False
                                If sub_reader.NodeType = XmlNodeType.Element Then
                                    Try
                                        Select Case sub_reader.Depth
                                            Case 1
                                                ' Cleared before parsing, so when a level-1 name is
                                                ' not an enum name the parse throws, the flag stays
                                                ' False, and its children are skipped instead of
                                                ' being attached to the previous command.
                                                main_ok = False
                                                main_cmd = [Enum].Parse(GetType(EnumXMLCommand), sub_reader.Name)
                                                main_ok = True
                                            Case 2
                                                If Not main_ok Then Exit Select
                                                Dim sub_cmd As EnumXMLSubCommand = [Enum].Parse(GetType(EnumXMLSubCommand), sub_reader.Name)
                                                ' ReadElementContentAsString returns the unescaped text and
                                                ' leaves the reader on the node after the end tag.
                                                Dim sub_cmd_value = sub_reader.ReadElementContentAsString
                                                positioned = True
                                                Dim xxc As New ClassXmlCmd(main_cmd, sub_cmd, sub_cmd_value)
                                                ' Sub-commands under a repeated main-command element
                                                ' are merged into the first entry, as in Add.
                                                Dim index = GetCmdIndex(main_cmd, tmplist)
                                                If (index = -1) Then
                                                    tmplist.Add(xxc)
                                                Else
                                                    tmplist(index).SubCmdList.Add(xxc.SubCmdList(0))
                                                End If
                                            Case 0
                                                'xml的跟，不做任何事件
                                        End Select
                                    Catch ex As Exception
                                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadFromFile1")
                                    End Try

                                End If
                            Loop
                        End Using
                    End If
                Loop
                Return tmplist
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadFromFile")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Returns False and writes nothing when the list is empty. On success the file is overwritten
    ''' with a "root" element indented four spaces, holding one child per command named after its
    ''' enum member.
    ''' </summary>
    Public Function WriteToFile(fn As String) As Boolean
        Try

            If xmlCmdList.Count = 0 Then
                Return False
            End If

            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            settings.Indent = True
            settings.IndentChars = ("    ")

            Using writer As XmlWriter = XmlWriter.Create(fn, settings)
                writer.WriteStartElement("root")
                For Each xc In xmlCmdList
                    writer.WriteStartElement(System.Enum.GetName(GetType(EnumXMLCommand), xc.Cmd))
                    WriteMainCmd(xc, writer)
                    writer.WriteEndElement()
                Next
                writer.WriteEndElement()
                writer.Flush()
            End Using
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "WriteToFile")
        End Try
        Return False
    End Function
    Private Sub WriteMainCmd(xc As ClassXmlCmd, writer As XmlWriter)
        Try


            For Each xsc In xc.SubCmdList
                ' WriteElementString escapes the value, and ReadFromFile's
                ' ReadElementContentAsString unescapes it, so the text makes the round trip
                ' unchanged.
                writer.WriteElementString(System.Enum.GetName(GetType(EnumXMLSubCommand), xsc.SubCmd), xsc.CmdValue)
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "WriteMainCmd")
        End Try


    End Sub
End Class
''' <summary>
''' One main command with its ordered sub-commands. The constructor always adds one sub-command, so
''' a new instance never has an empty list.
''' </summary>
Public Class ClassXmlCmd
    Private cmdValue As EnumXMLCommand
    ''' <summary>
    ''' Initialized at declaration so the constructor can add to it. The setter replaces the whole
    ''' list.
    ''' </summary>
    Private subCmdListValue As New List(Of ClassXmlSubCmd)

    Public Sub New(mainCmd As EnumXMLCommand, subCmd As EnumXMLSubCommand, subCmdValue As String)
        Me.Cmd = mainCmd
        Dim cmd As New ClassXmlSubCmd(subCmd, subCmdValue)
        Me.SubCmdList.Add(cmd)
    End Sub

    Public Property Cmd As EnumXMLCommand
        Set(value As EnumXMLCommand)
            cmdValue = value
        End Set
        Get
            Return cmdValue
        End Get
    End Property
    Public Property SubCmdList As List(Of ClassXmlSubCmd)
        Set(value As List(Of ClassXmlSubCmd))
            subCmdListValue = value
        End Set
        Get
            Return subCmdListValue
        End Get
    End Property

    Public Overrides Function ToString() As String
        Dim cmd As String = String.Empty
        ' Concatenating the enum gives its numeric value, so Cmd 3 starts the text with "3~".
        ' FromStr reads that number back with CInt.
        cmd = Me.Cmd & "~"
        For Each scmd In SubCmdList

            cmd &= scmd.ToString & "#"
        Next

        Return cmd
    End Function
    ''' <summary>
    ''' The first "#" piece sets Cmd from its first field, and each code and value pair after it
    ''' is a sub-command. Parsed sub-commands are appended to the existing list. Returns False
    ''' when the command is not a number or recStr is Nothing.
    ''' </summary>
    Public Function FromStr(recStr As String) As Boolean
        Try

            ' "3~1~A#2~B#" splits into "3~1~A", "2~B" and "". The first piece gives Cmd 3 and
            ' sub-command "1~A", the second gives "2~B", and the empty piece is skipped.
            Dim scl() = recStr.Split("#")
            For Each cs In scl

                If cs.Length > 0 Then

                    Dim scls() = cs.Split("~")
                    If scls.Length > 1 Then
                        Dim sti = 0
                        ' Only the first piece starts with the command ("3~1~A"); each later
                        ' piece is one sub-command code and its value ("2~B").
                        If cs Is scl(0) Then
                            Me.Cmd = CInt(scls(sti))
                            sti += 1
                        End If
                        While (sti + 1 < scls.Length)
                            ' Pairs whose code is empty are skipped, and a sub-command is appended
                            ' only when its own FromStr accepts the pair.
                            If scls(sti).Length > 0 Then
                                Dim sxc As New ClassXmlSubCmd
                                If sxc.FromStr(scls(sti) & "~" & scls(sti + 1)) Then
                                    Me.SubCmdList.Add(sxc)
                                End If
                            End If
                            sti += 2
                        End While
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "XMLCmd_FromStr")
        End Try

        Return False
    End Function
End Class
