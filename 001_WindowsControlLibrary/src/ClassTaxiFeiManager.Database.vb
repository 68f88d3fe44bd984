' Loads and saves TaxiFei rows, joined to Vehicle for the vehicle number, as ClassTaxiFei objects.
' Nearly every operation comes in two overloads: one takes a connection string, opens its own
' connection, delegates and disposes it; the other runs on an already open IDbConnection so
' several calls can share one connection. All queries pass their rows through GetClassFromReader,
' and the list methods drop rows it cannot map. Failures are logged with ClassMyLog and reported
' as Nothing for reads and -1 for writes rather than thrown. The private GetClassByFlag and
' GetListByFlag members only forward to the named methods to fill InterfaceSqlCommon.
Imports System.Data
Imports NetLibrary
Imports CommonDll
Partial Public Class ClassTaxiFeiManager

    ''' <summary>
    ''' The connection must be opened here because the IDbConnection overload never opens it; the
    ''' Using block disposes it whether the inner call returns or throws.
    ''' </summary>
    Public Function GetClassByTid(dbStr As String, tid As String) As ClassTaxiFei
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByTid(sqlCon, tid)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetClassByTid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Interface entry point: the flag argument is treated as a terminal id and forwarded
    ''' unchanged.
    ''' </summary>
    Private Function GetClassByFlag(dbStr As String, tid As String) As ClassTaxiFei Implements InterfaceSqlCommon(Of ClassTaxiFei).GetClassByFlag
        Return GetClassByTid(dbStr, tid)
    End Function


    Public Function GetClassByTid(sqlCon As IDbConnection, tid As String) As ClassTaxiFei
        Try
            ' Single quotes in the trimmed id are doubled, so A'1 is sent as 'A''1'. Because of
            ' the inner join, a TaxiFei row whose TID has no matching Vehicle.TerminalID is not
            ' found.
            Dim sqlStr As String = "SELECT     TaxiFei.*, Vehicle.VehicleNO  FROM         TaxiFei INNER JOIN  Vehicle ON TaxiFei.TID = Vehicle.TerminalID where TaxiFei.TID='" & Replace(Trim(tid), "'", "''") & "'"
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetClassByTid")
                ' Returns on the first row read, so if several rows match only the first is
                ' mapped; with no rows the loop ends and Nothing is returned.
                Do While r.Read()
                    Return GetClassFromReader(r)
                Loop
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetClassByTid")
        End Try
        Return Nothing
    End Function
    Private Function GetClassByFlag(sqlCon As IDbConnection, tid As String) As ClassTaxiFei Implements InterfaceSqlCommon(Of ClassTaxiFei).GetClassByFlag
        Return GetClassByTid(sqlCon, tid)
    End Function

    ''' <summary>
    ''' Maps the current row by column name, so every query feeding it must return all TaxiFei
    ''' columns plus VehicleNO. A missing column or a value that cannot convert to its property
    ''' throws, is logged and yields Nothing, which the list methods skip.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassTaxiFei Implements InterfaceSqlCommon(Of ClassTaxiFei).GetClassFromReader
        Try
            Return (New ClassTaxiFei With
            {.companyId = Trim(r.Item("companyId")),
            .yuE = r.Item("yuE"),
            .operateUser = Trim(r.Item("operateUser")),
            .oprDate = r.Item("oprDate"),
            .oprIp = r.Item("oprIp"),
            .tid = Trim(r.Item("tid")),
            .vno = Trim(r.Item("VehicleNO")),
            .ackCount = r.Item("ackCount")})
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing both when the connection cannot be opened and when the inner overload fails,
    ''' so callers cannot tell those cases apart.
    ''' </summary>
    Public Function GetListByCentersnTid(dbStr As String, centersn As Integer, tidList As String) As List(Of ClassTaxiFei)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersnTid(sqlCon, centersn, tidList)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetListByCentersnTid")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Lists the center's TaxiFei rows, optionally narrowed to a comma-separated terminal list; an
    ''' empty tidList means no terminal filter, while a Nothing tidList throws on Length and the
    ''' method returns Nothing. An empty list means no rows matched, Nothing means an error.
    ''' </summary>
    Public Function GetListByCentersnTid(sqlCon As IDbConnection, centersn As Integer, tidList As String) As List(Of ClassTaxiFei)
        Try
            Dim sqlStr As String = "SELECT     TaxiFei.*,vehicle.vehicleno  FROM   _Grouping INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN  TaxiFei ON Vehicle.TerminalID = TaxiFei.TID  WHERE     (_Grouping.CenterSN = " & centersn & ")"
            If tidList.Length > 0 Then
                Dim ss As String() = tidList.Split(",")
                Dim sb As String = ""
                For Each str As String In ss
                    ' Example: tidList "T1, T2" builds " or Vehicle.TerminalID='T1' or
                    ' Vehicle.TerminalID='T2'"; each piece is trimmed, and an empty piece, as in
                    ' "T1,,T2", still adds a condition on ''.
                    sb = sb & " or Vehicle.TerminalID='" & Replace(Trim(str), "'", "''") & "'"
                Next
                If sb.Length > 0 Then
                    ' Mid from position 4 drops the leading " or", and the surrounding parentheses
                    ' keep the OR terms inside the CenterSN condition instead of bypassing it.
                    sb = Mid(sb, 4)
                    sqlStr = sqlStr & " and (" & sb & ")"
                End If
            End If
            Dim lr As New List(Of ClassTaxiFei)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetListByCentersnTid")
                Do While r.Read()
                    Dim t As ClassTaxiFei = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        lr.Add(t)
                    End If
                Loop
            End Using
            Return lr
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetListByCentersnTid")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Interface overload taking an Integer: the value is used as a center number.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, centersn As Integer) As List(Of ClassTaxiFei) Implements InterfaceSqlCommon(Of ClassTaxiFei).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Same join as GetListByCentersnTid without a terminal filter, so it returns every TaxiFei row
    ''' reachable from the center's _Grouping vehicles.
    ''' </summary>
    Public Function GetListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassTaxiFei)
        Try
            Dim sqlStr As String = "SELECT     TaxiFei.*,vehicle.vehicleno  FROM         _Grouping INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN  TaxiFei ON Vehicle.TerminalID = TaxiFei.TID  WHERE     (_Grouping.CenterSN = " & centersn & ")"
            Dim lr As New List(Of ClassTaxiFei)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetListByCentersn")
                Do While r.Read()
                    Dim t As ClassTaxiFei = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        lr.Add(t)
                    End If
                Loop
            End Using
            Return lr
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassTaxiFei) Implements InterfaceSqlCommon(Of ClassTaxiFei).GetListByFlag
        Return GetListByCentersn(sqlCon, centersn)
    End Function

    Public Function GetListByCompanyId(dbStr As String, companyId As String) As List(Of ClassTaxiFei)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCompanyId(sqlCon, companyId)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetListByCompanyId")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The String-typed GetListByFlag overloads treat their argument as a company id, whereas the
    ''' Integer ones treat it as a center number.
    ''' </summary>
    Private Function GetListByFlag(dbStr As String, companyId As String) As List(Of ClassTaxiFei) Implements InterfaceSqlCommon(Of ClassTaxiFei).GetListByFlag
        Return GetListByCompanyId(dbStr, companyId)
    End Function


    Public Function GetListByUserName(dbStr As String, userName As String) As List(Of ClassTaxiFei)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByUserName(sqlCon, userName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetListByUserName")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Resolves the user's center through UserInfo.Centersn and then follows the same _Grouping and
    ''' Vehicle joins; an unknown user name gives an empty list, not Nothing.
    ''' </summary>
    Public Function GetListByUserName(sqlCon As IDbConnection, userName As String) As List(Of ClassTaxiFei)
        Try
            Dim sqlStr As String = "SELECT     TaxiFei.*,vehicle.vehicleno  FROM         UserInfo INNER JOIN _Grouping ON UserInfo.Centersn = _Grouping.CenterSN INNER JOIN Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN TaxiFei ON Vehicle.TerminalID = TaxiFei.TID WHERE     (UserInfo.UserName = '" & Replace(Trim(userName), "'", "''") & "')"
            Dim lr As New List(Of ClassTaxiFei)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetListByUserName")
                Do While r.Read()
                    Dim t As ClassTaxiFei = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        lr.Add(t)
                    End If
                Loop
            End Using
            Return lr
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetListByUserName")
        End Try
        Return Nothing
    End Function


    Public Function GetListByCompanyId(sqlCon As IDbConnection, companyId As String) As List(Of ClassTaxiFei)
        Try
            ' Filters on TaxiFei.companyid only; Vehicle is joined just to supply VehicleNO, so a
            ' TaxiFei row without a Vehicle match is left out.
            Dim sqlStr As String = "SELECT     TaxiFei.*, Vehicle.VehicleNO  FROM         TaxiFei INNER JOIN  Vehicle ON TaxiFei.TID = Vehicle.TerminalID where TaxiFei.companyid='" & Replace(Trim(companyId), "'", "''") & "'"
            Dim lr As New List(Of ClassTaxiFei)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetListByCompanyId")
                Do While r.Read()
                    Dim t As ClassTaxiFei = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        lr.Add(t)
                    End If
                Loop
            End Using
            Return lr
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetListByCompanyId")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag(sqlCon As IDbConnection, companyId As String) As List(Of ClassTaxiFei) Implements InterfaceSqlCommon(Of ClassTaxiFei).GetListByFlag
        Return GetListByCompanyId(sqlCon, companyId)
    End Function


    Public Function Insert(dbStr As String, t As ClassTaxiFei) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFei).Insert
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ Insert")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Writes only TID, companyId, yuE, operateUser, oprDate and oprIp, so ackCount is not set by
    ''' this statement. oprDate is always the current local time as yyyy-MM-dd HH:mm:ss in the
    ''' invariant culture, and t.oprDate is ignored. The result is whatever SqlExecuteNonQuery
    ''' returns, or -1 if building or running the statement throws.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassTaxiFei) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFei).Insert
        Try
            With t
                Dim sqlStr As String = "INSERT INTO TaxiFei " & _
                " (TID, companyId, yuE, operateUser, oprDate, oprIp) " & _
                "  VALUES  ('" & Replace(Trim(.tid), "'", "''") & "','" & Replace(Trim(.companyId), "'", "''") & "'," & .yuE & ",'" & Replace(Trim(.operateUser), "'", "''") & "','" & Now().ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "','" & Replace(Trim(.oprIp), "'", "''") & "')"
                Return SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function UpdateAckCount(dbStr As String, ackCount As Integer, tid As String) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateAckCount(sqlCon, ackCount, tid)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateAckCount")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Sets ackCount on every TaxiFei row with the trimmed tid; Update never writes ackCount, so
    ''' this is the only method here that changes it.
    ''' </summary>
    Public Function UpdateAckCount(sqlCon As IDbConnection, ackCount As Integer, tid As String) As Integer
        Try
            Dim sqlStr As String = "UPDATE    TaxiFei  SET  ackCount =" & ackCount & " where tid='" & Replace(Trim(tid), "'", "''") & "'"
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateAckCount")
        End Try
        Return -1
    End Function

    Public Function Update(dbStr As String, t As ClassTaxiFei) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFei).Update
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ Update")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Rewrites every field but ackCount for rows matching the trimmed tid, stamping oprDate with
    ''' the current time rather than t.oprDate. companyId is quoted but not trimmed, unlike the
    ''' other text fields.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassTaxiFei) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFei).Update
        Try
            With t
                Dim sqlStr As String = "UPDATE    TaxiFei  SET  yuE =" & .yuE & _
                ", operateUser ='" & Replace(Trim(t.operateUser), "'", "''") & "', oprDate ='" & Now().ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "', oprIp ='" & Replace(Trim(.oprIp), "'", "''") & "' ,companyid='" & Replace(t.companyId, "'", "''") & "' where tid='" & Replace(Trim(.tid), "'", "''") & "'"
                Return SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ Update")
        End Try
        Return -1
    End Function

End Class
