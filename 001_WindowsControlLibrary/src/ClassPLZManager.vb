' Keeps an in-memory list of alert records, each found by its Tid string and holding a MAP list of
' ClassZoneAlertSet entries tagged with a change type, plus a separate scratch record used only
' through the two Tmp methods. Add, UPdate and Delete do not remove entries; they set change types
' that GetChangedVmap later passes on through GetChangedMAPList. The second half stores lines,
' zones and points in three XML files in the application base directory. Each save reads the whole
' file, merges by sn (lines, zones) or LineSn (points), writes it back and then raises a
' completion event. Most errors are logged through ClassMyLog and swallowed. The
' Save*s/SavePointList writers log and rethrow, so a failed write reaches the caller's catch block
' and skips that caller's event.
Imports CommonDll
Imports NetLibrary
Imports NetLibrary.Mapx
Imports WindowsControlLibrary.Mapx

Public Class ClassPLZManager
    ''' <summary>
    ''' One record per Tid when records enter only through the Add overloads, because each overload
    ''' appends a new record only after IsContainsTidInVmap returns -1.
    ''' </summary>
    Private vmaList As New List(Of ClassVehicleMoveAlertProperty)
    ''' <summary>
    ''' Scratch record built with 未动 and Tid "0000". It is never added to vmaList, so lookups by Tid
    ''' never see it, and Clear does not reset it.
    ''' </summary>
    Private vmaTmp As New ClassVehicleMoveAlertProperty(ClassZoneAlertSet.EnumChangeType.未动, "0000")
    ''' <summary>
    ''' Returns the live list itself, so callers that add or remove items change this manager's
    ''' state directly.
    ''' </summary>
    Public Function GetVMALIST() As List(Of ClassVehicleMoveAlertProperty)
        Return vmaList
    End Function
    ''' <summary>
    ''' Merges the vehicle numbers that every record reports for lineSn, dropping repeats with
    ''' Contains and keeping first-seen order. For example, records giving {3,5} and {5,7} produce
    ''' {3,5,7}. Returns Nothing only after a logged exception, so callers must tell that apart from
    ''' an empty list.
    ''' </summary>
    Public Function GetVehiclesnListByLinesn(lineSn As Integer) As List(Of Integer)
        Try
            Dim vsnList As New List(Of Integer)
            For Each m As ClassVehicleMoveAlertProperty In vmaList
                Dim rsnList = m.GetVehicleListByPtsn(lineSn)
                For Each sn As Integer In rsnList
                    If Not vsnList.Contains(sn) Then
                        vsnList.Add(sn)
                    End If
                Next
            Next
            Return vsnList
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "GetVehiclesnListByLinesn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Nothing means either no record has this Tid or the lookup failed and was logged.
    ''' </summary>
    Public Function GetVMAPByTid(tid As String) As ClassVehicleMoveAlertProperty
        Try
            Dim index = IsContainsTidInVmap(tid)
            If index = -1 Then
                Return Nothing
            Else
                Return vmaList(index)
            End If
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "GetVMAPByTid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks only in the scratch record, never in vmaList.
    ''' </summary>
    Public Function IsContainsMapInTmp(name As String, type As Mapx.EnumMapxObjectType) As ClassZoneAlertSet
        Return vmaTmp.IsContainsTypeName(name, type)
    End Function

    Public Sub UpdateMapInTmp(mv As ClassZoneAlertSet)
        vmaTmp.UpdateMapInTmp(mv)
    End Sub

    ''' <summary>
    ''' Builds one new record per existing record, in the same order, from that record's
    ''' GetChangedMAPList and its Tid, each marked 未动. The result always has as many items as
    ''' vmaList, even when a record reports no changed maps.
    ''' </summary>
    Public Function GetChangedVmap(showType As Mapx.EnumMapxObjectType) As List(Of ClassVehicleMoveAlertProperty)
        Try
            Dim reList As New List(Of ClassVehicleMoveAlertProperty)
            For Each info As ClassVehicleMoveAlertProperty In vmaList
                Dim vMapInfo As New ClassVehicleMoveAlertProperty(ClassZoneAlertSet.EnumChangeType.未动, info.GetChangedMAPList(), info.Tid)
                If vMapInfo IsNot Nothing Then reList.Add(vMapInfo)
            Next
            Return reList
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "GetChangedVmap")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Empties only the in-memory list; the scratch record and the XML files stay as they are.
    ''' </summary>
    Public Sub Clear()
        vmaList.Clear()
    End Sub

    ''' <summary>
    ''' myStr(2) is the vehicle number that GetTidByVsn resolves to a Tid, and FromStr parses the
    ''' same array from index 2. The map is stored as 未动 only when FromStr returns True. A
    ''' non-numeric or too-short array ends in the logged catch and adds nothing.
    ''' </summary>
    Public Sub Add(myStr() As String, vl As List(Of ClassVehicleInfo))
        Try
            Dim tid As String = GetTidByVsn(CInt(myStr(2)), vl)
            Dim map As New ClassZoneAlertSet
            If map.FromStr(myStr, 2) Then
                Add(tid, map, ClassZoneAlertSet.EnumChangeType.未动)
            End If
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "ClassPLZManagerAdd")
        End Try
    End Sub

    ''' <summary>
    ''' Resets one map's change type to 未动, for example after its change has been handled. Does
    ''' nothing when either the Tid or the (showType, name) pair is not found.
    ''' </summary>
    Public Sub UPdate(tid As String, showType As Mapx.EnumMapxObjectType, name As String)
        Try
            Dim index = IsContainsTidInVmap(tid)
            If index <> -1 Then
                Dim mapIndex = vmaList(index).IsContainsMap(showType, name)
                If mapIndex <> -1 Then
                    vmaList(index).MAP(mapIndex).ChangeType = ClassZoneAlertSet.EnumChangeType.未动
                End If
            End If
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "ClassPLZManagerUpdate")
        End Try
    End Sub

    ''' <summary>
    ''' Inserts or replaces with a change type the caller chooses. A map whose type and name already
    ''' exist in the record replaces that entry at the same index. Otherwise it is appended, and an
    ''' unknown Tid creates a new record whose own change type is also changeType. The passed map
    ''' object itself is stored after its ChangeType is set.
    ''' </summary>
    Public Sub Add(tid As String, map As ClassZoneAlertSet, changeType As ClassZoneAlertSet.EnumChangeType)
        Try
            Dim index = IsContainsTidInVmap(tid)
            If index <> -1 Then
                Dim mindex = vmaList(index).IsContainsTypeName(map)
                If mindex <> -1 Then
                    map.ChangeType = changeType
                    vmaList(index).MAP(mindex) = map
                Else
                    map.ChangeType = changeType
                    vmaList(index).MAP.Add(map)
                End If
            Else
                map.ChangeType = changeType
                Dim _vmap As New ClassVehicleMoveAlertProperty(changeType, map, tid)
                vmaList.Add(_vmap)
            End If
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "ClassPLZManager_Add")
        End Try
    End Sub
    ''' <summary>
    ''' Same insert-or-replace as above, but the change type follows from what was found. Replacing
    ''' an existing map gives 修改, appending to a known record gives 新加, and an unknown Tid builds a
    ''' new record with 新加. This branch does not set map.ChangeType itself.
    ''' </summary>
    Public Sub Add(tid As String, map As ClassZoneAlertSet)
        Try
            Dim index = IsContainsTidInVmap(tid)
            If index <> -1 Then
                Dim mindex = vmaList(index).IsContainsTypeName(map)
                If mindex <> -1 Then
                    map.ChangeType = ClassZoneAlertSet.EnumChangeType.修改
                    vmaList(index).MAP(mindex) = map
                Else
                    map.ChangeType = ClassZoneAlertSet.EnumChangeType.新加
                    vmaList(index).MAP.Add(map)
                End If
            Else
                Dim _vmap As New ClassVehicleMoveAlertProperty(ClassZoneAlertSet.EnumChangeType.新加, map, tid)
                vmaList.Add(_vmap)
            End If
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "ClassPLZManager_Add")
        End Try
    End Sub
    ''' <summary>
    ''' Marks the map 删除 and its record 修改 but keeps both in the list, so the deletion stays visible
    ''' to later change scans. Unknown Tid or map leaves everything unchanged.
    ''' </summary>
    Public Sub Delete(tid As String, map As ClassZoneAlertSet)
        Try
            Dim index = IsContainsTidInVmap(tid)
            If index <> -1 Then
                Dim mindex = vmaList(index).IsContainsTypeName(map)
                If mindex <> -1 Then
                    vmaList(index).MAP(mindex).ChangeType = ClassZoneAlertSet.EnumChangeType.删除
                    vmaList(index).ChangeType = ClassZoneAlertSet.EnumChangeType.修改
                End If
            End If
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "ClassPLZManager_Delete")
        End Try
    End Sub

    ''' <summary>
    ''' Runs DeleteByNameType on every record, then raises DeletePLZ with the name as both sender
    ''' and plzName. The event fires even when no record held such a map.
    ''' </summary>
    Public Sub Delete(PLZName As String, showType As Mapx.EnumMapxObjectType)
        Try
            For Each info In vmaList
                info.DeleteByNameType(PLZName, showType)
            Next
            RaiseEvent DeletePLZ(PLZName, PLZName, showType)
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "ClassPLZManager_DeleteByName")
        End Try
    End Sub
    Public Event DeletePLZ(ByVal sender As Object, ByVal plzName As String, showType As Mapx.EnumMapxObjectType)
    ''' <summary>
    ''' An empty tid searches all records in list order and returns the first match. A non-empty tid
    ''' searches only that record; an unknown tid makes GetVMAPByTid return Nothing, the call then
    ''' ends in the logged catch, and the result is Nothing.
    ''' </summary>
    Public Function GetMAPByNameType(ptname As String, type As Mapx.EnumMapxObjectType, Optional tid As String = "") As ClassZoneAlertSet
        Try
            If tid.Length = 0 Then
                For Each info In vmaList
                    Dim found = info.IsContainsTypeName(ptname, type)
                    If found IsNot Nothing Then Return found
                Next
            Else
                Return GetVMAPByTid(tid).IsContainsTypeName(ptname, type)
            End If
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "GetMAPByNameType")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Linear scan that returns the index of the first record whose Tid equals tid, or -1. Other
    ''' methods use this index with vmaList right away, so the list must not change between the two
    ''' calls.
    ''' </summary>
    Public Function IsContainsTidInVmap(tid As String) As Integer
        Dim index As Integer = 0
        Try
            For Each info In vmaList
                If info.Tid = tid Then
                    Return index
                End If
                index += 1
            Next
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "IsContainsTid")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Like GetMAPByNameType with a tid, but an unknown tid returns Nothing directly instead of
    ''' going through the catch.
    ''' </summary>
    Public Function GetMap(tid As String, showType As Mapx.EnumMapxObjectType, name As String) As ClassZoneAlertSet
        Try
            Dim tindex = IsContainsTidInVmap(tid)
            If tindex = -1 Then
                Return Nothing
            End If
            Return vmaList(tindex).IsContainsTypeName(name, showType)
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "GetMap")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Passes on DeleteByNameType's result for the record. An unknown Tid returns False.
    ''' </summary>
    Public Function RemoveMap(tid As String, showType As Mapx.EnumMapxObjectType, name As String) As Boolean
        Try
            Dim tindex = IsContainsTidInVmap(tid)
            If tindex = -1 Then
                Return False
            End If
            Return vmaList(tindex).DeleteByNameType(name, showType)
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "IsContainsTid")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Gives the display label for line, region or point, and an empty string for any other object
    ''' type.
    ''' </summary>
    Public Function GetShowTypeStr(showType As Mapx.EnumMapxObjectType) As String
        Dim str As String = String.Empty
        Select Case showType
            Case EnumMapxObjectType.Line
                str = "线"
            Case EnumMapxObjectType.Region
                str = "区域"
            Case EnumMapxObjectType.Point
                str = "点"
        End Select
        Return str
    End Function
    ''' <summary>
    ''' Same mapping with English tags. Region maps to "zone", the same tag zoneXmlUit is built
    ''' with.
    ''' </summary>
    Public Function GetShowTypeEnglishStr(showType As Mapx.EnumMapxObjectType) As String
        Dim str As String = String.Empty
        Select Case showType
            Case EnumMapxObjectType.Line
                str = "line"
            Case EnumMapxObjectType.Region
                str = "zone"
            Case EnumMapxObjectType.Point
                str = "point"
        End Select
        Return str
    End Function
    ''' <summary>
    ''' Built during construction, before the constructor body runs, and each one stays bound to a
    ''' single file path from GetxmlFile with its tag. All reads and writes below go through these
    ''' three objects.
    ''' </summary>
    Private ptXmlUit As ClassXmlUtil = New ClassXmlUtil(GetxmlFile(EnumMapxObjectType.Point), "point")
    Private lineXmlUit As ClassXmlUtil = New ClassXmlUtil(GetxmlFile(EnumMapxObjectType.Line), "line")
    Private zoneXmlUit As ClassXmlUtil = New ClassXmlUtil(GetxmlFile(EnumMapxObjectType.Region), "zone")

    ''' <summary>
    ''' Writes a single line object rather than a list. Unlike SaveZones, a failure here is logged
    ''' and not rethrown.
    ''' </summary>
    Public Sub SaveZone(mLine As Mapx.MMLine)
        Try
            zoneXmlUit.SerializeToXml(mLine)
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "SaveZone")
        End Try
    End Sub
    ''' <summary>
    ''' Rethrows after logging, so the merge methods stop before raising their success events.
    ''' </summary>
    Public Sub SaveZones(mlList As List(Of Mapx.MMLine))
        Try
            zoneXmlUit.SerializeToXml(mlList)
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "SaveZones")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The new empty list supplies only the runtime type List(Of MMLine) to DeserializeFromXml and
    ''' is then replaced by what it returns. Any failure is logged and gives Nothing, which the save
    ''' methods treat as no stored data.
    ''' </summary>
    Public Function ReadZones() As List(Of Mapx.MMLine)
        Try
            Dim tmpData = New List(Of Mapx.MMLine)
            tmpData = zoneXmlUit.DeserializeFromXml(tmpData.GetType())
            Return tmpData
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "ReadZones")
        End Try
        Return Nothing
    End Function
    Public Sub SaveLine(mLine As Mapx.MMLine)
        Try
            lineXmlUit.SerializeToXml(mLine)
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "SaveLine")
        End Try
    End Sub
    Public Sub SaveLines(mlList As List(Of Mapx.MMLine))
        Try
            lineXmlUit.SerializeToXml(mlList)
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "SaveLines")
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as ReadZones for the line file; Nothing after a logged failure.
    ''' </summary>
    Public Function ReadLines() As List(Of Mapx.MMLine)
        Try
            Dim tmpData = New List(Of Mapx.MMLine)
            tmpData = lineXmlUit.DeserializeFromXml(tmpData.GetType())
            Return tmpData
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "ReadLines")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Rethrows after logging, so point save and delete callers skip their events when the write
    ''' fails.
    ''' </summary>
    Public Sub SavePointList(pList As List(Of MMapPoint))
        Try
            ptXmlUit.SerializeToXml(pList)
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "SavePointList")
            Throw
        End Try
    End Sub
    Public Function ReadPointList() As List(Of MMapPoint)
        Try
            Dim tmpData = New List(Of MMapPoint)
            tmpData = ptXmlUit.DeserializeFromXml(tmpData.GetType())
            Return tmpData
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "ReadPointList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Inserts or replaces one shape by sn in the line or region file. For example, a file holding
    ''' sn 1 and 2 with t.sn = 2 replaces index 1, while t.sn = 5 appends. When the read gives
    ''' Nothing, for any reason, the file is rewritten holding only t. For Point or any other type
    ''' no file is touched, but lineNme is still cleared and SaveLineToXmlFileOK is still raised.
    ''' </summary>
    Public Sub SaveLineToXmlFile(t As Mapx.MMLine, ByRef lineNme As String, showType As Mapx.EnumMapxObjectType)
        Try
            Select Case showType
                Case EnumMapxObjectType.Line
                    Dim lns = ReadLines()
                    If lns IsNot Nothing Then
                        Dim index = IsContainsLine(lns, t.sn)
                        If index = -1 Then
                            lns.Add(t)
                        Else
                            lns(index) = t
                        End If
                        SaveLines(lns)
                    Else
                        lns = New List(Of Mapx.MMLine)
                        lns.Add(t)
                        SaveLines(lns)
                    End If

                Case EnumMapxObjectType.Region
                    Dim zones = ReadZones()
                    If zones IsNot Nothing Then
                        Dim index = IsContainsLine(zones, t.sn)
                        If index = -1 Then
                            zones.Add(t)
                        Else
                            zones(index) = t
                        End If
                        SaveZones(zones)
                    Else
                        zones = New List(Of Mapx.MMLine)
                        zones.Add(t)
                        SaveZones(zones)
                    End If
            End Select
            lineNme = String.Empty
            RaiseEvent SaveLineToXmlFileOK(t, showType)
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "SaveLineToXmlFile")
        End Try

    End Sub
    ''' <summary>
    ''' Index of the first shape with this sn, or -1. A Nothing list throws from For Each, and
    ''' callers' catch blocks handle it.
    ''' </summary>
    Private Function IsContainsLine(lns As List(Of MMLine), sn As Integer) As Integer
        Dim index As Integer = 0
        For Each info In lns
            If info.sn = sn Then
                Return index
            End If
            index += 1
        Next
        Return -1
    End Function
    Public Event SaveLineToXmlFileOK(ByVal sender As Object, ByVal type As EnumMapxObjectType)
    Public Event SaveLineListToXmlFileOK(ByVal sender As Object, ByVal type As EnumMapxObjectType)
    ''' <summary>
    ''' Single-argument form for callers that can pass only one Object. o must be indexable, with a
    ''' List(Of MMLine) at 0 and an EnumMapxObjectType at 1. It is indexed late-bound outside any
    ''' Try, so a wrongly shaped argument throws to the caller.
    ''' </summary>
    Public Sub SaveLineToXmlFile(o As Object)
        Dim o1 As List(Of MMLine) = o(0)
        Dim o2 As EnumMapxObjectType = o(1)
        SaveLineToXmlFile(o1, o2)
    End Sub
    ''' <summary>
    ''' Merges each shape in t by sn, in order, into the stored list. Each item is looked up after
    ''' earlier items were added, so a later item in t with the same sn overwrites an earlier one.
    ''' When the read gives Nothing, t itself is saved unchanged and becomes the stored list. The
    ''' event gets t as its sender.
    ''' </summary>
    Public Sub SaveLineToXmlFile(t As List(Of MMLine), showType As Mapx.EnumMapxObjectType)
        Try
            Select Case showType
                Case EnumMapxObjectType.Line
                    Dim lns = ReadLines()
                    If lns IsNot Nothing Then
                        For Each k In t
                            Dim index = IsContainsLine(lns, k.sn)
                            If index = -1 Then
                                lns.Add(k)
                            Else
                                lns(index) = k
                            End If
                        Next
                        SaveLines(lns)
                    Else
                        lns = t
                        SaveLines(lns)
                    End If

                Case EnumMapxObjectType.Region
                    Dim zones = ReadZones()
                    If zones IsNot Nothing Then
                        For Each k In t
                            Dim index = IsContainsLine(zones, k.sn)
                            If index = -1 Then
                                zones.Add(k)
                            Else
                                zones(index) = k
                            End If
                        Next
                        SaveZones(zones)
                    Else
                        zones = t
                        SaveZones(zones)
                    End If
            End Select
            RaiseEvent SaveLineListToXmlFileOK(t, showType)
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "SaveLineToXmlFile")
        End Try

    End Sub

    ''' <summary>
    ''' The list starts empty, so a type other than Line or Region raises readLnsFromXmlOk with an
    ''' empty list. A read that gives Nothing returns without raising anything.
    ''' </summary>
    Public Sub ReadLnXmlFile(showType As Mapx.EnumMapxObjectType)
        Try
            Dim lns As New List(Of Mapx.MMLine)
            Select Case showType
                Case EnumMapxObjectType.Line
                    lns = ReadLines()
                Case EnumMapxObjectType.Region
                    lns = ReadZones()
            End Select
            If lns Is Nothing Then
                Return
            End If
            RaiseEvent readLnsFromXmlOk(lns, lns, showType)
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "ReadLnXmlFile")
        End Try
    End Sub
    Public Event readLnsFromXmlOk(ByVal sender As Object, ByVal lns As List(Of Mapx.MMLine), showType As Mapx.EnumMapxObjectType)
    Public Event deletePLZFromXmlOk(ByVal sender As Object, ByVal plzName As String, showType As Mapx.EnumMapxObjectType)
    ''' <summary>
    ''' Removes the first stored point with the same LineSn, not the same name, and rewrites the
    ''' file only when one was found. deletePLZFromXmlOk is raised either way. When ReadPointList
    ''' gives Nothing the lookup throws, the error is logged and no event is raised.
    ''' </summary>
    Public Sub DeletePntXmlNodeFromFile(p As MMapPoint)
        Try
            Dim pts As List(Of MMapPoint) = ReadPointList()
            Dim index = IsPtListContainsPt(pts, p)
            If index <> -1 Then
                pts.RemoveAt(index)
                SavePointList(pts)
            End If
            RaiseEvent deletePLZFromXmlOk(p, p.PtName, EnumMapxObjectType.Point)
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "DeletePntXmlNodeFromFile")
        End Try

    End Sub
    ''' <summary>
    ''' Points are matched only by LineSn, so two points with the same LineSn count as the same
    ''' entry for save and delete.
    ''' </summary>
    Public Function IsPtListContainsPt(ptList As List(Of MMapPoint), p As MMapPoint) As Integer
        Dim index As Integer = 0
        For Each info In ptList
            If info.LineSn = p.LineSn Then
                Return index
            End If
            index += 1
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Removes the stored line or region with pt.sn and rewrites that file only on a match. Other
    ''' types touch no file. The event still carries pt.infoName whether or not anything was
    ''' removed, unless a Nothing read throws first.
    ''' </summary>
    Public Sub DeleteLnXmlNodeFromFile(pt As Mapx.MMLine, showType As Mapx.EnumMapxObjectType)
        Try
            Dim index = 0
            Select Case showType
                Case EnumMapxObjectType.Line
                    Dim lns = ReadLines()
                    index = IsContainsLine(lns, pt.sn)
                    If index <> -1 Then
                        lns.RemoveAt(index)
                        SaveLines(lns)
                    End If
                Case EnumMapxObjectType.Region
                    Dim zns = ReadZones()
                    index = IsContainsLine(zns, pt.sn)
                    If index <> -1 Then
                        zns.RemoveAt(index)
                        SaveZones(zns)
                    End If
            End Select
            RaiseEvent deletePLZFromXmlOk(pt, pt.infoName, showType)
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "DeleteLnXmlNodeFromFile")
        End Try

    End Sub
    ''' <summary>
    ''' The point list is both sender and payload of the event, which is raised only when the read
    ''' gives a list.
    ''' </summary>
    Public Sub ReadPntXmlFile()
        Try
            Dim _pointList As List(Of MMapPoint) = ReadPointList()
            If _pointList Is Nothing Then
                Return
            End If
            RaiseEvent readPntsFromXMLOK(_pointList, _pointList)
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "ReadPntXmlFile")
        End Try

    End Sub
    Public Event readPntsFromXMLOK(ByVal sender As Object, ByVal ptsList As List(Of MMapPoint))
    Public Event savePntOk(ByVal sender As Object)
    Public Event savePntListOk(ByVal sender As Object)
    ''' <summary>
    ''' Inserts or replaces one point by LineSn. With no readable file a new list holding only t is
    ''' written. savePntOk is raised only after SavePointList returns, so a failed write logs the
    ''' error twice and raises nothing.
    ''' </summary>
    Public Sub SavePointToXmlFile(t As MMapPoint)
        Try
            Dim pointList As List(Of MMapPoint) = ReadPointList()
            If pointList IsNot Nothing Then
                Dim index = IsPtListContainsPt(pointList, t)
                If index = -1 Then
                    pointList.Add(t)
                    SavePointList(pointList)
                Else
                    pointList(index) = t
                    SavePointList(pointList)
                End If
                RaiseEvent savePntOk(t)
            Else
                pointList = New List(Of MMapPoint)
                pointList.Add(t)
                SavePointList(pointList)
                RaiseEvent savePntOk(t)
            End If
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "SavePointToXmlFile")
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "SavePointToXmlFile1")
        End Try
    End Sub
    ''' <summary>
    ''' An empty list skips all file access but still raises savePntListOk. A write that fails
    ''' raises nothing.
    ''' </summary>
    Public Sub SavePointToXmlFile(t As List(Of MMapPoint))
        Try
            If t.Count > 0 Then
                ' Same merge as the line list overload: each item is matched by LineSn against the
                ' growing list. When the read gives Nothing, t itself becomes the stored list,
                ' duplicates included.
                Dim pointList As List(Of MMapPoint) = ReadPointList()
                If pointList IsNot Nothing Then
                    If pointList IsNot Nothing Then
                        For Each k In t
                            Dim index = IsPtListContainsPt(pointList, k)
                            If index = -1 Then
                                pointList.Add(k)
                            Else
                                pointList(index) = k
                            End If
                        Next
                        SavePointList(pointList)
                        RaiseEvent savePntListOk(t)
                    End If
                Else
                    pointList = t
                    SavePointList(pointList)
                    RaiseEvent savePntListOk(t)
                End If
            Else
                RaiseEvent savePntListOk(t)
            End If
        Catch exception As Exception
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "SavePointToXmlFile")
            ClassMyLog.WriteException(exception, TraceEventType.Critical, "SavePointToXmlFile2")
        End Try

    End Sub
    ''' <summary>
    ''' The return type is not declared, so callers receive an Object holding the path string. The
    ''' file name is fixed per type under the application base directory. Any other type gives
    ''' Nothing.
    ''' </summary>
    Public Function GetxmlFile(showType As Mapx.EnumMapxObjectType)
        Select Case showType
            Case EnumMapxObjectType.Line
                Return AppDomain.CurrentDomain.BaseDirectory & "\mylntemplyr.xml"
            Case EnumMapxObjectType.Region
                Return AppDomain.CurrentDomain.BaseDirectory & "\myzonetemplyr.xml"
            Case EnumMapxObjectType.Point
                Return AppDomain.CurrentDomain.BaseDirectory & "\mypnttemplyr.xml"
        End Select
        Return Nothing
    End Function

End Class
