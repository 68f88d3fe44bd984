' Reads and writes rows of the serviceEvalInfo table as ClassServiceEvalInfo objects by building
' SQL text and passing it to shared helpers. GetListFromDataReader and GetClassFromDataReader map
' result rows to objects, and SqlExecuteNonQuery runs inserts, updates and deletes. Every query
' joins Vehicle, so each result carries the site's VehicleNO as evalSiteName. Every method except
' the first GetListBy takes a connection from the caller; that overload opens and disposes its own
' connection and then delegates to the second.
Imports System.Data
Imports NetLibrary
Imports System.Data.SqlClient
Imports CommonDll

Public Class ClassServiceEvalInfoManager
    Implements InterfaceSqlCommonNew(Of ClassServiceEvalInfo)

    ''' <summary>
    ''' Opens a connection from dbStr and runs the filtered query through the overload below,
    ''' disposing the connection when the Using block ends; any exception is logged and Nothing is
    ''' returned instead of a list.
    ''' </summary>
    Public Function GetListBy(dbStr As String, evalMan As String, evalSite As String, evalObjectList As List(Of Integer), startDate As Date, endDate As Date, evalLevel As EnumPingJiaQi, flag As String) As List(Of ClassServiceEvalInfo)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetListBy(sqlCon, evalMan, evalSite, evalObjectList, startDate, endDate, evalLevel, flag)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassServiceEvalInfoManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    Public Function GetListBy(sqlCon As IDbConnection, evalMan As String, evalSite As String, evalObjectList As List(Of Integer), startDate As Date, endDate As Date, evalLevel As EnumPingJiaQi, flag As String) As List(Of ClassServiceEvalInfo)
        ' The inner join drops any evaluation whose evalSite has no matching Vehicle.TerminalID,
        ' so such rows never appear in any result.
        Dim cmdTxt As String =
        "SELECT     serviceEvalInfo.*, Vehicle.VehicleNO AS evalSiteName  FROM        
 serviceEvalInfo INNER JOIN  Vehicle ON serviceEvalInfo.evalSite = Vehicle.TerminalID"

        ' Each non-empty filter adds one condition, and the conditions are joined with AND. An
        ' empty string or empty list means no filter, so the string arguments must not be Nothing.
        Dim whereStr As New List(Of String)
        If evalMan.Length > 0 Then
            ' Single quotes are doubled so the value stays inside its SQL string literal, e.g.
            ' O'Neil becomes 'O''Neil'.
            whereStr.Add(String.Format("serviceEvalInfo.evalMan='{0}'", evalMan.Replace("'", "''")))
        End If
        If evalSite.Length > 0 Then
            whereStr.Add(String.Format("serviceEvalInfo.evalSite='{0}'", evalSite.Replace("'", "''")))
        End If
        If evalObjectList.Count > 0 Then
            whereStr.Add(String.Format("serviceEvalInfo.evalObject in ({0})", String.Join(",", evalObjectList)))
        End If
        If flag.Length > 0 Then
            whereStr.Add(String.Format("serviceEvalInfo.flag='{0}'", flag.Replace("'", "''")))
        End If
        ' Dates filter only when endDate is strictly later than startDate. Equal dates, or an end
        ' before the start, leave dates unfiltered. Both bounds are inclusive and written in an
        ' invariant culture format.
        If Not startDate = endDate And endDate >= startDate Then
            whereStr.Add(String.Format("serviceEvalInfo.evalDate>='{0}' and serviceEvalInfo.evalDate<='{1}'", startDate.ToString("yyyy-MM-dd'T'HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), endDate.ToString("yyyy-MM-dd'T'HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)))
        End If

        ' A level of 99 skips the level filter; any other level is compared by its numeric value.
        If Not evalLevel = 99 Then
            Dim evalLevelInt As Integer = evalLevel
            whereStr.Add(String.Format("serviceEvalInfo.evalLevel={0}", evalLevelInt))
        End If
        ' With no conditions, the bare joined query returns every row.
        If whereStr.Count > 0 Then
            cmdTxt = String.Format("{0} where {1}", cmdTxt, String.Join(" and ", whereStr))
        End If

        Return Me.GetListFromReader(sqlCon, cmdTxt, "ClassServiceEvalInfoManager_ GetListBy")
    End Function

    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassServiceEvalInfo) Implements InterfaceSqlCommonNew(Of ClassServiceEvalInfo).GetListFromReader
        Return GetListFromDataReader(Of ClassServiceEvalInfo)(sqlConn, cmdTxt, tag)
    End Function

    ''' <summary>
    ''' Trims evalMan before matching, unlike GetListBy, and fills the interface's GetListByFlag
    ''' member.
    ''' </summary>
    Public Function GetListByEvalMan(sqlCon As IDbConnection, evalMan As String) As List(Of ClassServiceEvalInfo) Implements InterfaceSqlCommonNew(Of ClassServiceEvalInfo).GetListByFlag
        Dim cmdTxt As String =
        String.Format("SELECT     serviceEvalInfo.*, Vehicle.VehicleNO AS evalSiteName  FROM        
 serviceEvalInfo INNER JOIN  Vehicle ON serviceEvalInfo.evalSite = Vehicle.TerminalID  
where serviceEvalInfo.evalMan='{0}'", Trim(evalMan).Replace("'", "''"))
        Return Me.GetListFromReader(sqlCon, cmdTxt, "ClassServiceEvalInfoManager_ GetListByEvalMan")
    End Function

    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassServiceEvalInfo Implements InterfaceSqlCommonNew(Of ClassServiceEvalInfo).GetClassByFlag
        Dim cmdTxt As String =
        String.Format("SELECT     serviceEvalInfo.*, Vehicle.VehicleNO AS evalSiteName  FROM        
 serviceEvalInfo INNER JOIN  Vehicle ON serviceEvalInfo.evalSite = Vehicle.TerminalID
where serviceEvalInfo.sn={0}", sn)
        Return Me.GetClassFromReader(sqlCon, cmdTxt, "ClassServiceEvalInfoManager_ GetClassBySn")
    End Function

    ''' <summary>
    ''' Returns only the joined row with the latest evalDate.
    ''' </summary>
    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassServiceEvalInfo Implements InterfaceSqlCommonNew(Of ClassServiceEvalInfo).GetLast
        Dim cmdTxt As String =
        "SELECT   top 1  serviceEvalInfo.*, Vehicle.VehicleNO AS evalSiteName  FROM        
 serviceEvalInfo INNER JOIN  Vehicle ON serviceEvalInfo.evalSite = Vehicle.TerminalID
