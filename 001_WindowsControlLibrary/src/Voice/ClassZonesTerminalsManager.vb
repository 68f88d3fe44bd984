' Tracks which terminals are inside which polygon zones and applies PinChe enter and exit requests
' against that membership. InitZones loads the zone polygons, BatchZoneJudge updates zoneTerminals
' for each position message, and IsTerminalInZones reads it back as a zone index or -1.
' BatchPinCheRequest and BatchPinCheCount use that index to decide what to pass to the owned
' ClassTaxiPinCheManager, whose tables are restored and saved through ReadPinCheHash and
' SavePinCheHash. Until InitZones loads zones, zonesList is empty and no terminal is placed in any
' zone.
Imports WindowsControlLibrary.Mapx
Imports CommonDll
Namespace Voice
Public Class ClassZonesTerminalsManager
    Dim zoneManager As New ClassMMLManager
    Dim zonesList As New List(Of MMLine)
    '用于存储该区域内的车辆，键是zone的index，值是list terminalid
    Dim zoneTerminals As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private pinCheManager As New ClassTaxiPinCheManager

    Public Sub ReadPinCheHash()
        Me.pinCheManager.ReadHash()
    End Sub
    Public Sub SavePinCheHash()
        Me.pinCheManager.SaveHash()
    End Sub
    Public Sub InitZones(ByVal dbStr As String, ByVal companyId As String)
        Try
            ' A Nothing result keeps the previously loaded zones, so a failed reload does not
            ' clear them; the log reports the count actually in use.
            Dim result As List(Of MMLine) = Me.zoneManager.CmdGetZoneListOldByCompanyid(dbStr, companyId)
            If result IsNot Nothing Then
                Me.zonesList = result
            End If
            ClassMyLog.WriteEntry(String.Format("2初始化区域{0}，数目为:{1}", companyId, Me.zonesList.Count))
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiZonesManager_InitZones")
        End Try
    End Sub
    Public Sub InitZones(ByVal sqlCon As IDbConnection, ByVal centersn As Integer)
        Try
            ' Loads only region objects of the 事件判定区域 zone type for this centersn; the remaining
            ' arguments are fixed values passed to GetListBy.
            Dim result As List(Of MMLine) = Me.zoneManager.GetListBy(centersn, sqlCon, EnumMapxObjectType.Region, EnumZoneType.事件判定区域, -1, False, Nothing)
            If result IsNot Nothing Then
                Me.zonesList = result
            End If
            ClassMyLog.WriteEntry(String.Format("1初始化区域{0}，数目为:{1}", centersn, Me.zonesList.Count))
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiZonesManager_InitZones1")
        End Try
    End Sub

    Public Sub BatchPinCheCount(ByVal tid As String, ByVal personCount As Integer, ByVal lng As Decimal, ByVal lat As Decimal)
        ' Outside every zone this passes -1, which makes UpdatePersonCount skip unknown terminals
        ' but still update an existing record.
        Dim zoneIndex As Integer = Me.IsTerminalInZones(tid)
        Me.pinCheManager.UpdatePersonCount(tid, personCount, lng, lat, zoneIndex)
    End Sub
    Public Function BatchPinCheRequest(ByVal tid As String, ByVal pinCheCmd As EnumTaxiPinCheRequestCmd, ByVal lng As Decimal, ByVal lat As Decimal, ByVal sb As Text.StringBuilder) As EnumTaxiCallAckResult
        Try
            Dim zoneIndex As Integer = Me.IsTerminalInZones(tid)
            '终端进入拼车模式
            Select Case pinCheCmd
                ' Entering requires current zone membership; the new record starts with
                ' personCount 0 from the constructor.
                Case EnumTaxiPinCheRequestCmd.进入拼车模式
                    If zoneIndex = -1 Then
                        sb.AppendLine("终端不在任意区域内，失败")
                        Return EnumTaxiCallAckResult.失败_终端不在任意区域内
                    Else
                        Dim tpc As New ClassTaxiPinChe
                        tpc.terminalID = tid
                        tpc.beginTime = Now
                        tpc.lat = lat
                        tpc.lng = lng
                        tpc.zoneIndex = zoneIndex
                        Me.pinCheManager.Add(tpc)
                        sb.AppendLine(String.Format("终端在zoneIndex:{0}内，成功", zoneIndex))
                        Return EnumTaxiCallAckResult.已应答_成功确认
                    End If
                Case EnumTaxiPinCheRequestCmd.退出拼车模式
                    ' Exit is refused only when the terminal is still in the zone of its stored
                    ' record and that record has personCount above 0. For example, a terminal in
                    ' zone 2 whose record says zone 2 with 1 person gets 未知_失败, while the same
                    ' record seen from zone 5 is removed and acknowledged.
                    If zoneIndex = -1 Then '当前为任意区域
                        '可以退
                        Me.pinCheManager.Remove(tid)
                        sb.AppendLine(String.Format("没有在任意区域内，可以退出"))
                        Return EnumTaxiCallAckResult.已应答_成功确认
                    Else
                        Dim tpcinDb As ClassTaxiPinChe = Me.pinCheManager.IsContains(tid)
                        If tpcinDb Is Nothing Then '都未拼车
                            Me.pinCheManager.Remove(tid)
                            sb.AppendLine("原来未拼过车，可以退出")
                            Return EnumTaxiCallAckResult.已应答_成功确认
                        Else
                            If tpcinDb.zoneIndex = zoneIndex Then '同一个区域，判断状态
                                If tpcinDb.personCount > 0 Then
                                    '不能退
                                    sb.AppendLine(String.Format("原来接过单，不可以退出"))
                                    Return EnumTaxiCallAckResult.未知_失败
                                Else
                                    Me.pinCheManager.Remove(tid)
                                    sb.AppendLine(String.Format("原来未接过单，可以退出"))
                                    Return EnumTaxiCallAckResult.已应答_成功确认
                                End If
                            Else
                                '可以退
                                Me.pinCheManager.Remove(tid)
                                sb.AppendLine(String.Format("在不同区域内，可以退出,请求区域{0}，退出原区域:{1}", zoneIndex, tpcinDb.zoneIndex))
                                Return EnumTaxiCallAckResult.已应答_成功确认
                            End If
                        End If
                    End If
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchPinCheRequest")
        End Try
        ' Reached after an exception, or for any command other than the two handled cases.
        Return EnumTaxiCallAckResult.未知_失败
    End Function

    '判断终端是否在某区域内，返回区域索引，小于0则不在任何区域内
    Public Function IsTerminalInZones(ByVal tid As String) As Integer
        Try
            ' Iterating a Clone avoids an enumeration error if BatchZoneJudge adds a key
            ' meanwhile. The clone is shallow, so the lists are still the live ones. If zones
            ' overlap, the first matching key in Hashtable order wins, and that order is not
            ' defined.
            For Each zonevehicles As DictionaryEntry In DirectCast(Me.zoneTerminals.Clone, Hashtable)
                Dim lst As List(Of String) = zonevehicles.Value
                If lst IsNot Nothing AndAlso lst.IndexOf(tid) <> -1 Then
                    Return zonevehicles.Key
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ztm_ IsTerminalInZones")
        End Try
        Return -1
    End Function

    '批量更新车队的区域内车辆
    Public Sub BatchZoneJudge(ByVal sm As ClassSendMsg)

        Try
            ' The message's longitude and latitude are passed to CorrectLngLat before any polygon
            ' test.
            NetLibrary.Mapx.ModuleMapx.CorrectLngLat(CType(0, NetLibrary.Mapx.EnumIsGoogleMap), sm.MyRecLongtitude, sm.MyRecLatitude)
            Dim e As List(Of MMLine).Enumerator = Me.zonesList.GetEnumerator
            While e.MoveNext
                Dim currMMLine As MMLine = e.Current
                '判断车是否在区域内
                Dim infoNameArr As String() = currMMLine.infoName.Split("-")
                If infoNameArr.Length < 3 Then
                    ' This skips only this zone; the zones after it are still checked for
                    ' this message.
                    Continue While
                End If
                Dim zoneIndex As Integer = infoNameArr(0)
                '判断该点是否在区域内
                If currMMLine.IsPointInPolyGon(New NetLibrary.Mapx.MMapPoint(sm.MyRecLongtitude, sm.MyRecLatitude)) Then
                    '在区域内
                    Dim singleZoneVehicles As List(Of String) = Me.zoneTerminals.Item(zoneIndex)
                    If singleZoneVehicles Is Nothing Then
                        singleZoneVehicles = New List(Of String)
                        singleZoneVehicles.Add(sm.MyTerminalID)
                        Me.zoneTerminals.Add(zoneIndex, singleZoneVehicles)
                        ClassMyLog.WriteEntry(String.Format("{0}进入了区域B {1}", sm.MyTerminalID, currMMLine.infoName))
                    Else
                        Dim zoneTerminalIndex As Integer = singleZoneVehicles.IndexOf(sm.MyTerminalID)
                        If zoneTerminalIndex = -1 Then
                            '该区域还揽入这个车，添加进来
                            singleZoneVehicles.Add(sm.MyTerminalID)
                            ' The list was changed in place, so this stores the same reference
                            ' again.
                            Me.zoneTerminals.Item(zoneIndex) = singleZoneVehicles

                            Dim vnos As String = ""
                            For Each str As String In singleZoneVehicles
                                vnos += "," & str
                            Next
                            ClassMyLog.WriteEntry(String.Format("{0}进入了区域{1}，区域内车辆{2}个,为：{3}", sm.MyTerminalID, currMMLine.infoName, singleZoneVehicles.Count, vnos))
                        End If
                    End If
                Else
                    '该点不在区域内
                    Dim singleZoneVehicles As List(Of String) = Me.zoneTerminals.Item(zoneIndex)
                    If singleZoneVehicles IsNot Nothing Then
                        If singleZoneVehicles.Contains(sm.MyTerminalID) Then
                            singleZoneVehicles.Remove(sm.MyTerminalID) '先从原来的list中删掉该终端
                            Me.zoneTerminals.Item(zoneIndex) = singleZoneVehicles
                            ClassMyLog.WriteEntry(String.Format("{0}离开区域{1}", sm.MyTerminalID, currMMLine.infoName))
                        End If
                    End If
                End If
            End While
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiZonesManager_BatchZoneJudge")
        End Try
    End Sub
    '获取在某个区域内的所有车辆的tid
    Public Function GetZoneVehiclesByZoneIndex(ByVal zoneIndex As Integer) As List(Of String)
        ' Returns the live list from zoneTerminals, or Nothing if no terminal has entered that
        ' zone; later changes by BatchZoneJudge show through it.
        Return Me.zoneTerminals.Item(zoneIndex)
    End Function

    Public Function GetPinCheVehiclesByZoneIndexOnlyStandby(ByVal zoneIndex As Integer) As List(Of String)
        ' Unlike GetZoneVehiclesByZoneIndex, this reads the PinChe tables rather than current
        ' positions, and keeps only records under 4 persons.
        Return Me.pinCheManager.GetZoneTidListOnlyStandby(zoneIndex)
    End Function

    Public Function GetPinCheVehicles() As List(Of String)
        Return Me.pinCheManager.GetZoneTidList
    End Function

    Public Function GetPinCheCount() As Integer
        Return Me.pinCheManager.GetPinCheCount()
    End Function
End Class
End Namespace
