' Handles server replies about lines and zones for the main form, and queues outgoing command
' strings. CmdLn and CmdZone take a reply already split into fields: field 1 picks the
' sub-command, field 2 the ack result, and fields from 3 on carry the payload. A full line
' download runs as a sequence. Sub-command 1 opens it. Sub-command 0 replies then build each line
' from numbered chunks in LnSaveList, and each finished line is unzipped into mySavedLns. A
' closing sub-command 1 reply writes all lines to XML. The lookup functions scan mySavedLns,
' mySavedZones and mySavedPnts linearly. Every SendMsgToComm overload only appends to sendCmdSyn
' and enables TimerSendCmdSyn; none of them sends directly.
Imports System.Collections.Concurrent
Imports System.Threading
Imports System.Web
Imports WindowsControlLibrary
Imports CommonDll
Imports WeifenLuo.WinFormsUI.Docking
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports GMap.NET.WindowsForms

Partial Public Class FrmMain
    Inherits DockContent



    ''' <summary>
    ''' Field 1 gets an underscore prefix so "4" parses as EnumSubCmdType._4. An unknown name, a bad
    ''' ack text or fewer than four fields throws, and the outer Catch logs it under "cmdlN".
    ''' Unmatched sub-command and ack pairs do nothing.
    ''' </summary>
    Public Sub CmdLn(ByVal mystr() As String, ByVal myrecStr As String)
        Try
            Dim mySubCmdType As EnumSubCmdType
            Dim myAckResult As EnumACKResult
            Dim myRecMsg As String
            mySubCmdType = DirectCast([Enum].Parse(GetType(EnumSubCmdType),
                                                   "_" + mystr(1)), EnumSubCmdType)
            myAckResult = CType([Enum].Parse(GetType(EnumACKResult), mystr(2)), EnumACKResult)
            myRecMsg = mystr(3)
            Select Case mySubCmdType
                Case EnumSubCmdType._4
                    Select Case myAckResult
                        Case EnumACKResult.ok
                            _frmGisClientNew.SystemLogWrite("线保存成功" & myRecMsg)
                            Dim mmLine As New Mapx.MMLine
                            Dim myBl As Boolean
                            ' FromStrForTrans reads the line definition starting at field 3. The
                            ' line is written to the local XML store as an mmline only when
                            ' parsing succeeds.
                            myBl = mmLine.FromStrForTrans(mystr, 3)
                            If myBl Then plzManager.SaveLineToXmlFile(mmLine, "", WindowsControlLibrary.Mapx.EnumMapxObjectType.mmline)
                        Case EnumACKResult.err
                            MsgBox("线保存失败" & myRecMsg, MsgBoxStyle.Critical, appDisplayTitle)
                        Case EnumACKResult.Lnexist
                            MsgBox("线名已存在，在服务器保存失败！" & myRecMsg, MsgBoxStyle.Critical, appDisplayTitle)
                    End Select
                Case EnumSubCmdType._0
                    Select Case myAckResult
                        ' Starts collecting one line: field 3 is the line name and field 4 a count
                        ' passed to ClassLn. If an entry with that name already exists, its chunks
                        ' are cleared and the entry is replaced, so a repeated download never
                        ' mixes old chunks with new ones.
                        Case EnumACKResult.Lnplzok
                            Dim myLine As String = mystr(3)
                            Dim mypt As Integer = CInt(mystr(4))
                            Dim myNewLn As New ClassLn(myLine, mypt)
                            Dim mx As Integer = GetLnIndex(myLine, LnSaveList)
                            If mx = -1 Then
                                LnSaveList.Add(myNewLn)
                            Else
                                LnSaveList(mx).SubLineList.Clear()
                                LnSaveList(mx) = myNewLn
                            End If

                        ' Marks the end of one line's chunks, so the collected pieces are checked,
                        ' joined and decoded here.
                        Case EnumACKResult.Lnplzerr
                            Dim myLine As String = mystr(3)
                            Dim mypt As Integer = CInt(mystr(4))
                            Dim iIndex As Integer = 0
                            Try
                                iIndex = GetLnIndex(myLine, LnSaveList)
                                If iIndex = -1 Then Exit Sub
                                ' With no entry or no chunks the Sub returns before the removal
                                ' further down, so the LnSaveList entry, if any, is kept.
                                If LnSaveList(iIndex).SubLineList.Count = 0 Then Exit Sub
                                Debug.WriteLine("正在下载线ZIPS信息...." & myrecStr)
                                ' GetLnLost gets mypt - 1. When it returns text, that text is sent
                                ' with the line name as cmdlnsqlz, the partial entry is dropped
                                ' and decoding is skipped.
                                Dim myrecordStr As String = LnSaveList(iIndex).GetLnLost(mypt - 1)
                                If myrecordStr.Length > 0 Then
                                    SendMsgToComm(EnumCommCmd.cmdlnsqlz.ToString, myLine & "," & myrecordStr)
                                    iIndex = GetLnIndex(myLine, LnSaveList)
                                    If iIndex >= 0 Then LnSaveList.RemoveAt(iIndex)
                                    Debug.WriteLine("少包...." & myrecStr & "  " & myLine & "," & myrecordStr)
                                    Exit Sub
                                End If
                                Dim myOutMsg As String
                                Dim IsErr As Boolean
                                ' The joined chunk text from GetLnStr is unzipped. On failure the
                                ' whole line is requested again with cmdlnsqlsn and its entry is
                                ' discarded.
                                myOutMsg = CommonDll.ModuleZip.UnZip(LnSaveList(iIndex).GetLnStr, IsErr)
                                If IsErr Then
                                    SendMsgToComm(EnumCommCmd.cmdlnsqlsn.ToString, myLine)
                                    iIndex = GetLnIndex(myLine, LnSaveList)
                                    If iIndex >= 0 Then LnSaveList.RemoveAt(iIndex)
                                    ClassMyLog.WriteEntry($"下载{myLine}出错，重新下载{Now}")
                                Else
                                    Dim mmLine As New Mapx.MMLine
                                    ' Here the line header starts at field 5, because fields 3 and
                                    ' 4 hold the name and count. The points keep the unzipped text
                                    ' up to, but not including, the last "*". For example,
                                    ' "1/2/3*4/5/6*" has its last "*" at index 11, and Mid keeps
                                    ' the first 11 characters, "1/2/3*4/5/6". With no "*", the
                                    ' length is -1, Mid throws, and the Catch below handles it.
                                    If mmLine.FromStrForTrans(mystr, 5) Then
                                        Dim dingwei As Integer = myOutMsg.LastIndexOf("*")
                                        mmLine.points = Mid(myOutMsg, 1, dingwei)
                                        ' Upsert keyed by sn, so a line that arrives again
                                        ' overwrites the earlier copy.
                                        If mySavedLns.ContainsKey(mmLine.sn) Then
                                            mySavedLns(mmLine.sn) = mmLine
                                        Else
                                            mySavedLns.Add(mmLine.sn, mmLine)
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                SendMsgToComm(EnumCommCmd.cmdlnsqls.ToString, myLine)
                                iIndex = GetLnIndex(myLine, LnSaveList)
                                If iIndex >= 0 Then LnSaveList.RemoveAt(iIndex)
                                ClassMyLog.WriteEntry($"下载{myLine}出错，重新下载{Now}")
                                ClassMyLog.WriteException(ex, TraceEventType.Critical, EnumCommCmd.cmdlnsql.ToString)
                            End Try
                            ' Runs after success, unzip failure or a caught exception. The index
                            ' is looked up again because earlier branches may already have removed
                            ' the entry, and a negative index skips removal.
                            iIndex = GetLnIndex(myLine, LnSaveList)
                            If iIndex >= 0 Then LnSaveList.RemoveAt(iIndex)
                        ' A data chunk: field 4 is its number and field 5 its text. Chunks for a
                        ' line with no open ClassLn entry are silently discarded.
                        Case EnumACKResult.ok

                            Dim myLine As String = mystr(3)
                            Dim mypt As Integer = CInt(mystr(4))
                            Dim myrecordStr As String = mystr(5)

                            Dim mysubLine As New SubLine(mypt, myrecordStr)
                            Dim mx As Integer = GetLnIndex(myLine, LnSaveList)
                            If mx <> -1 Then
                                LnSaveList(mx).Add(mysubLine)
                            End If


                    End Select
                Case EnumSubCmdType._1
                    Select Case myAckResult
                        Case EnumACKResult.Lnplzok
                            ' Opens a full line download by emptying mySavedLns, so lines deleted
                            ' on the server do not survive locally.
                            mySavedLns.Clear()
                            Debug.WriteLine("线信息下载开始....")
                        ' Closes the full download. Every collected line is saved on the calling
                        ' thread, and nothing is written when the set is empty.
                        Case EnumACKResult.Lnplzerr
                            Try
                                If mySavedLns.Count > 0 Then
                                    Dim allMMLine As New List(Of Mapx.MMLine)
                                    For Each item As KeyValuePair(Of Integer, Mapx.MMLine) In mySavedLns
                                        allMMLine.Add(item.Value)
                                    Next
                                    SaveLineToXmlFileInvoke(New Object() {allMMLine, Mapx.EnumMapxObjectType.mmline})
                                End If
                                Debug.WriteLine("线信息下载完成...." & myrecStr)
                            Catch ex As Exception
                                ClassMyLog.WriteException(ex, TraceEventType.Critical, EnumCommCmd.cmdlnsqlok.ToString)
                            End Try
                        Case EnumACKResult.ok

                    End Select

                ' A single-line update is upserted into mySavedLns. The complete set is then
                ' rewritten, even when parsing failed and nothing changed.
                Case EnumSubCmdType._5
                    Select Case myAckResult
                        Case EnumACKResult.ok
                            Dim mmLine As New Mapx.MMLine
                            Dim myBl As Boolean
                            myBl = mmLine.FromStrForTrans(mystr, 3)
                            If myBl Then
                                If mySavedLns.ContainsKey(mmLine.sn) Then
                                    mySavedLns(mmLine.sn) = mmLine
                                Else
                                    mySavedLns.Add(mmLine.sn, mmLine)
                                End If
                            End If
                            ' A new list of the values is built, so the worker thread gets its own
                            ' list rather than enumerating the live dictionary.
                            Dim allMMLine As New List(Of Mapx.MMLine)
                            For Each item As KeyValuePair(Of Integer, Mapx.MMLine) In mySavedLns
                                allMMLine.Add(item.Value)
                            Next
                            ' The list and the object type travel as one Object array in the
                            ' work-item state.
                            ThreadPool.QueueUserWorkItem(New WaitCallback(
                                                                   AddressOf SaveLineToXmlFileInvoke), New Object() {allMMLine, Mapx.EnumMapxObjectType.mmline})
                        Case EnumACKResult.err
                            MsgBox("更新线失败")
                    End Select
                Case EnumSubCmdType._6
                    Select Case myAckResult
                        Case EnumACKResult.ok
                            _frmGisClientNew.SystemLogWrite("线删除成功" & myRecMsg)
                            ' Field 3 is passed to plzManager.Delete as the identifier of the line
                            ' to remove locally.
                            plzManager.Delete(myRecMsg, Mapx.EnumMapxObjectType.mmline)
                        Case EnumACKResult.err
                            MsgBox("删除失败" & myRecMsg, MsgBoxStyle.Critical, appDisplayTitle)
                    End Select
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "cmdlN")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first zone whose infoName equals zoneName, in dictionary enumeration order.
    ''' Returns Nothing when there is no match or when the scan throws.
    ''' </summary>
    Public Function GetZoneByName(ByVal zoneName As String) As WindowsControlLibrary.Mapx.MMLine

        Try

            For Each item As KeyValuePair(Of Integer, WindowsControlLibrary.Mapx.MMLine) In mySavedZones
                If item.Value.infoName = zoneName Then Return item.Value
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetZoneByName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Exact match on PtName against the argument; the first hit wins and Nothing means no match.
    ''' </summary>
    Public Function GetPointByName(ByVal lineName As String) As NetLibrary.Mapx.MMapPoint
        Try


            For Each item As KeyValuePair(Of Integer, NetLibrary.Mapx.MMapPoint) In mySavedPnts
                If item.Value.PtName = lineName Then Return item.Value
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPointByName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Case-insensitive substring search through ToLower, so an empty name matches every point. An
    ''' empty list means no match. Nothing is returned only when an exception occurs, such as a null
    ''' name or PtName.
    ''' </summary>
    Public Function GetPointListByName(ByVal lineName As String) As List(Of NetLibrary.Mapx.MMapPoint)
        Try
            lineName = lineName.ToLower
            Dim myValue As New List(Of NetLibrary.Mapx.MMapPoint)
            For Each item As KeyValuePair(Of Integer, NetLibrary.Mapx.MMapPoint) In mySavedPnts
                If item.Value.PtName.ToLower.Contains(lineName) Then myValue.Add(item.Value)
            Next
            Return myValue
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPointListByName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies every stored point into a new list; callers may change the list without touching
    ''' mySavedPnts.
    ''' </summary>
    Public Function GetPointslist() As List(Of NetLibrary.Mapx.MMapPoint)
        Try
            Dim myValue As New List(Of NetLibrary.Mapx.MMapPoint)
            For Each item As KeyValuePair(Of Integer, NetLibrary.Mapx.MMapPoint) In mySavedPnts
                myValue.Add(item.Value)
            Next
            Return myValue
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPointslist")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same linear scan as GetZoneByName, but over mySavedLns.
    ''' </summary>
    Public Function GetLineByName(ByVal lineName As String) As WindowsControlLibrary.Mapx.MMLine
        Try

            For Each item As KeyValuePair(Of Integer, WindowsControlLibrary.Mapx.MMLine) In mySavedLns
                If item.Value.infoName = lineName Then Return item.Value
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLineByName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Parses the header exactly as CmdLn does. Zones arrive one per ok reply, with no chunking or
    ''' zip, and each reply is stored straight into mySavedZones.
    ''' </summary>
    Public Sub CmdZone(ByVal mystr() As String, ByVal myrecStr As String)
        Try
            Dim mySubCmdType As EnumSubCmdType
            Dim myAckResult As EnumACKResult
            Dim myRecMsg As String
            mySubCmdType = DirectCast([Enum].Parse(GetType(EnumSubCmdType),
                                                   "_" + mystr(1)), EnumSubCmdType)
            myAckResult = CType([Enum].Parse(GetType(EnumACKResult), mystr(2)), EnumACKResult)
            myRecMsg = mystr(3)
            Select Case mySubCmdType
                Case EnumSubCmdType._4
                    Select Case myAckResult
                        Case EnumACKResult.ok
                            _frmGisClientNew.SystemLogWrite("区域保存成功" & myRecMsg)
                            Dim mmLine As New Mapx.MMLine
                            Dim myBl As Boolean
                            myBl = mmLine.FromStrForTrans(mystr, 3)
                            If myBl Then plzManager.SaveLineToXmlFile(mmLine, "", WindowsControlLibrary.Mapx.EnumMapxObjectType.mmzone)
                        Case EnumACKResult.err
                            MsgBox("区域保存失败" & myRecMsg, MsgBoxStyle.Critical, appDisplayTitle)
                        Case EnumACKResult.Lnexist
                            MsgBox("区域已存在，在服务器保存失败！" & myRecMsg, MsgBoxStyle.Critical, appDisplayTitle)
                    End Select
                Case EnumSubCmdType._1
                    Select Case myAckResult
                        Case EnumACKResult.Lnplzok
                            mySavedZones.Clear()
                            Debug.WriteLine("下载区域信息开始....")
                        ' Ends a zone download. The save is queued to the thread pool, and
                        ' cmdvmassql is then sent with an empty payload, so the next request goes
                        ' out without waiting for the save.
                        Case EnumACKResult.Lnplzerr
                            Try
                                Dim allMMLine As New List(Of Mapx.MMLine)
                                For Each item As KeyValuePair(Of Integer, Mapx.MMLine) In mySavedZones
                                    allMMLine.Add(item.Value)
                                Next
                                ThreadPool.QueueUserWorkItem(New WaitCallback(
                                                                   AddressOf SaveZoneToXmlFileInvoke), New Object() {allMMLine, Mapx.EnumMapxObjectType.mmzone})
                                Debug.WriteLine("下载完成区域信息...." & myrecStr)
                                SendMsgToComm(EnumCommCmd.cmdvmassql.ToString, "")
                            Catch ex As Exception
                                ClassMyLog.WriteException(ex, TraceEventType.Critical, EnumCommCmd.cmdzonesqlok.ToString)
                            End Try
                        Case EnumACKResult.ok

                            ' Each downloaded zone is parsed from field 3, and its points text is
                            ' expanded into point objects.
                            Dim mmLine As New Mapx.MMLine
                            Dim myBl As Boolean
                            myBl = mmLine.FromStrForTrans(mystr, 3)
                            If myBl Then
                                Dim jizhunStr As String = mmLine.points
                                ' Items are split on "*" and then on "/". Only three-part items
                                ' become points, using parts 0 and 2 and ignoring part 1. The
                                ' first item without exactly three parts ends the loop. For
                                ' example, "10/0/20*30/0/40*" yields (10,20) and (30,40), and the
                                ' trailing empty item stops the loop. A non-numeric part makes
                                ' CSng throw, which the outer Catch logs.
                                For Each item As String In jizhunStr.Split("*"c)
                                    Dim myPointStr As String = item
                                    Dim myArr() As String = myPointStr.Split("/"c)
                                    If myArr.Length = 3 Then

                                        mmLine.AddPt(New NetLibrary.Mapx.MMapPoint(CSng(myArr(0)), CSng(myArr(2))))
                                    Else
                                        Exit For
                                    End If
                                Next

                                ' Upsert by sn, so a zone sent twice keeps only its latest
                                ' version.
                                If mySavedZones.ContainsKey(mmLine.sn) = False Then
                                    mySavedZones.Add(mmLine.sn, mmLine)
                                    Debug.WriteLine("正在下载区域信息...." & myrecStr)

                                Else
                                    mySavedZones(mmLine.sn) = mmLine
                                End If
                            End If
                    End Select
                ' Same single-item update as for lines: upsert the zone, then rewrite the whole
                ' zone set on a pool thread.
                Case EnumSubCmdType._5
                    Select Case myAckResult
                        Case EnumACKResult.ok
                            Dim mmLine As New Mapx.MMLine
                            Dim myBl As Boolean
                            myBl = mmLine.FromStrForTrans(mystr, 3)
                            If myBl Then
                                If mySavedZones.ContainsKey(mmLine.sn) Then
                                    mySavedZones(mmLine.sn) = mmLine
                                Else
                                    mySavedZones.Add(mmLine.sn, mmLine)
                                End If
                            End If
                            Dim allMMLine As New List(Of Mapx.MMLine)
                            For Each item As KeyValuePair(Of Integer, Mapx.MMLine) In mySavedZones
                                allMMLine.Add(item.Value)
                            Next
                            ThreadPool.QueueUserWorkItem(New WaitCallback(
                                                                   AddressOf SaveZoneToXmlFileInvoke), New Object() {allMMLine, Mapx.EnumMapxObjectType.mmzone})
                        Case EnumACKResult.err
                            MsgBox("更新区域失败")
                    End Select
                Case EnumSubCmdType._6
                    Select Case myAckResult
                        Case EnumACKResult.ok
                            _frmGisClientNew.SystemLogWrite("区域删除成功" & myRecMsg)
                            plzManager.Delete(myRecMsg, Mapx.EnumMapxObjectType.mmzone)
                            ' Unlike line deletion, a zone deletion also shows a confirmation box
                            ' after the local delete.
                            MsgBox("区域删除成功" & myRecMsg)
                        Case EnumACKResult.err
                            MsgBox("区域删除失败" & myRecMsg, MsgBoxStyle.Critical, appDisplayTitle)
                    End Select
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdZone")
        End Try
    End Sub

    ''' <summary>
    ''' Exposes TrAckInfo typed as Object, so callers must cast it.
    ''' </summary>
    Public ReadOnly Property GetTrAckInfo() As Object
        Get
            Return TrAckInfo
        End Get
    End Property
    ''' <summary>
    ''' Empties TrAckInfo without touching trAckFlagIn or trackInfoOk.
    ''' </summary>
    Public Sub InitTrAckInfo()
        TrAckInfo.Clear()
    End Sub
    ''' <summary>
    ''' 获取发送的execute中的ackflags，用于跟踪返回命令。
    ''' </summary>
    ''' <param name="trAck"></param>
    Public Sub GetTrAckFlag(trAck As String)
        ' Stores the ack flag to match later replies against. It also resets trackInfoOk and
        ' clears TrAckInfo, so results from an earlier command cannot be mistaken for this one.
        trAckFlagIn = trAck
        trackInfoOk = False
        TrAckInfo.Clear()
    End Sub

    ''' <summary>
    ''' 发送信息至上位机
    ''' </summary>
    ''' <param name="sendCmd">命令号</param>
    ''' <param name="subCmd">命令中的子命令</param>
    ''' <param name="additional">附加信息，如车号等</param>
    Public Sub SendMsgToComm(ByVal sendCmd As EnumCommCmd, ByVal subCmd As EnumSubCmdType, ByVal additional As String)
        ' GetSendUpCmdStr builds the whole command from the enums, the center serial and the extra
        ' text. Failures are logged rather than shown.
        Try
            Dim myStr As String = GetSendUpCmdStr(sendCmd, subCmd, UserInfo.CenterSN, additional)
            sendCmdSyn.Add(myStr)
            TimerSendCmdSyn.Enabled = True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical,
                                      "SendMsgToComm")
        End Try

    End Sub

    ''' <summary>
    ''' The string is queued exactly as given, so the caller must supply the complete command,
    ''' including any separators and terminator.
    ''' </summary>
    Public Sub SendMsgToComm(ByVal sendCmd As String)
        Try
            sendCmdSyn.Add(sendCmd)
            TimerSendCmdSyn.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message + "SENDMSGTOCOMM1", MsgBoxStyle.Critical, appDisplayTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Builds "command,CenterSN,payload;". For example, command "cmdlnsqls", payload "L1" and a
    ''' CenterSN of 7 give "cmdlnsqls,7,L1;". An empty payload still leaves the comma before the
    ''' semicolon.
    ''' </summary>
    Public Sub SendMsgToComm(ByVal sendCmd As String, ByVal sendStr As String)
        Try
            Dim myStr As String = sendCmd & "," & UserInfo.CenterSN & "," & sendStr & ";"
            sendCmdSyn.Add(myStr)
            TimerSendCmdSyn.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message + "SENDMSGTOCOMM1", MsgBoxStyle.Critical, appDisplayTitle)
        End Try

    End Sub
    ''' <summary>
    ''' Fields are joined in the fixed order command, center, terminal id, param1, param2, camera,
    ''' and the string ends with ";". The integers are turned into text by concatenation.
    ''' </summary>
    Public Sub SendMsgToComm(ByVal sendCmd As String, ByVal myTid As String, ByVal param1 As String, ByVal param2 As Integer, ByVal camera As Integer)
        Try
            Dim myStr As String = sendCmd & "," & UserInfo.CenterSN & "," & myTid & "," & param1 & "," & param2 & "," & camera & ";"
            sendCmdSyn.Add(myStr)
            TimerSendCmdSyn.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message + "SENDMSGTOCOMM2", MsgBoxStyle.Critical, appDisplayTitle)
        End Try


    End Sub


End Class
