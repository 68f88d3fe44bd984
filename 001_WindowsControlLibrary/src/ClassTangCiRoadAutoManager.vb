' Tracks vehicle trips from position messages. Each terminal's position is tested against
' departure and destination polygons, and a list of trip records for that terminal moves through a
' fixed status sequence, raising an event when a zone is entered or left. InitZone must fill the
' zone lists before BatchSendMsg can match anything, and ReInitZone keeps those lists in step with
' changes to single zones in the database. ClassTangCiRoadAuto holds one trip's status, its two
' zones and the message captured at each transition. The manager keeps these lists in a hash keyed
' by terminal ID and drops a trip once it leaves its destination zone.
Imports CommonDll
Imports NetLibrary.Mapx
Imports WindowsControlLibrary.Mapx

<Serializable()>
Public Class ClassTangCiRoadAuto
    ''' <summary>
    ''' Each new instance gets a fresh GUID string, and RemoveTangCiAutoFromList matches on it to
    ''' find this exact trip in a terminal's list.
    ''' </summary>
    Private idValue As String = Guid.NewGuid.ToString
    ''' <summary>
    ''' Decides which case of BatchSendMsg handles this trip on the next message.
    ''' </summary>
    Private runStatusValue As EnumRunningRoadStatus
    ''' <summary>
    ''' The four messages are the position messages that caused each transition: entering and
    ''' leaving the departure zone, and entering and leaving the destination zone. They start as new
    ''' empty objects, but the manager sets the side it does not use to Nothing when it creates a
    ''' trip.
    ''' </summary>
    Private inDepartSmValue As New ClassSendMsg
    Private outDepartSmValue As New ClassSendMsg
    Private inDstSmValue As New ClassSendMsg
    Private outDstSmValue As New ClassSendMsg
    ''' <summary>
    ''' The polygons this trip is tested against. A trip opened from a destination match has
    ''' departMml set to Nothing. A trip opened from a departure match has dstMml as Nothing until
    ''' the 在途 step stores the zone it reached.
    ''' </summary>
    Private departMmlValue As New MMLine
    Private dstMmlValue As New MMLine

    Public Property id As String
        Get
            Return idValue
        End Get
        Set(value As String)
            idValue = value
        End Set
    End Property
    Public Property runStatus As EnumRunningRoadStatus
        Get
            Return runStatusValue
        End Get
        Set(value As EnumRunningRoadStatus)
            runStatusValue = value
        End Set
    End Property
    Public Property inDepartSm As ClassSendMsg
        Get
            Return inDepartSmValue
        End Get
        Set(value As ClassSendMsg)
            inDepartSmValue = value
        End Set
    End Property
    Public Property outDepartSm As ClassSendMsg
        Get
            Return outDepartSmValue
        End Get
        Set(value As ClassSendMsg)
            outDepartSmValue = value
        End Set
    End Property
    Public Property inDstSm As ClassSendMsg
        Get
            Return inDstSmValue
        End Get
        Set(value As ClassSendMsg)
            inDstSmValue = value
        End Set
    End Property
    Public Property outDstSm As ClassSendMsg
        Get
            Return outDstSmValue
        End Get
        Set(value As ClassSendMsg)
            outDstSmValue = value
        End Set
    End Property
    Public Property departMml As MMLine
        Get
            Return departMmlValue
        End Get
        Set(value As MMLine)
            departMmlValue = value
        End Set
    End Property
    Public Property dstMml As MMLine
        Get
            Return dstMmlValue
        End Get
        Set(value As MMLine)
            dstMmlValue = value
        End Set
    End Property
