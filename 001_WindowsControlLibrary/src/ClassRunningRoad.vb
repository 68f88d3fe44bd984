' Maps runningRoad rows to ClassRunningRoad objects and back by building SQL text and handing it
' to ModuleSql to run or read. ClassRunningRoadManager implements the common data interface, and
' several interface members forward to named lookups such as GetClassBySn and GetListByCentersn.
' Methods taking a connection string open and dispose their own connection, then delegate to the
' overload that takes an open IDbConnection, so a caller that already holds a connection can make
' several calls on it. String values are embedded after SqlQuote, while numbers are formatted
' straight into the text. The Try-wrapped methods log failures and return Nothing or -1 instead of
' throwing.
Imports System.Data
Imports System.Data.SqlClient
Imports NetLibrary
Imports CommonDll

Public Class ClassRunningRoadManager
    Implements InterfaceSqlCommonNew(Of ClassRunningRoad)

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a '...' literal; for example O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Shared Function SqlQuote(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassRunningRoad) Implements InterfaceSqlCommonNew(Of ClassRunningRoad).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassRunningRoad)(sqlConn, cmdTxt, tag)
    End Function

    ''' <summary>
    ''' Removes the row whose sn matches, keyed by the bare integer rather than an object; there is
    ''' no Try here, so database errors reach the caller.
    ''' </summary>
    Public Function DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassRunningRoad).DeleteByFlag
        Dim sqlStr As String = String.Format("delete from runningRoad where sn={0}", sn)
        Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
    End Function


    ''' <summary>
    ''' Interface lookup by route code text; the private integer overload further down serves the sn
    ''' form of the same interface member.
    ''' </summary>
    Public Function GetClassByFlag(sqlCon As IDbConnection, routeCode As String) As ClassRunningRoad Implements InterfaceSqlCommonNew(Of ClassRunningRoad).GetClassByFlag
        Dim sqlStr As String = String.Format("select * from runningRoad where routeCode='{0}'", SqlQuote(routeCode))
        Return ModuleSql.GetClassFromDataReader(Of ClassRunningRoad)(sqlCon, sqlStr, "ClassRunningRoadManager_ GetClassByRouteCode")
    End Function

    ''' <summary>
    ''' Finds the road a logistics code runs on by joining through runningRoadTask.roadSn; distinct
    ''' collapses several task rows for the same road into one row.
    ''' </summary>
    Public Function GetClassByLogisticsCode(sqlCon As IDbConnection, logisticsCode As String) As ClassRunningRoad
        Dim sqlStr As String = String.Format("SELECT  distinct runningRoad.* 
FROM      runningRoad INNER JOIN
                runningRoadTask ON runningRoad.sn = runningRoadTask.roadSn
where runningRoadTask.logisticsCode='{0}'", SqlQuote(logisticsCode))
        Return ModuleSql.GetClassFromDataReader(Of ClassRunningRoad)(sqlCon, sqlStr, "ClassRunningRoadManager_ GetClassByLogisticsCode")
    End Function


    ''' <summary>
    ''' Zones are integers formatted straight into the text, so no quoting is needed.
    ''' </summary>
    Public Function GetClassByZone(sqlCon As IDbConnection, departZone As Integer, dstZone As Integer) As ClassRunningRoad
        Dim sqlStr As String = String.Format("select * from runningroad where departZone={0} and dstZone={1}", departZone, dstZone)
        Return ModuleSql.GetClassFromDataReader(Of ClassRunningRoad)(sqlCon, sqlStr, "ClassRunningRoadManager_ GetClassByZone")
    End Function


    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassRunningRoad
        Dim sqlStr As String = String.Format("select * from runningRoad where sn={0}", sn)
        Return ModuleSql.GetClassFromDataReader(Of ClassRunningRoad)(sqlCon, sqlStr, "ClassRunningRoadManager_ GetClassBySn")
    End Function

    ''' <summary>
    ''' Private, so it is reachable only through the interface, where it answers the integer form of
    ''' GetClassByFlag with an sn lookup.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As IDbConnection, sn As Integer) As ClassRunningRoad Implements InterfaceSqlCommonNew(Of ClassRunningRoad).GetClassByFlag
        Return Me.GetClassBySn(sqlCon, sn)
    End Function

    ''' <summary>
    ''' Picks the newest road of one centre by createDate; because Update stamps createDate with the
    ''' current time, a recently edited road also counts as newest here.
    ''' </summary>
    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassRunningRoad Implements InterfaceSqlCommonNew(Of ClassRunningRoad).GetLast
        Dim sqlStr As String = String.Format("select top 1 * from runningRoad where centersn={0} order by createDate desc", centersn)
        Return Me.GetClassFromReader(sqlCon, sqlStr, "ClassCardIdManager_ GetLast")
    End Function

    Public Function GetClassFromReader(r As IDataReader) As ClassRunningRoad Implements InterfaceSqlCommonNew(Of ClassRunningRoad).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassRunningRoad)(r, "ClassRunningRoadManager_ GetClassFromReader")
    End Function

    ''' <summary>
    ''' Builds the INSERT from trimmed property values; sn is not in the column list. createDate and
    ''' isOver are written as their text inside quotes. Returns what SqlExecuteNonQuery gives, or -1
    ''' after logging if anything throws.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassRunningRoad) As Integer Implements InterfaceSqlCommonNew(Of ClassRunningRoad).Insert
        Try
            Dim isOverByte As Byte = ModuleConvert.ConvertBooleanToByte(t.isOver)
            With t
                Dim sqlStr As String = String.Format("INSERT INTO runningRoad 
                (roadName, lineSnListStr, departZone, dstZone, 
maxSpeed, plDistance, maxRunTime, stayOutTime, memo, 
createDate, centersn,isOver,routeCode,workZoneList,attendanceZoneList)
 VALUES   ('{0}', '{1}', {2}, {3}, {4}, 
 {5}, {6}, {7}, '{8}', '{9}', {10}, 
 '{11}', '{12}','{13}','{14}')", SqlQuote(Trim(.roadName)), SqlQuote(Trim(.lineSnListStr)), .departZone, .dstZone,
                                  .maxSpeed, .plDistance, .maxRunTime, .stayOutTime, SqlQuote(Trim(.memo)),
                                  Trim(.createDate), .centersn, Trim(.isOver), SqlQuote(Trim(.routeCode)), SqlQuote(Trim(.workZoneList)), SqlQuote(Trim(.attendanceZoneList)))

                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites every column of the row whose sn matches. createDate is set to Now rather than
    ''' t.createDate, so each update moves the row's date forward. Returns -1 after logging on any
    ''' failure.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassRunningRoad) As Integer Implements InterfaceSqlCommonNew(Of ClassRunningRoad).Update
        Try
            With t
                Dim isOverByte As Byte = ModuleConvert.ConvertBooleanToByte(t.isOver)
                Dim sqlStr As String = String.Format("UPDATE  runningRoad
SET         roadName ='{0}', lineSnListStr ='{1}',  departZone ={2}, dstZone ={3}, 
maxSpeed ={4}, plDistance ={5}, maxRunTime ={6}, stayOutTime ={7}, memo ='{8}', 
createDate ='{9}', centersn ={10},isOver='{11}',routeCode='{12}',workZoneList='{13}',
attendanceZoneList='{14}' where sn={15}", SqlQuote(Trim(.roadName)), SqlQuote(Trim(.lineSnListStr)), .departZone, .dstZone,
                                          .maxSpeed, .plDistance, .maxRunTime, .stayOutTime, SqlQuote(Trim(.memo)),
                                          Now(), .centersn, .isOver, SqlQuote(Trim(.routeCode)), SqlQuote(Trim(.workZoneList)), SqlQuote(Trim(.attendanceZoneList)), .sn)

                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Only t.sn is used to pick the row; errors propagate because there is no Try.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassRunningRoad) As Integer Implements InterfaceSqlCommonNew(Of ClassRunningRoad).Delete
        With t
            Dim sqlStr As String = String.Format("delete from runningRoad where sn={0}", .sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        End With
    End Function

    Public Function GetClassFromReader(sqlConn As System.Data.IDbConnection, cmdTxt As String, tag As String) As ClassRunningRoad Implements InterfaceSqlCommonNew(Of ClassRunningRoad).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassRunningRoad)(sqlConn, cmdTxt, tag)
    End Function

    ''' <summary>
    ''' Opens its own connection, disposed by Using on return or error, and delegates; Nothing means
    ''' either the connection or the query failed.
    ''' </summary>
    Public Function GetListByUser(dbStr As String, isContainsOver As Boolean, ui As ClassUserInfo) As List(Of ClassRunningRoad)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByUser(sqlCon, isContainsOver, ui)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadManager_ GetListByUser")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Chooses the query by walking the user's roles in order. Each matching role replaces the
    ''' query built so far, so the last matching role wins, except that a system, management or
    ''' audit role stops the loop at once with the unfiltered join. A user with no matching role
    ''' keeps the default unfiltered join.
    ''' </summary>
    Public Function GetListByUser(sqlCon As IDbConnection, isContainsOver As Boolean, ui As ClassUserInfo) As List(Of ClassRunningRoad)
        Try
            Dim sqlStr As String = String.Format("SELECT distinct  runningRoad.* 
FROM      runningRoad INNER JOIN
                runningRoadOrder ON runningRoad.routeCode = runningRoadOrder.routeCode ")

            For Each userTypeTmp As EnumUserRoleType In ui.userRole.roleTypeList
                Select Case userTypeTmp
                    ' Owners see roads whose orders belong to their organisation code.
                    Case EnumUserRoleType.业主角色
                        sqlStr = String.Format("SELECT  distinct   runningRoad.* 
FROM      runningRoad INNER JOIN
                runningRoadOrder ON runningRoad.routeCode = runningRoadOrder.routeCode
 where runningRoadOrder.clientOrgCode='{0}'", SqlQuote(ui.OrgCode))
                    ' Carriers see roads whose cached destination centre list holds their CenterSN
                    ' as a whole number. Wrapping the list in '#' gives the [^0-9] guards a
                    ' character at both ends: for the list 3,12 the text #3,12# matches centre 12
                    ' through ,12# and centre 3 through #3, but not centre 2, since the 2 there
                    ' follows a digit.
                    Case EnumUserRoleType.承运商角色
                        sqlStr = String.Format("SELECT  distinct   runningRoad.* 
FROM      runningRoadOrder INNER JOIN
                runningRoad ON runningRoadOrder.runningRoadSn = runningRoad.sn INNER JOIN
                runningRoadCache ON runningRoadOrder.logisticsCode = runningRoadCache.logisticsCode
where  ('#' + runningRoadCache.dstCentersnStr + '#') like '%[^0-9]{0}[^0-9]%'", SqlQuote(Convert.ToString(ui.CenterSN)))
                    ' These roles see every road; Exit For keeps a later role in the list from
                    ' narrowing the query again.
                    Case EnumUserRoleType.系统角色, EnumUserRoleType.管理人员角色, EnumUserRoleType.审核角色
                        sqlStr = String.Format("SELECT  distinct   runningRoad.* 
FROM      runningRoad INNER JOIN
                runningRoadOrder ON runningRoad.routeCode = runningRoadOrder.routeCode", ui.OrgCode)
                        Exit For
                    ' Drivers see roads reached through tasks assigned to their phone number.
                    Case EnumUserRoleType.驾驶员角色
                        sqlStr = String.Format("SELECT  distinct   runningRoad.*                 
FROM      runningRoad INNER JOIN
                runningRoadOrder ON runningRoad.routeCode = runningRoadOrder.routeCode INNER JOIN
                runningRoadTask ON runningRoadOrder.logisticsCode = runningRoadTask.logisticsCode
 where runningRoadTask.driverPhone='{0}'", SqlQuote(ui.Phone))
                    ' These roles leave the query untouched, so the one from an earlier role, or
                    ' the default, stays in force.
                    Case EnumUserRoleType.库房主管角色
                    Case EnumUserRoleType.物资专责角色
                    Case EnumUserRoleType.派车角色
                    Case EnumUserRoleType.费用录入角色
                End Select
            Next
            ' Appends the open-road filter. The check looks for the lowercase word where, which
            ' the owner, carrier and driver queries contain, so the filter joins with and there
            ' and adds a new where clause to the default and unfiltered queries.
            If Not isContainsOver Then
                If sqlStr.Contains("where") Then
                    sqlStr = String.Format(" {0} and runningRoad.isOver=0 ", sqlStr)
                Else
                    sqlStr = String.Format(" {0} where runningRoad.isOver=0 ", sqlStr)
                End If
            End If
            Return ModuleSql.GetListFromDataReader(Of ClassRunningRoad)(sqlCon, sqlStr, "ClassRunningRoadManager_ GetListByUser")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadManager_ GetListByUser")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same own-connection wrapper as GetListByUser, returning Nothing on any failure.
    ''' </summary>
    Public Function GetListAll(dbStr As String, isContainsOver As Boolean) As List(Of ClassRunningRoad)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListAll(sqlCon, isContainsOver)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadManager_ GetListAll")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every road, or only those with isOver=0 when isContainsOver is False.
    ''' </summary>
    Public Function GetListAll(sqlCon As IDbConnection, isContainsOver As Boolean) As List(Of ClassRunningRoad)
        Try
            Dim sqlStr As String = String.Format("select * from runningRoad ")
            If Not isContainsOver Then
                sqlStr = String.Format("{0} where isOver=0", sqlStr)
            End If
            Return ModuleSql.GetListFromDataReader(Of ClassRunningRoad)(sqlCon, sqlStr, "ClassRunningRoadManager_ GetListAll")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadManager_ GetListAll")
        End Try
        Return Nothing
    End Function

    Public Function GetListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassRunningRoad)
        Dim sqlStr As String = String.Format("select * from runningRoad where centersn={0}", centersn)
        Return ModuleSql.GetListFromDataReader(Of ClassRunningRoad)(sqlCon, sqlStr, "ClassRunningRoadManager_ GetListByCentersn")
    End Function

    ''' <summary>
    ''' Private interface implementation; through the interface, GetListByFlag lists the roads of
    ''' one centre.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassRunningRoad) Implements InterfaceSqlCommonNew(Of ClassRunningRoad).GetListByFlag
        Return Me.GetListByCentersn(sqlCon, centersn)
    End Function

    Public Function GetClassByCentersnRoadName(dbStr As String, centersn As Integer, roadName As String) As ClassRunningRoad
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByCentersnRoadName(sqlCon, centersn, roadName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRunningRoadManager_ GetClassByCentersnRoadName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' roadName is trimmed before matching, as Insert and Update trim it when storing.
    ''' </summary>
    Public Function GetClassByCentersnRoadName(sqlCon As IDbConnection, centersn As Integer, roadName As String) As ClassRunningRoad
        Dim sqlStr As String = String.Format("select * from runningRoad where centersn={0} and roadName='{1}'", centersn, SqlQuote(Trim(roadName)))
        Return ModuleSql.GetClassFromDataReader(Of ClassRunningRoad)(sqlCon, sqlStr, "ClassRunningRoadManager_ GetClassByCentersnRoadName")
    End Function
End Class

''' <summary>
''' Holds one runningRoad row; the property names match the column names used in the manager's SQL.
''' </summary>
Public Class ClassRunningRoad
    Public Sub New()
        ' -1 marks sn, centersn and both zones as not yet set. The string properties declared with
        ' initializers below are already filled before this body runs.
        centersn = -1
        createDate = Now()
        departZone = -1
        dstZone = -1
        maxRunTime = 0
        maxSpeed = 0
        memo = ""
        plDistance = 0
        roadName = ""
        sn = -1
        stayOutTime = 0
        lineSnListStr = ""
        isOver = False
    End Sub
    Public Property attendanceZoneList As String = ""
    Public Property workZoneList As String = ""
    Public Property isOver As Boolean
    Public Property routeCode As String = ""


    Public Property lineSnListStr As String
    Public Property sn As Integer
    Public Property roadName As String
    Public Property departZone As Integer
    Public Property dstZone As Integer
    Public Property maxSpeed As Integer
    Public Property plDistance As Integer
    Public Property maxRunTime As Integer
    Public Property stayOutTime As Integer
    Public Property memo As String
    Public Property createDate As Date
    Public Property centersn As Integer
End Class
