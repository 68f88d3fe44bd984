' Handles server replies about map points and lines on the main form, keeping mySavedPnts,
' mySavedLns and LnSaveList in step with the server and the local XML store through plzManager and
' the XML save helpers. Each reply is a split string array: field 1 selects the sub-command, field
' 2 the result code and field 3 usually the object name, and CmdPt and CmdLn dispatch on these.
' Bulk downloads follow a start, rows, end order: the start clears the collection, each row is
' upserted, and the end copies the collection into a list for the XML writer and, the first time
' only, sends a follow-up query. Lines can also arrive as zipped chunks buffered per name in
' LnSaveList, which are checked for gaps, unzipped and merged, with a re-request on gaps or
' errors. The lookup functions scan the collections for the first name match.
Imports Pelnera.PLZ
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Threading

Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports System.Deployment.Application
Imports WeifenLuo.WinFormsUI.Docking
Imports System.Web
Imports WindowsControlLibrary
Imports WindowsControlLibrary.Mapx


Partial Public Class FrmMain
    Inherits DockContent


#Region "点的操作"


    ''' <summary>
    ''' 处理点的命令
    ''' </summary>
    ''' <param name="myStr"></param>
    ''' <param name="myRecStr"></param>
    ''' <remarks></remarks>
    Public Sub CmdPt(ByVal myStr() As String, ByVal myRecStr As String)
        Try
            ' Enum member names carry a leading underscore, so the numeric sub-command in field 1
            ' is prefixed with "_" before parsing; for example "4" becomes _4. An unknown value, a
            ' non-numeric result code or an array with fewer than four fields throws, and the
            ' outer Catch only logs it under "cmdPt", so no reply is sent.
            Dim myCmd As EnumSubCmdType = CType([Enum].Parse(GetType(EnumSubCmdType), "_" & myStr(1)), EnumSubCmdType)
            Dim myReply As EnumACKResult = CType([Enum].Parse(GetType(EnumACKResult), myStr(2)), EnumACKResult)
            Dim infoName As String = myStr(3)
            Select Case myCmd
                ' Sub-command _4 answers a point save: on success the point is rebuilt from field
                ' 3 onward, stored under its LineSn and written to the XML store at once on this
                ' thread; failure and name-exists only inform the user.
                Case EnumSubCmdType._4
                    Select Case myReply
                        Case EnumACKResult.Success '保存点成功
                            FrmGisClientNew.SystemLogWrite("点保存成功" & infoName)
                            Dim pMapPoint As New MMapPoint
                            If pMapPoint.FromStr(myStr, 3) Then
                                mySavedPnts(pMapPoint.LineSn) = pMapPoint
                                plzManager.SavePointToXmlFile(pMapPoint)
                            End If
                        Case EnumACKResult.Fail '保存失败
                            MsgBox("保存失败" & infoName, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, GetDisplayTitle)
                        Case EnumACKResult.Exist '点已存在
                            MsgBox("点名已存在，在服务器保存失败！" & infoName, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, GetDisplayTitle)
                    End Select
                ' Sub-command _1 is the bulk point download and depends on order: Select_Start
                ' empties mySavedPnts, each Success row adds one point, and Select_End persists
                ' what was collected. Rows that arrive without a preceding start are merged into
                ' whatever is already held.
                Case EnumSubCmdType._1
                    Select Case myReply
                        Case EnumACKResult.Select_Start
                            mySavedPnts.Clear()

                        Case EnumACKResult.Select_End
                            Try
                                ' The values are copied into a new list so the worker thread
                                ' writes a fixed snapshot while later replies go on changing
                                ' mySavedPnts; the save is queued even when no rows arrived.
                                Dim myList As New List(Of MMapPoint)
                                For Each p As KeyValuePair(Of Integer, MMapPoint) In mySavedPnts
                                    myList.Add(p.Value)
                                Next
                                '在另一条线程内执行保存至xml文件
                                ThreadPool.QueueUserWorkItem(AddressOf SavePointToXmlFileInvoke, myList)


                                Debug.WriteLine("点信息下载完成...." & myRecStr)
                                ' isPointDownloadOk lets the follow-up cmdptsql request go out
                                ' only on the first completed download, since nothing here resets
                                ' the flag.
                                If Not isPointDownloadOk Then
                                    isPointDownloadOk = True
                                    SendMsgToComm(EnumCommCmd.cmdptsql, EnumSubCmdType._1, "")
                                End If

                            Catch ex As Exception
                                My.Application.Log.WriteException(ex, TraceEventType.Critical, "cmdptsqlok")
                            End Try
                        Case EnumACKResult.Success
                            Dim pMapPoint As New MMapPoint
                            ' Download rows are parsed from field 4, one field later than the save
                            ' and update replies, which parse from field 3. A repeated LineSn
                            ' replaces the earlier point, so the last row wins.
                            If pMapPoint.FromStr(myStr, 4) Then
                                If Not mySavedPnts.ContainsKey(pMapPoint.LineSn) Then
                                    mySavedPnts.Add(pMapPoint.LineSn, pMapPoint)
                                    Debug.WriteLine("正在下载点信息...." & myRecStr)
                                Else
                                    mySavedPnts(pMapPoint.LineSn) = pMapPoint
                                End If

                            End If
                    End Select
                ' Sub-command _5 confirms an update: the returned point is upserted, then the
                ' whole collection, not just the changed point, is copied and rewritten on the
                ' thread pool. If parsing fails, the existing set is still rewritten.
                Case EnumSubCmdType._5
                    Select Case myReply
                        Case EnumACKResult.Success

                            Dim myMMPoint As New MMapPoint
                            If myMMPoint.FromStr(myStr, 3) Then
                                If mySavedPnts.ContainsKey(myMMPoint.LineSn) Then
                                    mySavedPnts(myMMPoint.LineSn) = myMMPoint
                                Else
                                    mySavedPnts.Add(myMMPoint.LineSn, myMMPoint)
                                End If
                            End If
                            Dim myList As New List(Of MMapPoint)
                            For Each p As KeyValuePair(Of Integer, MMapPoint) In mySavedPnts
                                myList.Add(p.Value)
                            Next
                            ThreadPool.QueueUserWorkItem(AddressOf SavePointToXmlFileInvoke, myList)

                        Case EnumACKResult.Fail
                            MsgBox("点名称修改失败")
                    End Select
                ' Sub-command _6 confirms a deletion; only the local store entry named in field 3
                ' is removed through plzManager, and mySavedPnts is left as it is.
                Case EnumSubCmdType._6
                    Select Case myReply
                        Case EnumACKResult.Success '删除、保存成功
                            '本地删除点
                            FrmGisClientNew.SystemLogWrite("点删除成功" & infoName)
                            plzManager.Delete(infoName, EnumMapxObjectType.Point)
                        Case EnumACKResult.Fail
                            MsgBox("删除失败" & infoName, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, GetDisplayTitle)
                    End Select
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "cmdPt")
        End Try
    End Sub


