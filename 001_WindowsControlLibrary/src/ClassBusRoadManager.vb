' Reads and writes bus routes in the busRoad table, and defines the route entity plus two runtime
' variants. Every query is built as text with String.Format: string values go through SqlText and
' Trim and sit inside quotes, while numbers are written bare. The text is then handed to the
' ModuleSql reader helpers or to SqlExecuteNonQuery. The write methods log any exception and
' return -1 instead of throwing. The interface's flag lookups are routed here: an integer flag
' means a station, a string flag means a creator, and the class flag means an sn.
Imports NetLibrary
Imports CommonDll

Public Class ClassBusRoadManager
    Implements InterfaceSqlCommonNew(Of ClassBusRoad)
    ''' <summary>
    ''' Doubles each single quote so the value cannot close the quoted SQL literal it is placed in;
    ''' for example, a'b becomes a''b.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassBusRoad) Implements InterfaceSqlCommonNew(Of ClassBusRoad).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassBusRoad)(sqlConn, cmdTxt, tag)
    End Function
    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassBusRoad Implements InterfaceSqlCommonNew(Of ClassBusRoad).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassBusRoad)(sqlConn, cmdTxt, tag)
    End Function
    ''' <summary>
    ''' Maps the current row of a reader the caller already has open, with a fixed tag instead of
    ''' one supplied by the caller.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassBusRoad Implements InterfaceSqlCommonNew(Of ClassBusRoad).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassBusRoad)(r, "ClassBusRoadManager_ GetClassFromReader")
    End Function
    ''' <summary>
    ''' createDate comes from Now, not from t.createDate, so the stored time is the moment of
    ''' insert. The result is the value returned by SqlExecuteNonQuery, or -1 after logging when
    ''' building or running the command throws.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassBusRoad) As Integer Implements InterfaceSqlCommonNew(Of ClassBusRoad).Insert
        Try
            With t
                Dim cmdTxt As String = String.Format("INSERT INTO busRoad
                (name, beginTime, endTime, interval, fee, payDesc, createDate, creator,
startPos, endPos, totalSites, distance, tag)
VALUES   ('{0}','{1}','{2}',{3},{4},'{5}','{6}','{7}',
'{8}','{9}',{10},{11},'{12}')", SqlText(Trim(.name)), SqlText(.beginTime), SqlText(Trim(.endTime)), .interval, .fee, SqlText(Trim(.payDesc)), Now, SqlText(Trim(.creator)), SqlText(Trim(.startPos)), SqlText(Trim(.endPos)), .totalSites, .distance, SqlText(Trim(.tag)))
                Return SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusRoadManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The row is matched by t.sn alone, and createDate is overwritten with Now on every update, so
    ''' the original creation time is not kept.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassBusRoad) As Integer Implements InterfaceSqlCommonNew(Of ClassBusRoad).Update
        Try
            With t
                Dim cmdTxt As String = String.Format("UPDATE  busRoad
SET         name ='{0}', beginTime ='{1}', endTime ='{2}', interval ={3}, 
fee ={4}, payDesc ='{5}', createDate ='{6}', creator ='{7}',
 startPos ='{8}', endPos ='{9}', totalSites ={10}, 
 distance ={11}, tag ='{12}' where sn={13}", SqlText(Trim(.name)), SqlText(Trim(.beginTime)), SqlText(Trim(.endTime)), .interval, .fee, SqlText(Trim(.payDesc)), Now, SqlText(Trim(.creator)), SqlText(Trim(.startPos)), SqlText(Trim(.endPos)), .totalSites, .distance, SqlText(Trim(.tag)), .sn)
                Return SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusRoadManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Only t.sn is read, so a ClassBusRoad holding just the sn is enough to delete a row.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassBusRoad) As Integer Implements InterfaceSqlCommonNew(Of ClassBusRoad).Delete
        Try
            With t
                Dim cmdTxt As String = String.Format("delete from  busRoad  where sn={0}", .sn)
                Return SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusRoadManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The join through busRoadStation returns routes linked to the given station; a route linked
    ''' to that station more than once appears once per link row.
    ''' </summary>
    Public Function GetListByFlag(sqlCon As IDbConnection, stationSn As Integer) As List(Of ClassBusRoad) Implements InterfaceSqlCommonNew(Of ClassBusRoad).GetListByFlag
        Dim cmdTxt As String = String.Format("SELECT   busRoad.* FROM      busRoad INNER JOIN
                busRoadStation ON busRoad.sn = busRoadStation.roadSn
where busRoadStation.stationSn={0}", stationSn)
        Return GetListFromReader(sqlCon, cmdTxt, "ClassBusRoadManager_ GetListByRoadStation")
    End Function
    ''' <summary>
    ''' The creator is matched as a substring, so "ab" matches "cab" and "abc". A blank value trims
    ''' to '%%' and matches every row with a non-null creator.
    ''' </summary>
    Public Function GetListByCreator(ByVal sqlCon As IDbConnection, ByVal creator As String) As List(Of ClassBusRoad)
        Dim cmdTxt As String = String.Format("select * from busRoad where creator like'%{0}%'", SqlText(Trim(creator)))
        Return GetListFromReader(sqlCon, cmdTxt, "ClassBusRoadManager_ GetListByCreator")
    End Function
    ''' <summary>
    ''' Private implementation of the interface's string-flag lookup; it is reachable only through
    ''' the interface and forwards to the creator search.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, creator As String) As List(Of ClassBusRoad) Implements InterfaceSqlCommonNew(Of ClassBusRoad).GetListByFlag
        Return GetListByCreator(sqlCon, creator)
    End Function
    ''' <summary>
    ''' Finds the route linked to a vehicle through busRoadVehicle; when several links exist,
    ''' GetClassFromReader decides which single row is returned.
    ''' </summary>
    Public Function GetClassByVehicleSn(ByVal sqlCon As IDbConnection, ByVal vehiclesn As Integer) As ClassBusRoad
        Dim cmdTxt As String = String.Format("SELECT   busRoad.* 
FROM      busRoad INNER JOIN
                busRoadVehicle ON busRoad.sn = busRoadVehicle.roadSn
where  busRoadVehicle.vehicleSn={0}", vehiclesn)
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassBusRoadManager_ GetClassByVehicleSn")
    End Function

    Public Function GetClassById(ByVal sqlCon As IDbConnection, ByVal id As Integer) As ClassBusRoad
        Dim cmdTxt As String = String.Format("select * from busRoad where sn={0}", id)
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassBusRoadManager_ GetClassById")
    End Function

    ''' <summary>
    ''' Private implementation of the interface's class lookup; the flag is treated as the route sn.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As IDbConnection, id As Integer) As ClassBusRoad Implements InterfaceSqlCommonNew(Of ClassBusRoad).GetClassByFlag
        Return GetClassById(sqlCon, id)
    End Function

    ''' <summary>
    ''' Orders by createDate descending so top 1 is the newest matching row. The integer is written
    ''' inside quotes and compared as text against creator. Any exception is logged and Nothing is
    ''' returned.
    ''' </summary>
    Public Function GetLast(ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As ClassBusRoad Implements InterfaceSqlCommonNew(Of ClassBusRoad).GetLast
        Try
            Dim cmdTxt As String = String.Format("select top 1 * from busRoad where creator='{0}' order by createDate desc", centersn)
            Return GetClassFromReader(sqlCon, cmdTxt, "ClassBusRoadManager_ GetLast")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusRoadManager_ GetLast")
        End Try
        Return Nothing
    End Function
End Class
''' <summary>
''' String properties start empty rather than Nothing, so Trim, SqlText and Split in this file do
''' not meet null for values left unset.
''' </summary>
Public Class ClassBusRoad
    Public Sub New()

    End Sub
    Public Property percent As Double
    Public Property startPos As String = ""
    ''' <summary>
    ''' Parses beginTime and endTime as "H:mm" and checks whether the current minute lies between
    ''' them, both ends inclusive. For example, "06:30" to "22:00" gives True at 07:15 and False at
    ''' 22:01. A value without a colon leaves its bound at 00:00. A non-numeric part makes CInt
    ''' throw, which is swallowed, so the result is False.
    ''' </summary>
    Public ReadOnly Property isRun As Boolean
        Get
            Try
                Dim arry As String() = beginTime.Split(":")
                Dim starttm As TimeSpan = Nothing
                If arry.Length >= 2 Then
                    starttm = New TimeSpan(CInt(arry(0)), CInt(arry(1)), 0)
                End If
                Dim endtm As TimeSpan = Nothing
                arry = endTime.Split(":")
                If arry.Length >= 2 Then
                    endtm = New TimeSpan(CInt(arry(0)), CInt(arry(1)), 0)
                End If
                ' Seconds are dropped so the check works at minute resolution, and the whole end
                ' minute still counts as running.
                Dim nowtm As New TimeSpan(Now.Hour, Now.Minute, 0)
                If nowtm >= starttm AndAlso nowtm <= endtm Then Return True
            Catch ex As Exception
            End Try
            Return False
        End Get
    End Property
    Public Property endPos As String = ""
    Public Property totalSites As Integer = 0
    Public Property distance As Integer = 0
    Public Property tag As String = ""
    Public Property sn As Integer
    Public Property name As String = ""
    Public Property beginTime As String = ""
    Public Property endTime As String = ""
    Public Property interval As Integer = 0
    Public Property fee As Decimal = 0.0
    Public Property payDesc As String = ""
    ''' <summary>
    ''' The default is the time the object is constructed, not a stored time.
    ''' </summary>
    Public Property createDate As Date = Now
    Public Property creator As String = ""
End Class

''' <summary>
''' Extends a route with per-vehicle runtime data (tid, vno, state, distance, stations, position,
''' direction) that has no column in the Insert or Update statements.
''' </summary>
Public Class ClassBusRoadExt
    Inherits ClassBusRoad
    Public Sub New()

    End Sub
    Public Property tid As String = ""
    Public Property vno As String = ""
    Public Property busState As EnumBusRunningState = EnumBusRunningState.未知
    Public Property dis As Double
    Public Property stationList As New List(Of ClassBusStation)
    Public Property current As Integer = -1
    Public Property isReverse As Boolean
    ''' <summary>
    ''' Builds a ClassBusRoadExtSimple by copying scalar fields and converting each station with its
    ''' own ToSimple. startPos, endPos, totalSites, distance and tag are not copied, so they keep
    ''' the defaults of the new object.
    ''' </summary>
    Public Function ToSimple() As ClassBusRoadExtSimple
        Dim obj As New ClassBusRoadExtSimple
        With obj
            .beginTime = beginTime
            .busState = busState
            .createDate = createDate
            .creator = creator
            .current = current
            .dis = dis
            .endTime = endTime
            .fee = fee
            .interval = interval
            .isReverse = isReverse
            .name = name
            .payDesc = payDesc
            .sn = sn
            .current = current
            For Each it In stationList
                .stationList.Add(it.ToSimple)
            Next
            .tid = tid
            .vno = vno
            .percent = percent
        End With
        Return obj
    End Function
End Class
''' <summary>
''' Mirrors ClassBusRoadExt, but its station list holds ClassBusStationSimple items produced by
''' ToSimple.
''' </summary>
Public Class ClassBusRoadExtSimple
    Inherits ClassBusRoad
    Public Sub New()

    End Sub
    Public Property tid As String = ""
    Public Property vno As String = ""
    Public Property busState As EnumBusRunningState = EnumBusRunningState.未知
    Public Property dis As Double
    Public Property stationList As New List(Of ClassBusStationSimple)
    Public Property current As Integer = -1
    Public Property isReverse As Boolean
End Class