order by serviceEvalInfo.evalDate desc"
        Return Me.GetClassFromReader(sqlCon, cmdTxt, "ClassServiceEvalInfoManager_ GetClassBySn")
    End Function

    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassServiceEvalInfo Implements InterfaceSqlCommonNew(Of ClassServiceEvalInfo).GetClassFromReader
        Return GetClassFromDataReader(Of ClassServiceEvalInfo)(sqlConn, cmdTxt, tag)
    End Function

    ''' <summary>
    ''' Maps a row from a reader supplied by the caller instead of running a query of its own.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassServiceEvalInfo Implements InterfaceSqlCommonNew(Of ClassServiceEvalInfo).GetClassFromReader
        Return GetClassFromDataReader(Of ClassServiceEvalInfo)(r, "ClassServiceEvalInfoManager_ GetListByEvalMan")
    End Function

    Public Function Insert(sqlCon As IDbConnection, t As ClassServiceEvalInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassServiceEvalInfo).Insert
        With t
            ' Converting to Integer writes the enum's numeric value, because formatting the enum
            ' directly would insert its name.
            Dim evalLevelInt As Integer = .evalLevel
            ' evalDate is stamped with the current time, ignoring any date set on t, and sn is not
            ' supplied in the column list.
            Dim cmdTxt As String =
        String.Format("INSERT INTO serviceEvalInfo 
(evalSite, evalObject, evalMan, evalContent, evalLevel, evalDate,flag) 
VALUES     ('{0}','{1}','{2}','{3}',
{4},'{5}','{6}')", Trim(.evalSite).Replace("'", "''"), Trim(.evalObject).Replace("'", "''"), Trim(.evalMan).Replace("'", "''"), Trim(.evalContent).Replace("'", "''"), evalLevelInt, Now(), Trim(.flag).Replace("'", "''"))
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        End With
    End Function

    Public Function Update(sqlCon As IDbConnection, t As ClassServiceEvalInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassServiceEvalInfo).Update
        With t
            Dim evalLevelInt As Integer = .evalLevel
            ' Overwrites every listed column of the row whose sn equals t.sn, and resets evalDate
            ' to the current time.
            Dim cmdTxt As String =
        String.Format("UPDATE    serviceEvalInfo 
SET evalSite ='{0}', evalObject ='{1}', evalMan ='{2}', 
evalContent ='{3}', evalLevel ={4}, evalDate ='{5}',flag='{6}' where sn={7}", Trim(.evalSite).Replace("'", "''"), Trim(.evalObject).Replace("'", "''"), Trim(.evalMan).Replace("'", "''"), Trim(.evalContent).Replace("'", "''"), evalLevelInt, Now(), Trim(.flag).Replace("'", "''"), .sn)
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        End With
    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassServiceEvalInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassServiceEvalInfo).Delete
        ' Only t.sn is used; the other fields of t are ignored. DeleteByFlag runs the same
        ' statement from a bare sn.
        Dim cmdTxt As String = String.Format("delete from serviceEvalInfo where sn={0}", t.sn)
        Return SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function

    Public Function DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassServiceEvalInfo).DeleteByFlag
        Dim cmdTxt As String = String.Format("delete from serviceEvalInfo where sn={0}", sn)
        Return SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function

End Class
