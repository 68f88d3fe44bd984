Imports System.IO
Imports System.Xml
Imports CommonDll

Namespace XFGPSConvert
Public Class ClassXFXMLOpr
    Dim xmlCmdList As New List(Of ClassXFXmlCmd)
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
    Public Sub Add(cmd As EnumXFXMLCommand, subCmd As EnumXFXMLSubCommand, value As String)
        Try
            Dim xcc As New ClassXFXmlCmd(cmd, subCmd, value)
            Dim index = GetCmdIndex(cmd, xmlCmdList)
            If (index = -1) Then
                xmlCmdList.Add(xcc)
            Else
                xmlCmdList(index).SubCmdList.Add(xcc.SubCmdList(0))
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Add")
        End Try

    End Sub
    Public Sub Add(cmd As EnumXFXMLCommand, value As String)
        Try
            Dim xcc As New ClassXFXmlCmd(cmd, value)
            Dim index = GetCmdIndex(cmd, xmlCmdList)
            If (index = -1) Then
                xmlCmdList.Add(xcc)
            Else
                xmlCmdList(index).SubCmdList.Add(xcc.SubCmdList(0))
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Add")
        End Try

    End Sub
    Private Function GetCmdIndex(cmd As EnumXFXMLCommand, xcl As List(Of ClassXFXmlCmd)) As Integer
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
    Public Function ReadFromFile(fn As String) As List(Of ClassXFXmlCmd)
        Try
            Using reader As XmlReader = XmlReader.Create(fn)
                Dim tmplist As New List(Of ClassXFXmlCmd)
                Dim main_cmd As EnumXFXMLCommand
                ' Parse the file. 
                reader.MoveToElement()
                Do While reader.Read()
                    ' First handle all of the element nodes. 
                    If reader.NodeType = XmlNodeType.Element Then
                        Using sub_reader As XmlReader = reader.ReadSubtree
                            Do While sub_reader.Read
                                If sub_reader.NodeType = XmlNodeType.Element Then
                                    Try
                                        Select Case sub_reader.Depth
                                            Case 1
                                                main_cmd = [Enum].Parse(GetType(EnumXFXMLCommand), sub_reader.Name)
                                            Case 2
                                                Dim sub_cmd As EnumXFXMLSubCommand = [Enum].Parse(GetType(EnumXFXMLSubCommand), sub_reader.Name)
                                                Dim sub_cmd_value = sub_reader.ReadInnerXml
                                                Dim xxc As New ClassXFXmlCmd(main_cmd, sub_cmd, sub_cmd_value)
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
    Public Function GetString() As String
        Try

            If xmlCmdList.Count = 0 Then
                Return String.Empty
            End If

            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            settings.Encoding = New System.Text.UTF8Encoding(False)
            settings.Indent = True
            settings.IndentChars = ("    ")

            Using ms As New MemoryStream()
                Using writer As XmlWriter = XmlWriter.Create(ms, settings)
                    writer.WriteStartElement("MainMsg")
                    For Each xc In xmlCmdList
                        writer.WriteStartElement(System.Enum.GetName(GetType(EnumXFXMLCommand), xc.Cmd))
                        WriteMainCmd(xc, writer)
                        writer.WriteEndElement()
                    Next
                    writer.WriteEndElement()
                    writer.Flush()
                End Using
                Return System.Text.Encoding.UTF8.GetString(ms.ToArray)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "WriteToFile")
        End Try
        Return String.Empty
    End Function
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
                        writer.WriteStartElement(System.Enum.GetName(GetType(EnumXFXMLCommand), xc.Cmd))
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
    Private Sub WriteMainCmd(xc As ClassXFXmlCmd, writer As XmlWriter)
        Try


            If xc.SubCmdList IsNot Nothing Then
                For Each xsc In xc.SubCmdList
                    writer.WriteElementString(System.Enum.GetName(GetType(EnumXFXMLSubCommand), xsc.SubCmd), xsc.CmdValue)
                Next
            Else
                writer.WriteString(xc.CmdValues)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "WriteMainCmd")
        End Try


    End Sub
End Class

Public Class ClassXFXmlCmd
    Private cmdValue As EnumXFXMLCommand
    Private subCmdListValue As New List(Of ClassXFXmlSubCmd)

    Public Sub New(mainCmd As EnumXFXMLCommand, subCmd As EnumXFXMLSubCommand, subCmdValue As String)
        Me.Cmd = mainCmd
        Dim cmd As New ClassXFXmlSubCmd(subCmd, subCmdValue)
        Me.SubCmdList.Add(cmd)
    End Sub
    Public Sub New(mainCmd As EnumXFXMLCommand, subCmdValue As String)
        Me.Cmd = mainCmd
        Me.CmdValues = subCmdValue
        Me.SubCmdList = Nothing
    End Sub
    Public Property Cmd As EnumXFXMLCommand
        Set(value As EnumXFXMLCommand)
            cmdValue = value
        End Set
        Get
            Return cmdValue
        End Get
    End Property
    Public Property SubCmdList As List(Of ClassXFXmlSubCmd)
        Set(value As List(Of ClassXFXmlSubCmd))
            subCmdListValue = value
        End Set
        Get
            Return subCmdListValue
        End Get
    End Property
    Dim cmdValueValue As String
    Public Property CmdValues As String
        Set(value As String)
            cmdValueValue = value
        End Set
        Get
            Return cmdValueValue
        End Get
    End Property
    Public Overrides Function ToString() As String
        Dim cmd As String = String.Empty
        cmd = Me.Cmd & "~"
        For Each scmd In SubCmdList

            cmd &= scmd.ToString & "#"
        Next

        Return cmd
    End Function
    Public Function FromStr(recStr As String) As Boolean
        Try

            Dim scl() = recStr.Split("#")
            For Each cs In scl

                If cs.Length > 0 Then

                    Dim scls() = cs.Split("~")
                    If scls.Length > 1 Then
                        Dim sti = 0

                        Me.Cmd = CInt(scls(sti))
                        sti += 1
                        While (sti < scls.Length)
                            If scls(sti).Length > 0 Then
                                Dim sxc As New ClassXFXmlSubCmd
                                If sxc.FromStr(scls(sti)) Then
                                    Me.SubCmdList.Add(sxc)
                                End If
                            End If
                            sti += 1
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

Public Class ClassXFXmlSubCmd
    Public Sub New()

    End Sub
    Public Sub New(cmd As EnumXFXMLSubCommand, value As String)
        Me.CmdValue = value
        Me.SubCmd = cmd
    End Sub
    Private CmdValueValue As String
    Public Property CmdValue As String
        Set(value As String)
            CmdValueValue = value
        End Set
        Get
            Return CmdValueValue
        End Get
    End Property
    Private subCmdValue As EnumXFXMLSubCommand
    Public Property SubCmd As EnumXFXMLSubCommand
        Set(value As EnumXFXMLSubCommand)
            subCmdValue = value
        End Set
        Get
            Return subCmdValue
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Me.SubCmd & "~" & Me.CmdValue
    End Function
    Public Function FromStr(recStr As String) As Boolean
        Try
            If Not recStr.Contains("~") Then
                Return False
            End If
            Dim scls() = recStr.Split("~")
            If scls.Length < 2 Then
                Return False
            End If
            Me.SubCmd = CInt(scls(0))
            Me.CmdValue = scls(1)

            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "XMLSubCmd_FromStr")
        End Try

        Return False
    End Function
End Class

End Namespace
