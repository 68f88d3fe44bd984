Imports NetLibrary
Imports CommonDll
Imports System.Data
''' <summary>
''' Keeps rows of the runningRoadLog table. Each statement is built as text with String.Format and
''' passed to ModuleSql. The overloads that take a connection string open a connection for that one
''' call and then hand it to the IDbConnection overload. The IDbConnection overloads never call Open
''' themselves, so they rely on the caller passing a connection that is already open.
''' </summary>
Public Class ClassRunningRoadLogManager
    Implements InterfaceSqlCommonNew(Of ClassRunningRoadLog)
    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' literal. For example A'B
    ''' becomes A''B, which the database reads back as A'B. Only strings that go inside quotes pass
    ''' through here; numbers and dates are formatted as they are.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function
    ''' <summary>
    ''' Deletes the row whose key column sn equals sn. It returns whatever SqlExecuteNonQuery
    ''' reports; if an exception is thrown, it is logged as Critical and the method returns -1.
    ''' </summary>
    Public Function DeleteByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassRunningRoadLog).DeleteByFlag
        Try
            Dim cmdText As String = String.Format("delete from RunningRoadLog where sn={0}", sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdText)
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadLogManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' This interface version filters on roadSn, not on sn. The integer is formatted straight into
    ''' the text, so it needs no quoting.
    ''' </summary>
    Public Function GetListByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal roadSn As Integer) As System.Collections.Generic.List(Of ClassRunningRoadLog) Implements InterfaceSqlCommonNew(Of ClassRunningRoadLog).GetListByFlag
        Dim cmdText As String = String.Format("select * from RunningRoadLog where roadSn={0}", roadSn)
        Return ModuleSql.GetListFromDataReader(Of ClassRunningRoadLog)(sqlCon, cmdText, "ClassRunningRoadLogManager_ GetListByRoadSn")
    End Function
    Public Function GetListByRoadName(ByVal sqlCon As IDbConnection, ByVal roadName As String) As List(Of ClassRunningRoadLog)
        Dim cmdText As String = String.Format("select * from RunningRoadLog where roadName='{0}'", SqlText(roadName))
        Return ModuleSql.GetListFromDataReader(Of ClassRunningRoadLog)(sqlCon, cmdText, "ClassRunningRoadLogManager_ GetListByRoadName")
    End Function
    ''' <summary>
    ''' A second, string-keyed implementation of GetListByFlag. Because it is private, it is reached
    ''' only through the interface. It forwards to GetListByRoadName, which needs an exact match on
    ''' roadName.
    ''' </summary>
    Private Function InterfaceSqlCommonNew_GetListByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal roadName As String) As System.Collections.Generic.List(Of ClassRunningRoadLog) Implements InterfaceSqlCommonNew(Of ClassRunningRoadLog).GetListByFlag
        Return GetListByRoadName(sqlCon, roadName)
    End Function
    ''' <summary>
    ''' The string-keyed lookup matches on taskNo, so a caller that has only a task number can get
    ''' the log for it. ModuleSql builds the single object from the reader.
    ''' </summary>
    Public Function GetClassByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal taskNo As String) As ClassRunningRoadLog Implements InterfaceSqlCommonNew(Of ClassRunningRoadLog).GetClassByFlag
        Dim cmdText As String = String.Format("select * from RunningRoadLog where taskNo='{0}'", SqlText(taskNo))
        Return ModuleSql.GetClassFromDataReader(Of ClassRunningRoadLog)(sqlCon, cmdText, "ClassRunningRoadLogManager_ GetClassByTaskNo")
    End Function
    ''' <summary>
    ''' Opens its own connection from dbStr, and Using closes it even when the inner Return leaves
    ''' the block. Errors in connecting, opening or querying are logged, and the method returns
    ''' Nothing.
    ''' </summary>
    Public Function GetClassByTaskNo(ByVal dbStr As String, ByVal taskNo As String) As ClassRunningRoadLog
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByFlag(sqlCon, taskNo)
            End Using
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, "ClassRunningRoadLogManager_ GetClassByTaskNo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks up one row by the sn key. This is also what the integer-keyed interface member
    ''' resolves to.
    ''' </summary>
    Public Function GetClassBySn(ByVal sqlCon As System.Data.IDbConnection, ByVal sn As Integer) As ClassRunningRoadLog
        Dim cmdText As String = String.Format("select * from RunningRoadLog where sn={0}", sn)
        Return ModuleSql.GetClassFromDataReader(Of ClassRunningRoadLog)(sqlCon, cmdText, "ClassRunningRoadLogManager_ GetClassBySn")
    End Function
    ''' <summary>
    ''' Satisfies the integer form of GetClassByFlag for the interface and forwards to GetClassBySn.
    ''' </summary>
    Private Function InterfaceSqlCommonNew_GetClassByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal sn As Integer) As ClassRunningRoadLog Implements InterfaceSqlCommonNew(Of ClassRunningRoadLog).GetClassByFlag
        Return GetClassBySn(sqlCon, sn)
    End Function
    ''' <summary>
    ''' Runs the caller's command text unchanged. The tag names the caller in ModuleSql's log
    ''' entries.
    ''' </summary>
    Public Function GetListFromReader(ByVal sqlConn As System.Data.IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As System.Collections.Generic.List(Of ClassRunningRoadLog) Implements InterfaceSqlCommonNew(Of ClassRunningRoadLog).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassRunningRoadLog)(sqlConn, cmdTxt, tag)
    End Function
    Public Function GetClassFromReader(ByVal sqlConn As System.Data.IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As ClassRunningRoadLog Implements InterfaceSqlCommonNew(Of ClassRunningRoadLog).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassRunningRoadLog)(sqlConn, cmdTxt, tag)
    End Function
    ''' <summary>
    ''' Maps the row the given reader currently points at. The caller owns the reader and is
    ''' responsible for moving it along.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As System.Data.IDataReader) As ClassRunningRoadLog Implements InterfaceSqlCommonNew(Of ClassRunningRoadLog).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassRunningRoadLog)(r, "ClassRunningRoadLog_ GetClassFromReader1")
    End Function
    ''' <summary>
    ''' Opens a connection from dbstr for one insert, then delegates. Any failure is logged and
    ''' gives -1.
    ''' </summary>
    Public Function Insert(ByVal dbstr As String, ByVal t As ClassRunningRoadLog) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbstr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, "ClassRunningRoadLog_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Writes a new row from t. The 30 placeholders {0} to {29} are matched by position to the
    ''' argument list. Adding a column therefore means adding it to the column list, the VALUES list
    ''' and the arguments, all at the same position.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As System.Data.IDbConnection, ByVal t As ClassRunningRoadLog) As Integer Implements InterfaceSqlCommonNew(Of ClassRunningRoadLog).Insert
        Try
            ' isOver is converted to a byte so the column receives a numeric value, not the
            ' Boolean text String.Format would produce. runningStatus is copied into an Integer so
            ' that its number is written.
            Dim tmpIsOver As Byte = ModuleConvert.ConvertBooleanToByte(t.isOver)
            Dim tmpRunningStatus As Integer = t.runningStatus

            With t
                ' createDate is taken from Now() at the moment of insert, not from t, and sn is
                ' not supplied at all. The time fields are formatted with String.Format's default
                ' date text and sent as quoted literals, which the database then has to parse.
                Dim cmdText As String = String.Format("insert into RunningRoadLog 
                (roadName, vehicleNo, departTime, departZone, arriveTime, 
dstZone, distance, driver, oilAdd, oilSub, 
runTime, stopTime, departWeight, arriveWeight, trackInfo, 
tag, taskNo, isOver, runningStatus,roadSn,roadMap,createDate,
inPortTime,inWeighTime,outWeighTime,outPortTime,inDstZoneTime,outDstZoneTime,inDepartTime,isPort)
 VALUES   ('{0}','{1}','{2}','{3}','{4}',
'{5}',{6},'{7}',{8},{9},
{10},{11},{12},{13},'{14}',
'{15}','{16}',{17},{18},{19},'{20}','{21}',
'{22}','{23}','{24}','{25}','{26}','{27}','{28}','{29}')",
SqlText(Trim(.roadName)), SqlText(Trim(.vehicleNo)), .departTime, SqlText(.departZone), .arriveTime,
                                      SqlText(.dstZone), .distance, SqlText(.driver), .oilAdd, Trim(.oilSub),
                                      .runTime, .stopTime, .departWeight, .arriveWeight, SqlText(.trackInfo),
                                      SqlText(.tag), SqlText(.taskNo), tmpIsOver, tmpRunningStatus, .roadSn, SqlText(.roadMap), Now(),
                                      .inPortTime, .inWeighTime, .outWeighTime, .outPortTime, .inDstZoneTime, .outDstZoneTime, .inDepartTime, .isPort)
                ' The method returns only the count from SqlExecuteNonQuery, not the new sn. A
                ' caller that needs the stored row has to read it back, for example with
                ' GetClassByTaskNo.
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdText)
            End With
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadLogManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Same pattern as the dbstr Insert: a one-shot connection, with -1 returned after any logged
    ''' failure.
    ''' </summary>
    Public Function Update(ByVal dbstr As String, ByVal t As ClassRunningRoadLog) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbstr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadLogManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Rewrites every column except sn and createDate on the row whose sn equals t.sn; {29} is that
    ''' key. Unlike Insert, most text fields are trimmed before escaping, so leading and trailing
    ''' spaces are removed when a row is updated.
    ''' </summary>
    Public Function Update(ByVal sqlCon As System.Data.IDbConnection, ByVal t As ClassRunningRoadLog) As Integer Implements InterfaceSqlCommonNew(Of ClassRunningRoadLog).Update
        Try

            Dim tmp = t
            Dim tmpIsOver As Byte = ModuleConvert.ConvertBooleanToByte(t.isOver)

            Dim tmpRunningStatus As Integer = t.runningStatus
            Dim cmdText As String = String.Format("UPDATE  runningRoadLog 
SET         roadName ='{0}', vehicleNo ='{1}', departTime ='{2}', departZone ='{3}',
arriveTime ='{4}',dstZone ='{5}', distance ={6}, driver ='{7}', oilAdd ={8},
oilSub ={9}, runTime ={10}, stopTime ={11}, departWeight ={12}, arriveWeight ={13}, 
trackInfo ='{14}', tag ='{15}', taskNo ='{16}', isOver ={17}, runningStatus ={18},
roadSn={19},roadMap='{20}',
inPortTime='{21}',inWeighTime='{22}',outWeighTime='{23}',outPortTime='{24}',
inDstZoneTime='{25}',outDstZoneTime='{26}',inDepartTime='{27}',isPort='{28}' where sn={29}",
                                                  SqlText(Trim(tmp.roadName)), SqlText(Trim(tmp.vehicleNo)), tmp.departTime, SqlText(Trim(tmp.departZone)), tmp.arriveTime,
                                                  SqlText(Trim(tmp.dstZone)), tmp.distance, SqlText(Trim(tmp.driver)), tmp.oilAdd, tmp.oilSub,
                                                  tmp.runTime, tmp.stopTime, tmp.departWeight, tmp.arriveWeight, SqlText(Trim(tmp.trackInfo)),
                                                  SqlText(Trim(tmp.tag)), SqlText(Trim(tmp.taskNo)), tmpIsOver, tmpRunningStatus, tmp.roadSn, SqlText(tmp.roadMap),
                                                  tmp.inPortTime, tmp.inWeighTime, tmp.outWeighTime, tmp.outPortTime, tmp.inDstZoneTime,
                                                  tmp.outDstZoneTime, tmp.inDepartTime, tmp.isPort, tmp.sn)

            ' Keeps the affected-row count so it can be both checked and returned.
            Dim i = ModuleSql.SqlExecuteNonQuery(sqlCon, cmdText)
            ' A result of zero or less, for example when no row has that sn, writes the full
            ' statement to the log for diagnosis. The caller still receives that count rather than
            ' -1.
            If i <= 0 Then
                ClassMyLog.WriteEntry(cmdText)
            End If

            Return i

        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadLogManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Only t.sn is used, so this has the same effect as DeleteByFlag(sqlCon, t.sn). The other
    ''' fields of t are ignored.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As System.Data.IDbConnection, ByVal t As ClassRunningRoadLog) As Integer Implements InterfaceSqlCommonNew(Of ClassRunningRoadLog).Delete
        Try
            Dim tmp = t
            Dim cmdText As String = String.Format("delete from RunningRoadLog where sn={0}", tmp.sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdText)
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadLogManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection for one report. It returns Nothing after a logged failure.
    ''' </summary>
    Public Function GetAutoCountByDate(ByVal dbStr As String, ByVal startTime As Date, ByVal endTime As Date, ByVal centersn As Integer) As List(Of ClassRunningRoadActivityReport)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAutoCountByDate(sqlCon, startTime, endTime, centersn)
            End Using
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadLogManager_ GetAutoCountByDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Counts, per vehicle and group, the log rows with roadSn -1 and runningStatus 3 within the
    ''' given center. Both bounds are inclusive and apply to different columns: a trip counts only
    ''' if it departs at or after startTime and arrives at or before endTime. GroupName is in GROUP
    ''' BY, so a vehicle that belongs to two groups produces one row per group. The highest counts
    ''' come first.
    ''' </summary>
    Public Function GetAutoCountByDate(ByVal sqlCon As IDbConnection, ByVal startTime As Date, ByVal endTime As Date, ByVal centersn As Integer) As List(Of ClassRunningRoadActivityReport)
        Try
            Dim cmdText As String = String.Format("SELECT     runningRoadLog.vehicleNo, COUNT(*) AS runCount,GroupInfo.GroupName 
FROM         GroupInfo INNER JOIN 
                      _Grouping ON GroupInfo.GroupID = _Grouping.GroupID INNER JOIN
                      Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN
                      runningRoadLog ON Vehicle.VehicleNO = runningRoadLog.vehicleNo
WHERE     (runningRoadLog.roadSn = - 1) AND (runningRoadLog.runningStatus = 3) AND (runningRoadLog.departTime >= '{0}') AND 
                      (runningRoadLog.arriveTime <= '{1}')
                      and  GroupInfo.CenterSN={2} 
GROUP BY runningRoadLog.vehicleNo, GroupInfo.CenterSN, GroupInfo.GroupName
ORDER BY runCount DESC", startTime, endTime, centersn)
            ' A query with no matching rows returns an empty list. Nothing is returned only after
            ' an exception, which lets callers tell the two cases apart.
            Dim outList As List(Of ClassRunningRoadActivityReport) = New List(Of ClassRunningRoadActivityReport)
            ' Using closes the reader before the list is returned, including when an exception is
            ' thrown while mapping rows.
            Using sqlReader As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdText, "ClassRunningRoadLogManager_ GetAutoCountByDate")
                While sqlReader.Read
                    Dim t = New ClassRunningRoadActivityReport
                    t.groupName = sqlReader("GroupName")
                    t.runCount = sqlReader("runCount")
                    t.vehicleNo = sqlReader("vehicleNo")
                    outList.Add(t)
                End While
            End Using
            Return outList
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadLogManager_ GetAutoCountByDate")
        End Try
        Return Nothing
    End Function
    Public Function GetCountByDateLogisticsCode(ByVal dbStr As String, ByVal startTime As Date, ByVal endTime As Date, ByVal centersn As Integer, ByVal logisticsCode As String, ByVal wtConsign As String) As List(Of ClassRunningRoadActivityReport)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetCountByDateLogisticsCode(sqlCon, startTime, endTime, centersn, logisticsCode, wtConsign)
            End Using
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadLogManager_ GetCountByDateLogisticsCode")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Counts completed runs per vehicle, group and route, taking the route name from runningRoad
    ''' through the task's roadSn. It uses roadSn &lt;&gt; -1 and strict bounds (&gt; and &lt;),
    ''' unlike GetAutoCountByDate. COUNT(DISTINCT sn) matters because the outer join to
    ''' runningRoadOrder can repeat a log row once for each order that shares the logistics code.
    ''' </summary>
    Public Function GetCountByDateLogisticsCode(ByVal sqlCon As IDbConnection, ByVal startTime As Date, ByVal endTime As Date, ByVal centersn As Integer, ByVal logisticsCode As String, ByVal wtConsign As String) As List(Of ClassRunningRoadActivityReport)
        Try
            Dim cmdText As String = String.Format("SELECT   runningRoadLog.vehicleNo, COUNT(DISTINCT runningRoadLog.sn) AS runCount, GroupInfo.GroupName, runningRoad.roadName
FROM      _Grouping INNER JOIN
                GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID INNER JOIN
                runningRoadLog INNER JOIN
                runningRoadTask ON runningRoadLog.taskNo = runningRoadTask.taskNo ON 
                _Grouping.VehicleSN = runningRoadTask.vehicleSn INNER JOIN
                runningRoad ON runningRoadTask.roadSn = runningRoad.sn LEFT OUTER JOIN
                runningRoadOrder ON runningRoadOrder.logisticsCode = runningRoadTask.logisticsCode
WHERE     (runningRoadLog.roadSn <> - 1) AND (runningRoadLog.runningStatus = 3) AND (runningRoadLog.departTime > '{0}') AND 
                      (runningRoadLog.arriveTime < '{1}')  and  GroupInfo.CenterSN={2}",
                                                  startTime, endTime, centersn)
            ' Microsoft.VisualBasic Trim returns an empty string for Nothing, so a missing filter
            ' is skipped instead of throwing.
            logisticsCode = Trim(logisticsCode)
            wtConsign = Trim(wtConsign)
            Dim whereList As List(Of String) = New List(Of String)

            If logisticsCode.Length > 0 Then
                whereList.Add(String.Format(" runningRoadTask.logisticsCode='{0}' ", SqlText(logisticsCode)))
            End If
            If wtConsign.Length > 0 Then
                whereList.Add(String.Format(" runningRoadOrder.wtConsignNo='{0}' ", SqlText(wtConsign)))
            End If
            If whereList.Count > 0 Then
                ' Each fragment carries its own leading and trailing spaces, so joining with a
                ' bare "and" still gives valid text. With both filters set, the text ends with
                ' "CenterSN=5 and  runningRoadTask.logisticsCode='L1' and
                ' runningRoadOrder.wtConsignNo='W1' ".
                cmdText = String.Format("{0} and {1}", cmdText, String.Join("and", whereList))
            End If

            ' GROUP BY is added only after every filter has been joined, because the WHERE
            ' conditions must come before it in the statement.
            Dim tmp As String = "GROUP BY runningRoadLog.vehicleNo,GroupInfo.GroupName,runningRoad.roadName ORDER BY runCount DESC"
            cmdText = String.Format("{0} {1}", cmdText, tmp)
            ' As in GetAutoCountByDate, no rows gives an empty list and an exception gives
            ' Nothing.
            Dim outList As List(Of ClassRunningRoadActivityReport) = New List(Of ClassRunningRoadActivityReport)
            Using sqlReader As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdText, "ClassRunningRoadLogManager_ GetCountByDateLogisticsCode")
                While sqlReader.Read
                    Dim t = New ClassRunningRoadActivityReport
                    t.groupName = sqlReader("GroupName")
                    t.runCount = sqlReader("runCount")
                    t.vehicleNo = sqlReader("vehicleNo")
                    t.roadName = sqlReader("roadName")
                    outList.Add(t)
                End While
            End Using
            Return outList
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadLogManager_ GetCountByDateLogisticsCode")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A one-shot connection wrapper. It returns Nothing after a logged failure.
    ''' </summary>
    Public Function GetListAll(ByVal dbStr As String, ByVal isContainsOver As Boolean) As List(Of ClassRunningRoadLog)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListAll(sqlCon, isContainsOver)
            End Using
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadLogManager_ GetListAll")
        End Try
        Return Nothing

    End Function
    Public Function GetListAll(ByVal sqlCon As IDbConnection, ByVal isContainsOver As Boolean) As List(Of ClassRunningRoadLog)

        Dim cmdText As String
        cmdText = String.Format("select * from RunningRoadLog ")
        ' When isContainsOver is False, only rows with isOver=0 are returned; when it is True, the
        ' whole table comes back unfiltered.
        If isContainsOver = False Then
            cmdText = String.Format("{0} where isOver=0", cmdText)
        End If
        Return (ModuleSql.GetListFromDataReader(Of ClassRunningRoadLog)(sqlCon, cmdText, "ClassRunningRoadLogManager_ GetListAll"))

    End Function
    ''' <summary>
    ''' The contractNo argument is passed into the wtConsignNo position of the inner overload, so it
    ''' filters on runningRoadOrder.wtConsignNo.
    ''' </summary>
    Public Function GetListBy(ByVal dbStr As String, ByVal roadName As String, ByVal vehicleNo As String, ByVal beginTime As Date, ByVal endTime As Date, _
                              ByVal departZone As String, ByVal dstZone As String, ByVal driver As String, ByVal taskNo As String, ByVal runningStatus As EnumRunningRoadStatus, ByVal contractNo As String, ByVal centersn As Integer) As List(Of ClassRunningRoadLog)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, roadName, vehicleNo, beginTime, endTime, departZone, dstZone, driver, taskNo, runningStatus, contractNo, centersn)
            End Using
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadLogManager_ GetListBy")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a search from the optional filters. Blank strings, an all-status value and a
    ''' non-increasing date range each switch their condition off. The INNER JOINs drop any log that
    ''' has no matching task, order or road. Each row also carries wtConsignNo, so DISTINCT still
    ''' returns one row for every distinct order number linked to a log.
    ''' </summary>
    Public Function GetListBy(ByVal sqlCon As IDbConnection, ByVal roadName As String, ByVal vehicleNo As String, ByVal beginTime As Date, ByVal endTime As Date, _
                              ByVal departZone As String, ByVal dstZone As String, ByVal driver As String, ByVal taskNo As String, ByVal runningStatus As EnumRunningRoadStatus, ByVal wtConsignNo As String, ByVal centersn As Integer) As List(Of ClassRunningRoadLog)
        Try
            Dim cmdText As String = String.Format("  SELECT distinct  runningRoadLog.*  ,
                runningRoadOrder.wtConsignNo as wtConsignNo
FROM    runningRoadLog   INNER JOIN runningRoadTask ON 
                runningRoadTask.taskNo = runningRoadLog.taskNo
                 INNER JOIN runningRoadOrder ON 
                runningRoadOrder.logisticsCode = runningRoadTask.logisticsCode
INNER JOIN      runningRoad ON runningRoadTask.roadSn = runningRoad.sn  ")
            ' A centersn of -1 keeps the base query. Any other value swaps in a query that adds
            ' the Vehicle and _Grouping joins and already ends in a where clause on that center.
            If centersn <> -1 Then
                cmdText = String.Format("SELECT distinct  runningRoadLog.*, runningRoadOrder.wtConsignNo 
FROM    runningRoadLog   INNER JOIN runningRoadTask ON 
                runningRoadTask.taskNo = runningRoadLog.taskNo
                 INNER JOIN runningRoadOrder ON 
                runningRoadOrder.logisticsCode = runningRoadTask.logisticsCode
                 INNER JOIN Vehicle on Vehicle.VehicleNO = runningRoadLog.vehicleNo 
               INNER JOIN  _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN
                runningRoad ON runningRoadTask.roadSn = runningRoad.sn 
where _Grouping.CenterSN={0}", centersn)
            End If
            Dim whereList As List(Of String) = New List(Of String)
            roadName = Trim(roadName)
            If roadName.Length > 0 Then
                ' A substring match: "North" finds "North Loop". Any % or _ typed by the user
                ' still acts as a LIKE wildcard, because SqlText escapes only quotes.
                whereList.Add(String.Format(" runningRoadLog.roadName like '%{0}%' ", SqlText(roadName)))
            End If
            vehicleNo = Trim(vehicleNo)
            If vehicleNo.Length > 0 Then
                whereList.Add(String.Format(" runningRoadLog.vehicleNo='{0}' ", SqlText(vehicleNo)))
            End If
            departZone = Trim(departZone)
            If departZone.Length > 0 Then
                whereList.Add(String.Format(" runningRoadLog.departZone='{0}' ", SqlText(departZone)))
            End If
            dstZone = Trim(dstZone)
            If dstZone.Length > 0 Then
                whereList.Add(String.Format(" runningRoadLog.dstZone='{0}' ", SqlText(dstZone)))
            End If

            driver = Trim(driver)
            If driver.Length > 0 Then
                whereList.Add(String.Format(" runningRoadLog.driver='{0}' ", SqlText(driver)))
            End If
            taskNo = Trim(taskNo)
            If taskNo.Length > 0 Then
                whereList.Add(String.Format(" runningRoadLog.taskNo='{0}' ", SqlText(taskNo)))
            End If

            Dim tmpRunningStatus As Integer = runningStatus
            ' The all-status value adds no condition; any other value is compared as its numeric
            ' enum value.
            If runningStatus <> EnumRunningRoadStatus.所有状态 Then
                whereList.Add(String.Format(" runningRoadLog.runningStatus={0} ", tmpRunningStatus))
            End If
            wtConsignNo = Trim(wtConsignNo)
            If wtConsignNo.Length > 0 Then
                whereList.Add(String.Format(" runningRoadOrder.wtConsignNo ='{0}' ", SqlText(wtConsignNo)))
            End If
            ' The date condition is added only when endTime is strictly later than beginTime.
            ' Equal dates, for example both left at their default, search every date. The range is
            ' inclusive and applies to createDate, not to the trip times.
            If endTime > beginTime Then
                whereList.Add(String.Format(" runningRoadLog.createDate>='{0}' and runningRoadLog.createDate<='{1}' ", beginTime, endTime))
            End If
            ' This condition is added on every call, so whereList is never empty and logs with a
            ' distance of zero are never returned.
            whereList.Add(String.Format(" runningRoadLog.distance<>0 ", wtConsignNo))
            If whereList.Count > 0 Then
                ' Picks the connector. The center query already contains a lowercase "where", so
                ' its filters follow with "and"; the base query gets its own "where". The check is
                ' case-sensitive.
                If cmdText.Contains("where") Then
                    cmdText = String.Format(" {0} and {1} ", cmdText, String.Join(" and ", whereList))
                Else
                    cmdText = String.Format(" {0} where {1} ", cmdText, String.Join(" and ", whereList))
                End If
            End If
            ' Rows are mapped by ModuleSql, and it is given the extra wtConsignNo column along
            ' with the log columns.
            Dim outList As List(Of ClassRunningRoadLog) = ModuleSql.GetListFromDataReader(Of ClassRunningRoadLog)(sqlCon, cmdText, "ClassRunningRoadLogManager_ GetListBy")
            Return outList
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadLogManager_ GetListBy")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Sets a single column on the row whose sn equals sn. colName is inserted into the statement
    ''' exactly as given, so it must be a real column of runningRoadLog. colVal is trimmed, escaped
    ''' and quoted, which leaves the database to convert the text to that column's type. The method
    ''' returns the affected count, or -1 after a logged failure.
    ''' </summary>
    Public Function UpdateByColumn(ByVal sqlCon As System.Data.IDbConnection, ByVal colName As String, ByVal colVal As String, ByVal sn As Integer) As Integer
        Try
            Dim cmdText As String = String.Format("UPDATE  runningRoadLog SET {0} ='{1}'  where sn={2}", colName, SqlText(Trim(colVal)), sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdText)
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, "ClassRunningRoadLogManager_ UpdateByColumn")
        End Try
        Return -1
    End Function
End Class