#End Region

#Region "线的操作"

    ''' <summary>
    ''' 处理线的命令
    ''' </summary>
    ''' <param name="mystr"></param>
    ''' <param name="myrecStr"></param>
    ''' <remarks></remarks>
    Public Sub CmdLn(ByVal mystr() As String, ByVal myrecStr As String)

        Dim myret As Boolean
        Try

            ' Field parsing mirrors CmdPt: underscore-prefixed sub-command, result code, then
            ' name; any parse or index failure is logged under "cmdlN".
            Dim myCmd As EnumSubCmdType = CType([Enum].Parse(GetType(EnumSubCmdType), "_" & mystr(1)), EnumSubCmdType)
            Dim myReply As EnumACKResult = CType([Enum].Parse(GetType(EnumACKResult), mystr(2)), EnumACKResult)
            Dim infoName As String = mystr(3)

            Select Case myCmd

                ' A successful line save parses the line from field 3 with FromStrForTrans, keys
                ' it by sn and writes it to the XML store as a Line object.
                Case EnumSubCmdType._4
                    Select Case myReply
                        Case EnumACKResult.Success '保存成功
                            FrmGisClientNew.SystemLogWrite("线保存成功" & infoName)

                            Dim pMapLine As New MMLine
                            If pMapLine.FromStrForTrans(mystr, 3) Then
                                mySavedLns(pMapLine.sn) = pMapLine
                                plzManager.SaveLineToXmlFile(pMapLine, infoName, EnumMapxObjectType.Line)
                            End If
                        Case EnumACKResult.Fail
                            MsgBox("线保存失败" & infoName, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, GetDisplayTitle)
                        Case EnumACKResult.Exist
                            MsgBox("线名已存在，在服务器保存失败！" & infoName, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, GetDisplayTitle)
                    End Select
                Case EnumSubCmdType._1
                    Select Case myReply
                    '约定一个一个下发线的zips信息，下发完线的zips信息后，再下发线属性信息
                        Case EnumACKResult.Select_Start
                            mySavedLns.Clear()
                            Debug.WriteLine("线信息下载开始....")
                        Case EnumACKResult.Select_End
                            Try
                                ' Unlike the point download, the collected lines are passed to
                                ' SaveLineToXmlFileInvoke on this thread, and only when at least
                                ' one line arrived; an empty download writes nothing.
                                If mySavedLns.Count > 0 Then
                                    Dim mylist As New List(Of MMLine)
                                    For Each p As KeyValuePair(Of Integer, MMLine) In mySavedLns
                                        mylist.Add(p.Value)
                                    Next
                                    SaveLineToXmlFileInvoke(New Object() {mylist, EnumMapxObjectType.Line})
                                End If

                                Debug.WriteLine("线信息下载完成...." & myrecStr)
                                ' isRoadDownloadOk works like isPointDownloadOk: the follow-up
                                ' cmdlnsql request is sent only on the first completed download.
                                If Not isRoadDownloadOk Then
                                    isRoadDownloadOk = True
                                    SendMsgToComm(EnumCommCmd.cmdlnsql, EnumSubCmdType._1, "")
                                End If
                            Catch ex As Exception
                                My.Application.Log.WriteException(ex, TraceEventType.Critical, "cmdlnsqlok")
                            End Try
                        Case Else
                    End Select
                ' Sub-command _0 delivers one line's points as numbered zipped chunks:
                ' Select_Start gives the name and chunk count, each Success carries one chunk, and
                ' Select_End assembles, checks and unzips them. LnSaveList holds one ClassLn
                ' buffer for each name in progress.
                Case EnumSubCmdType._0
                    Select Case myReply
                        Case EnumACKResult.Select_Start
                            Dim name As String = mystr(3)
                            Dim total As Integer = CType(mystr(4), Integer)
                            Dim _ln As New ClassLn(name, total)
                            ' A repeated start for the same name drops any chunks already buffered
                            ' and begins a fresh buffer with the new total.
                            Dim index As Integer = GetLnIndex(name, LnSaveList)
                            If index = -1 Then
                                LnSaveList.Add(_ln)
                            Else
                                LnSaveList(index).SubLineList.Clear()
                                LnSaveList(index) = _ln
                            End If

                        Case EnumACKResult.Select_End
                            Dim name As String = mystr(3)
                            Dim total As Integer = CType(mystr(4), Integer)
                            Dim lnindex As Integer = 0
                            Try
                                lnindex = GetLnIndex(name, LnSaveList)
                                ' An end for a name with no buffer, or with a buffer that holds no
                                ' chunks, is ignored and nothing is requested again.
                                If lnindex = -1 Then
                                    Exit Sub
                                End If
                                If LnSaveList(lnindex).SubLineList.Count = 0 Then
                                    Exit Sub
                                End If
                                Debug.WriteLine("正在下载线ZIPS信息...." & myrecStr)
                                ' GetLnLost is given total minus one; a non-empty result is sent
                                ' back with cmdlnsqlz as "name,result", the partial buffer is
                                ' removed and no line is built for this end message.
                                Dim mystr1 As String = LnSaveList(lnindex).GetLnLost(total - 1)
                                If mystr1.Length > 0 Then ''发现少包，重新发送线
                                    SendMsgToComm("cmdlnsqlz", name & "," & mystr1)
                                    '先是将服务器端的clear
                                    lnindex = GetLnIndex(name, LnSaveList)
                                    ''再移除
                                    If lnindex >= 0 Then
                                        LnSaveList.RemoveAt(lnindex)
                                    End If
                                    Debug.WriteLine("少包...." & myrecStr & "  " & name & "," & mystr1)

                                    Exit Sub
                                End If

                                Dim content As String = ModuleZip.UnZip(LnSaveList(lnindex).GetLnStr, myret)
                                ' When UnZip sets myret, the whole line is requested again with
                                ' cmdlnsqlsn and the buffer is removed. Exit Try then jumps to the
                                ' cleanup after the Try, where the second lookup finds nothing and
                                ' the Sub exits.
                                If (myret = True) Then '不成功
                                    SendMsgToComm("cmdlnsqlsn", name)
                                    lnindex = GetLnIndex(name, LnSaveList)
                                    If lnindex >= 0 Then
                                        LnSaveList.RemoveAt(lnindex)
                                    End If
                                    My.Application.Log.WriteEntry(String.Format("下载{0}出错，重新下载{1}", name, Now()))

                                    Exit Try
                                End If

                                Dim pMapLine As New MMLine
                                ' The line's attributes come from field 5 onward of the end
                                ' message, while its points come from the unzipped content.
                                If pMapLine.FromStrForTrans(mystr, 5) Then
                                    ' The points are everything before the last "*": for content
                                    ' "1,2*3,4*" iend is 7 and Mid keeps "1,2*3,4". With no "*",
                                    ' iend is -1, Mid rejects the negative length, and the Catch
                                    ' below requests the line again.
                                    Dim iend As Integer = content.LastIndexOf("*")
                                    pMapLine.points = Mid(content, 1, iend)
                                    If mySavedLns.ContainsKey(pMapLine.sn) Then
                                        mySavedLns(pMapLine.sn) = pMapLine
                                    Else
                                        mySavedLns.Add(pMapLine.sn, pMapLine)
                                    End If
                                End If
                            Catch ex As Exception

                                ' Any exception inside this block requests the line again with
                                ' cmdlnsqls and drops its buffer, so the next start for that name
                                ' begins clean.
                                SendMsgToComm("cmdlnsqls", name)
                                lnindex = GetLnIndex(name, LnSaveList)
                                If lnindex >= 0 Then
                                    LnSaveList.RemoveAt(lnindex)
                                End If
                                My.Application.Log.WriteEntry(String.Format("下载{0}出错，重新下载{1}", name, Now()))

                                My.Application.Log.WriteException(ex, TraceEventType.Critical, "cmdlnsql")
                            End Try
                            ' On the success path the buffer is still present and is removed here,
                            ' so a completed name leaves no entry in LnSaveList.
                            lnindex = GetLnIndex(name, LnSaveList)
                            If lnindex < 0 Then
                                Exit Sub
                            End If
                            LnSaveList.RemoveAt(lnindex)
                        Case EnumACKResult.Success
                            Dim name As String = mystr(3)
                            Dim order As Integer = CType(mystr(4), Integer)
                            Dim zip As String = mystr(5)
                            ' Each chunk keeps its order number for later assembly. A chunk for a
                            ' name with no open buffer, meaning one that arrives before its
                            ' Select_Start, is dropped.
                            Dim sl As New SubLine(order, zip)
                            Dim index As Integer = GetLnIndex(name, LnSaveList)
                            If index = -1 Then
                                '收到新线的第一包
                            Else
                                LnSaveList(index).Add(sl)
                            End If
                        Case Else
                    End Select

                ' An update reply upserts the line by sn, then rewrites the full line set on the
                ' thread pool from a copied list. The object type goes in the same array because
                ' the worker takes a single state object.
                Case EnumSubCmdType._5
                    Select Case myReply
                        Case EnumACKResult.Success
                            Dim myMmLine As New MMLine
                            If myMmLine.FromStrForTrans(mystr, 3) Then
                                If mySavedLns.ContainsKey(myMmLine.sn) Then
                                    mySavedLns(myMmLine.sn) = myMmLine
                                Else
                                    mySavedLns.Add(myMmLine.sn, myMmLine)
                                End If
                            End If
                            Dim myList As New List(Of MMLine)
                            For Each p As KeyValuePair(Of Integer, MMLine) In mySavedLns
                                myList.Add(p.Value)
                            Next
                            ThreadPool.QueueUserWorkItem(AddressOf SaveLineToXmlFileInvoke, New Object() {myList, EnumMapxObjectType.Line})
                        Case EnumACKResult.Fail
                            MsgBox("更新线失败")
                    End Select
                ' Deletion removes only the local store entry with that name; mySavedLns keeps the
                ' line.
                Case EnumSubCmdType._6
                    Select Case myReply
                        Case EnumACKResult.Success '删除、保存成功
                            '本地删除线
                            FrmGisClientNew.SystemLogWrite("线删除成功" & infoName)
                            plzManager.Delete(infoName, EnumMapxObjectType.Line)
                        Case EnumACKResult.Fail
                            MsgBox("删除失败" & infoName, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, GetDisplayTitle)
                    End Select
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "cmdlN")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the first zone in mySavedZones whose infoName equals zoneName. It returns Nothing
    ''' when nothing matches or when the scan throws, and the exception is logged.
    ''' </summary>
    Public Function GetZoneByName(ByVal zoneName As String) As MMLine
        Try
            For Each item As KeyValuePair(Of Integer, MMLine) In mySavedZones
                If item.Value.infoName = zoneName Then
                    Return item.Value
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneByName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The parameter is compared against each point's PtName; the first match in mySavedPnts is
    ''' returned, otherwise Nothing.
    ''' </summary>
    Public Function GetPointByName(ByVal lineName As String) As MMapPoint
        Try
            For Each item As KeyValuePair(Of Integer, MMapPoint) In mySavedPnts
                If item.Value.PtName = lineName Then
                    Return item.Value
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPointByName")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Linear scan of mySavedLns by infoName: with duplicate names the first one enumerated wins,
    ''' and Nothing is returned when nothing matches or after a logged error.
    ''' </summary>
    Public Function GetLineByName(ByVal lineName As String) As MMLine
        Try
            For Each item As KeyValuePair(Of Integer, MMLine) In mySavedLns
                If item.Value.infoName = lineName Then
                    Return item.Value
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLineByName")
        End Try
        Return Nothing
    End Function

#End Region
End Class