End Class
Public Class ClassTangCiRoadAutoManager

    Private mmlManager As New ClassMMLManager
    Private departMmlList As New List(Of MMLine)
    Private dstMmlList As New List(Of MMLine)
    ''' <summary>
    ''' Maps terminal ID to that terminal's open trips. A missing or empty list sends the terminal's
    ''' next message down the trip-creation path in BatchSendMsg.
    ''' </summary>
    Private runningHash As New ClassHashtableHelper(Of List(Of ClassTangCiRoadAuto))
    Public Event OutDepartZoneEvent(sender As Object, ca As ClassTangCiRoadAuto, sm As ClassSendMsg)
    Public Event InDepartZoneEvent(sender As Object, ca As ClassTangCiRoadAuto, sm As ClassSendMsg)
    Public Event OutDstZoneEvent(sender As Object, ca As ClassTangCiRoadAuto, sm As ClassSendMsg)
    ''' <summary>
    ''' The isArriveIn flag is True when an en-route trip reaches a destination and False when a
    ''' trip is opened directly inside a destination.
    ''' </summary>
    Public Event InDstZoneEvent(sender As Object, ca As ClassTangCiRoadAuto, sm As ClassSendMsg, isArriveIn As Boolean)
    ''' <summary>
    ''' Drops every open trip for the terminal, so its next message starts again through the
    ''' creation path.
    ''' </summary>
    Public Sub RemoveDepartHash(tid As String)
        runningHash.Remove(tid)
    End Sub
    ''' <summary>
    ''' Processes one position message for its terminal. Each cached trip advances at most one
    ''' status per message. For example, message 1 outside the departure zone sets 离开出发区域, message 2
    ''' sets 在途 whatever its position, and only message 3 onward is tested against destination
    ''' zones.
    ''' </summary>
    Public Sub BatchSendMsg(sm As ClassSendMsg)
        Try
            Dim taclList = runningHash.GetValue(sm.MyTerminalID)
            If taclList IsNot Nothing AndAlso taclList.Count > 0 Then
                '如果缓存的有数据，先依次匹配在缓存的数据
                For i = 0 To taclList.Count - 1
                    Dim tacl = taclList(i)

                    ' The case is chosen by the trip's current status. Any status without a case
                    ' here leaves the trip unchanged for this message.
                    Select Case tacl.runStatus
                        Case EnumRunningRoadStatus.未知
                            Try
                                ' Longitude becomes X and latitude becomes Y, both narrowed to
                                ' Single. A conversion or test failure is caught by this case's
                                ' Try and logged, so the loop goes on to the next trip.
                                If tacl.departMml.IsPointInPolyGon(New MMapPoint(Convert.ToSingle(sm.MyRecLongtitude), Convert.ToSingle(sm.MyRecLatitude))) Then
                                    tacl.inDepartSm = sm
                                    tacl.runStatus = EnumRunningRoadStatus.未出发
                                    taclList.Item(i) = tacl
                                    runningHash.Update(sm.MyTerminalID, taclList)
                                    RaiseEvent InDepartZoneEvent(Me, tacl, sm)
                                End If
                            Catch ex As Exception
                                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiRoadAutoManager_ BatchSendMsg6" & ex.StackTrace)
                            End Try
                        ' A trip in 离开到达区域 goes back to 未出发 when the point is again inside its
                        ' departure zone, the same rule as 未知.
                        Case EnumRunningRoadStatus.离开到达区域
                            Try
                                If tacl.departMml.IsPointInPolyGon(New MMapPoint(Convert.ToSingle(sm.MyRecLongtitude), Convert.ToSingle(sm.MyRecLatitude))) Then
                                    tacl.inDepartSm = sm
                                    tacl.runStatus = EnumRunningRoadStatus.未出发
                                    taclList.Item(i) = tacl
                                    runningHash.Update(sm.MyTerminalID, taclList)
                                    RaiseEvent InDepartZoneEvent(Me, tacl, sm)
                                End If
                            Catch ex As Exception
                                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiRoadAutoManager_ BatchSendMsg6" & ex.StackTrace)
                            End Try
                        Case EnumRunningRoadStatus.未出发
                            Try
                                ' Only leaving the departure zone counts, so repeated messages
                                ' from inside it change nothing.
                                If tacl.departMml.IsPointInPolyGon(New MMapPoint(Convert.ToSingle(sm.MyRecLongtitude), Convert.ToSingle(sm.MyRecLatitude))) = False Then
                                    tacl.outDepartSm = sm
                                    tacl.runStatus = EnumRunningRoadStatus.离开出发区域
                                    taclList.Item(i) = tacl
                                    runningHash.Update(sm.MyTerminalID, taclList)
                                    RaiseEvent OutDepartZoneEvent(Me, tacl, sm)
                                End If
                            Catch ex As Exception
                                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiRoadAutoManager_ BatchSendMsg6" & ex.StackTrace)
                            End Try
                        Case EnumRunningRoadStatus.离开出发区域
                            Try
                                ' Advances without any position test or event, one message after
                                ' the trip left its departure zone.
                                tacl.runStatus = EnumRunningRoadStatus.在途
                                taclList.Item(i) = tacl
                                runningHash.Update(sm.MyTerminalID, taclList)
                            Catch ex As Exception
                                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiRoadAutoManager_ BatchSendMsg5" & ex.StackTrace)
                            End Try
                        Case EnumRunningRoadStatus.在途
                            Try
                                ' Every destination zone is tested. If the point lies in two
                                ' overlapping zones, each match raises InDstZoneEvent and the
                                ' later zone in dstMmlList ends up stored as dstMml.
                                For Each mml In dstMmlList
                                    If mml.IsPointInPolyGon(New MMapPoint(Convert.ToSingle(sm.MyRecLongtitude), Convert.ToSingle(sm.MyRecLatitude))) Then
                                        tacl.inDstSm = sm
                                        tacl.dstMml = mml
                                        tacl.runStatus = EnumRunningRoadStatus.已到达
                                        taclList.Item(i) = tacl
                                        runningHash.Update(sm.MyTerminalID, taclList)
                                        RaiseEvent InDstZoneEvent(Me, tacl, sm, True)
                                    End If
                                Next
                            Catch ex As Exception
                                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiRoadAutoManager_ BatchSendMsg4" & ex.StackTrace)
                            End Try
                        Case EnumRunningRoadStatus.已到达
                            Try
                                ' Tested against the single zone stored on arrival, not the whole
                                ' destination list.
                                If tacl.dstMml.IsPointInPolyGon(New MMapPoint(Convert.ToSingle(sm.MyRecLongtitude), Convert.ToSingle(sm.MyRecLatitude))) = False Then
                                    tacl.runStatus = EnumRunningRoadStatus.离开到达区域
                                    tacl.outDstSm = sm
                                    taclList.Item(i) = tacl
                                    runningHash.Update(sm.MyTerminalID, taclList)
                                    RaiseEvent OutDstZoneEvent(Me, tacl, sm)
                                    '清除这个任务
                                    Dim idx = RemoveTangCiAutoFromList(tacl, taclList)
                                    ' The trip is found by id after the exit event has fired, so
                                    ' listeners see the final record before it leaves the cache.
                                    ' Once the list is empty, the terminal's next message goes
                                    ' through the creation path again.
                                    If idx <> -1 Then
                                        taclList.RemoveAt(idx)
                                    End If
                                End If
                            Catch ex As Exception
                                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiRoadAutoManager_ BatchSendMsg3" & ex.StackTrace)
                            End Try
                    End Select
                Next
            Else
                '如果缓存中没有数据，那么就先用起始地匹配 创建一个新的趟次
                Dim tcaList As New List(Of ClassTangCiRoadAuto)
                ' If no zone matches here, nothing is stored for the terminal, and its next
                ' message takes this path again.
                Try
                    ' This path runs only when the terminal has no cached trips or an empty
                    ' list. A point inside both a departure zone and a destination zone goes
                    ' through both loops, and every matching zone adds its trip to one shared
                    ' list stored under the terminal ID.
                    For Each mml In departMmlList
                        If mml.IsPointInPolyGon(New MMapPoint(Convert.ToSingle(sm.MyRecLongtitude), Convert.ToSingle(sm.MyRecLatitude))) Then
                            Dim tacl As New ClassTangCiRoadAuto
                            tacl.inDepartSm = sm
                            tacl.departMml = mml
                            tacl.runStatus = EnumRunningRoadStatus.未出发
                            ' A new departure trip carries no destination data. The 在途 step fills
                            ' dstMml and inDstSm later.
                            tacl.dstMml = Nothing
                            tacl.inDstSm = Nothing
                            tacl.outDstSm = Nothing
                            tcaList.Add(tacl)
                            ' The first match creates the hash entry with Add, and later matches
                            ' in either loop replace it with Update.
                            If tcaList.Count = 1 Then
                                runningHash.Add(sm.MyTerminalID, tcaList, 0)
                            Else
                                runningHash.Update(sm.MyTerminalID, tcaList)
                            End If
                            RaiseEvent InDepartZoneEvent(Me, tacl, sm)
                        End If
                    Next
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiRoadAutoManager_ BatchSendMsg2" & ex.StackTrace)
                End Try
                '再用目的地匹配，创建一个新的趟次
                Try
                    For Each mml In dstMmlList
                        If mml.IsPointInPolyGon(New MMapPoint(Convert.ToSingle(sm.MyRecLongtitude), Convert.ToSingle(sm.MyRecLatitude))) Then
                            Dim tacl As New ClassTangCiRoadAuto
                            tacl.dstMml = mml
                            tacl.inDstSm = sm
                            ' A trip first seen inside a destination starts at 已到达 with no
                            ' departure data, so its only remaining transition is leaving that
                            ' zone.
                            tacl.runStatus = EnumRunningRoadStatus.已到达
                            tacl.departMml = Nothing
                            tacl.inDepartSm = Nothing
                            tacl.outDepartSm = Nothing
                            tcaList.Add(tacl)
                            If tcaList.Count = 1 Then
                                runningHash.Add(sm.MyTerminalID, tcaList, 0)
                            Else
                                runningHash.Update(sm.MyTerminalID, tcaList)
                            End If
                            RaiseEvent InDstZoneEvent(Me, tacl, sm, False)
                        End If
                    Next
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiRoadAutoManager_ BatchSendMsg1" & ex.StackTrace)
                End Try
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiRoadAutoManager_ BatchSendMsg" & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Linear search by id rather than by reference. It returns the index of the first match, or -1
    ''' if there is none.
    ''' </summary>
    Private Function RemoveTangCiAutoFromList(tca As ClassTangCiRoadAuto, tcaList As List(Of ClassTangCiRoadAuto)) As Integer
        Dim i = 0
        For Each tcaa In tcaList
            If tcaa.id = tca.id Then
                Return i
            End If
            i += 1
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Loads every region zone in one query and splits the results by zoneType. Regions of any
    ''' other zone type go into neither list. If the query returns Nothing, the current lists stay
    ''' as they were, and failures are logged without being rethrown. Cached trips keep the zone
    ''' objects already stored on them, so a reload does not alter trips in progress.
    ''' </summary>
    Public Sub InitZone(centersn As Integer, dbStr As String)
        Try
            Dim mmlist = mmlManager.GetListBy(-1, dbStr, EnumMapxObjectType.Region, EnumZoneType.所有, -1, False, Nothing)
            If mmlist Is Nothing Then
                Exit Sub
            End If
            departMmlList.Clear()
            dstMmlList.Clear()
            departMmlList = (From mml In mmlist Where mml.zoneType = EnumZoneType.出发区域).ToList
            dstMmlList = (From mml In mmlist Where mml.zoneType = EnumZoneType.到达区域).ToList
            ClassMyLog.WriteEntry($"初始化自动趟次统计的区域完成，起始地:{departMmlList.Count}个，目的地：{dstMmlList.Count}个")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiRoadAutoManager_ InitZone")
        End Try
    End Sub
    ''' <summary>
    ''' Applies one database change, identified by zone sn, to the in-memory lists. Non-region
    ''' objects are ignored. The zone is looked up first because its zoneType picks the list to
    ''' change, so if the lookup returns Nothing nothing changes, deletions included.
    ''' </summary>
    Public Sub ReInitZone(sn As Integer, changeType As EnumDatabaseOprState, ptType As EnumMapxObjectType, dbStr As String)
        Try
            If ptType <> EnumMapxObjectType.Region Then Exit Sub
            Dim mml = mmlManager.GetClassByZoneSn(dbStr, sn)
            If mml Is Nothing Then Exit Sub
            Select Case changeType
                Case EnumDatabaseOprState.删除
                    Select Case mml.zoneType
                        Case EnumZoneType.出发区域
                            Dim idx = GetMMLIndex(departMmlList, sn)
                            If idx = -1 Then Exit Sub
                            departMmlList.RemoveAt(idx)
                        Case EnumZoneType.到达区域
                            Dim idx = GetMMLIndex(dstMmlList, sn)
                            If idx = -1 Then Exit Sub
                            dstMmlList.RemoveAt(idx)
                    End Select
                ' Add and modify share one path. Any entry with the same sn is removed and the
                ' fetched zone is appended, so the sn appears once in that list and a modified
                ' zone moves to the end.
                Case EnumDatabaseOprState.新增, EnumDatabaseOprState.修改
                    Select Case mml.zoneType
                        Case EnumZoneType.出发区域
                            Dim idx = GetMMLIndex(departMmlList, sn)
                            If idx <> -1 Then
                                departMmlList.RemoveAt(idx)
                            End If
                            departMmlList.Add(mml)
                        Case EnumZoneType.到达区域
                            Dim idx = GetMMLIndex(dstMmlList, sn)
                            If idx <> -1 Then
                                dstMmlList.RemoveAt(idx)
                            End If
                            dstMmlList.Add(mml)
                    End Select
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiRoadAutoManager_ ReInitZone")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the position of the first zone whose sn matches, or -1. ReInitZone uses it before
    ''' calling RemoveAt.
    ''' </summary>
    Public Function GetMMLIndex(mmlList As List(Of MMLine), sn As Integer) As Integer
        Dim i = 0
        For Each mml In mmlList
            If mml.sn = sn Then Return i
            i += 1
        Next
        Return -1
    End Function
End Class
