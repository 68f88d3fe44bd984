' Reads and writes SQL Server tables for FiveData documents (carrier, driver, load and arrival
' fields), their FiveDetailData line items, ZenriRenProject rows, ZenriRenUser rows, GroupInfo
' rows and a ZenriRenDailySample table, mapping reader rows onto the matching Class objects. Most
' operations come as a pair: the overload taking a connection string opens and disposes its own
' connection and delegates to the overload taking an already open SqlConnection, which does the
' work. FiveData queries go through GetFiveDataByCmdTxt and GetFiveDataFromReader, and each
' resulting record is then filled with its line items through GetFiveDetailDataByDocNumber and
' GetFiveDetailDataCommon. Exceptions are logged as Critical through My.Application.Log and not
' rethrown, so commands report failure as -1 and queries as Nothing. Text values are placed
' between single quotes after SqlText doubles any quote inside them.
Imports System.Data.SqlClient
Namespace ZenriRen
Public Class ClassZenriRenManager
    ''' <summary>
    ''' Contract lookup used by GetFiveDataCountReport to attach a contract to each project, keyed
    ''' by the project name.
    ''' </summary>
    Private contractManager As New ClassZenriRenContractManager
    ''' <summary>
    ''' Group helper whose GetGroupInfoFromReader turns GroupInfo reader rows into ClassGroup
    ''' objects for GetGroupListByProjectName.
    ''' </summary>
    Private groupManager As New ClassGroupManager

    ''' <summary>
    ''' Connection-string overload. It opens a fresh connection, hands it to the SqlConnection
    ''' overload and disposes it on the way out. A bad connection string or an unreachable server is
    ''' caught here, and the method returns -1.
    ''' </summary>
    Public Function ZenriRenDailyReportSampleRemoveAll(ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                ' Returning from inside Using still disposes the connection, so the truncate
                ' result is handed back after the connection is closed.
                Return ZenriRenDailyReportSampleRemoveAll(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZenriRenDailyReportSampleRemoveAll")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The caller owns the connection and must have opened it. TRUNCATE removes every row of
    ''' ZenriRenDailySample in one statement rather than row by row.
    ''' </summary>
    Public Function ZenriRenDailyReportSampleRemoveAll(ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try

            Dim cmdTxt As String = "truncate table ZenriRenDailySample"
            Return SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZenriRenDailyReportSampleRemoveAll")
        End Try
        Return -1
    End Function
    Public Function ZenriRenDailyReportSampleAdd(ByVal dbStr As String, ByVal gwd As ClassZenriRenDailyReport) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return ZenriRenDailyReportSampleAdd(sqlConn, gwd)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZenriRenDailyReportSampleAdd")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Each text column is trimmed before SqlText doubles its quotes. A project_no of " A'1 " is
    ''' therefore written as 'A''1'. rowIndex goes in as a bare number without quotes. Only these
    ''' five columns are written, so the other report fields are not stored in the sample table.
    ''' </summary>
    Public Function ZenriRenDailyReportSampleAdd(ByVal sqlConn As SqlClient.SqlConnection, ByVal gwd As ClassZenriRenDailyReport) As Integer
        Try
            With gwd
                Dim cmdTxt As String = "INSERT INTO ZenriRenDailySample " + _
                  "(" + _
                  "rowIndex, " + _
                  "project_no, " + _
                  "Rcv_name, " + _
                  "machine_model, " + _
                  "blade_model) VALUES (" + _
                  CStr(.rowIndex) & ",'" & _
                   SqlText(Trim(.project_no)) & "','" & _
                   SqlText(Trim(.Rcv_Name)) & "','" & _
                   SqlText(Trim(.machine_model)) & "','" & _
                   SqlText(Trim(.blade_model)) & "')"

                Return SqlExecuteNonQuery(sqlConn, cmdTxt)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZenriRenDailyReportSampleAdd")

        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns Nothing when the connection cannot be opened; otherwise it returns whatever the
    ''' SqlConnection overload returns.
    ''' </summary>
    Public Function ZenrirenDailyReportSampleGetList(ByVal dbStr As String) As List(Of ClassZenriRenDailyReport)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return ZenrirenDailyReportSampleGetList(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZenrirenDailyReportSampleGetList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns an empty list, not Nothing, when the sample table has no rows. This differs from the
    ''' project and group lookups below, which turn an empty result into Nothing. Only the five
    ''' stored columns are read back; every other property of each report keeps the value it gets on
    ''' construction.
    ''' </summary>
    Public Function ZenrirenDailyReportSampleGetList(ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassZenriRenDailyReport)
        Try
            Dim cmdTxt As String = "select * from ZenriRenDailySample"
            Dim returnList As New List(Of ClassZenriRenDailyReport)
            ' The Using closes the reader before the list is returned, which leaves the caller's
            ' connection free for the next command.
            Using r As SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "ZenrirenDailyReportSampleGetList")
                While r.Read
                    Dim gwd As New ClassZenriRenDailyReport
                    With gwd
                        .rowIndex = r.Item("rowIndex")
                        .project_no = r.Item("project_no")
                        .Rcv_Name = r.Item("Rcv_Name")
                        .machine_model = r.Item("machine_model")
                        .blade_model = r.Item("blade_model")
                    End With
                    returnList.Add(gwd)
                End While
            End Using
            Return returnList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZenrirenDailyReportSampleGetList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds one count report per project whose name equals projName exactly. Each report carries
    ''' the first contract found under that project name and every FiveData record whose receiver
    ''' name contains the project name. The result is Nothing when no project matches or when
    ''' building every report failed.
    ''' </summary>
    Public Function GetFiveDataCountReport(ByVal projName As String, ByVal sqlConn As SqlConnection) As List(Of ClassFiveDataCountReport)
        Try

            Dim fiveDataCountReportList As New List(Of ClassFiveDataCountReport)
            ' Several ZenriRenProject rows can share a name, so this can produce more than one
            ' report. A Nothing result skips the loop and falls through to the final Return
            ' Nothing.
            Dim gpList As List(Of ClassZenriRenProject) = GetProjectByProjectNameExact(projName, sqlConn)
            If gpList IsNot Nothing Then
                For Each gp As ClassZenriRenProject In gpList

                    ' A per-project Try lets one failing project be logged under
                    ' GetFiveDataCountReport1 while the remaining projects are still processed.
                    Try

                        Dim fiveDataCounReport As New ClassFiveDataCountReport
                        fiveDataCounReport.ProjName = gp.project_name
                        ' The project name is passed as the contract's Rcv_Name, so contracts are
                        ' matched by name and not by project number.
                        Dim contractList As List(Of ClassZenriRenContract) = contractManager.GetClassListByRcv_Name(sqlConn, gp.project_name)
                        If contractList IsNot Nothing Then
                            ' Only the first contract is kept. An empty but non-Nothing list makes
                            ' this index throw, and the inner Catch then leaves the project out of
                            ' the result.
                            fiveDataCounReport.Contract = contractList(0)
                        End If
                        ' The FiveData lookup uses a LIKE substring match. A project named "North"
                        ' also collects records for a receiver named "North Hill".
                        Dim fiveDataList As List(Of ClassFiveData) = GetFiveDataByRcvName(gp.project_name, sqlConn)
                        fiveDataCounReport.FiveDataList = fiveDataList
                        fiveDataCountReportList.Add(fiveDataCounReport)
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataCountReport1")
                    End Try
                Next
                ' An empty list is turned into Nothing, so callers test for Nothing rather than
                ' for Count = 0.
                If fiveDataCountReportList.Count > 0 Then
                    Return fiveDataCountReportList
                Else
                    Return Nothing
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataCountReport")
        End Try
        Return Nothing
    End Function
    Public Function GetFiveDataCountReport(ByVal projName As String, ByVal dbStr As String) As List(Of ClassFiveDataCountReport)
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataCountReport(projName, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataCountReport")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Copies one grid row into a daily report by looking up each cell by column name. A missing
    ''' column throws, and so does a cell value that cannot convert to its property's type. Either
    ''' case makes the whole row yield Nothing instead of a partly filled report.
    ''' </summary>
    Public Function ConvertDGRow2DailyReportClasss(ByVal r As DataGridViewRow) As ClassZenriRenDailyReport
        Try

            Dim dailyReport As New ClassZenriRenDailyReport
            With dailyReport
                .bladeArrBefCurMth = r.Cells.Item("bladeArrBefCurMth").Value
                .bladeArrCurMth = r.Cells.Item("bladeArrCurMth").Value
                .bladeBefCurMth = r.Cells.Item("bladeBefCurMth").Value
                .bladeInCurMth = r.Cells.Item("bladeInCurMth").Value
                .bladePlanInCurMth = r.Cells.Item("bladePlanInCurMth").Value
                .currentYearPlanQty = r.Cells.Item("currentYearPlanQty").Value
                .lastYearArriveQty = r.Cells.Item("lastYearArriveQty").Value
                .machine_model = r.Cells.Item("machine_model").Value
                .blade_model = r.Cells.Item("blade_model").Value
                .memo = r.Cells.Item("memo").Value
                .motorArrBefCurMth = r.Cells.Item("motorArrBefCurMth").Value
                .motorArrCurMth = r.Cells.Item("motorArrCurMth").Value
                .motorBefCurMth = r.Cells.Item("motorBefCurMth").Value
                .motorInCurMth = r.Cells.Item("motorInCurMth").Value
                .motorPlanInCurMth = r.Cells.Item("motorPlanInCurMth").Value
                .numOfTansWarehouse = r.Cells.Item("numOfTansWarehouse").Value
                .project_no = r.Cells.Item("project_no").Value
                .quantity = r.Cells.Item("quantity").Value
                .Rcv_Name = r.Cells.Item("Rcv_Name").Value
                .rotorArrBefCurMth = r.Cells.Item("rotorArrBefCurMth").Value
                .rotorArrCurMth = r.Cells.Item("rotorArrCurMth").Value
                .rotorBefCurMth = r.Cells.Item("rotorBefCurMth").Value
                .rotorInCurMth = r.Cells.Item("rotorInCurMth").Value
                .rotorPlanInCurMth = r.Cells.Item("rotorPlanInCurMth").Value
                .rowIndex = r.Cells.Item("rowIndex").Value
                .turbinArrBefCurMth = r.Cells.Item("turbinArrBefCurMth").Value
                .turbinArrCurMth = r.Cells.Item("turbinArrCurMth").Value
                .turbinBefCurMth = r.Cells.Item("turbinBefCurMth").Value
                .turbinInCurMth = r.Cells.Item("turbinInCurMth").Value
                .turbinPlanInCurMth = r.Cells.Item("turbinPlanInCurMth").Value
                .turbinArrPlan = r.Cells.Item("turbinArrPlan").Value
                .rotorArrPlan = r.Cells.Item("rotorArrPlan").Value
                .motorArrPlan = r.Cells.Item("motorArrPlan").Value
                .bladeArrPlan = r.Cells.Item("bladeArrPlan").Value
                .contractSn = r.Cells.Item("contractSn").Value

                ' createDate and monthReportDate are taken from the grid as they stand; nothing
                ' here sets them to the current time.
                .createDate = r.Cells.Item("createDate").Value
                .monthReportDate = r.Cells.Item("monthReportDate").Value
            End With

            Return dailyReport
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertDGRow2DailyReportClasss")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Copies one grid row into an online report, looking up each cell by column name. Any missing
    ''' column or failed conversion logs the error under the tag "ConvertDGRow2Class" and returns
    ''' Nothing for the whole row.
    ''' </summary>
    Public Function ConvertDGRow2OnlineReportClass(ByVal r As DataGridViewRow) As ClassZenriRenOnlineReport
        Try

            Dim onlineReport As New ClassZenriRenOnlineReport
            With onlineReport
                .rowIndex = r.Cells.Item("rowIndex").Value
                .Rcv_Name = r.Cells.Item("Rcv_Name").Value
                .blade_model = r.Cells.Item("blade_model").Value
                .machine_model = r.Cells.Item("machine_model").Value
                .Batch_Number = r.Cells.Item("Batch_Number").Value
                .Serial_Number = r.Cells.Item("Serial_Number").Value
                .item_desc = r.Cells.Item("item_desc").Value
                .Load_Amount = r.Cells.Item("Load_Amount").Value
                .Carrier_Name = r.Cells.Item("Carrier_Name").Value
                .Car_Card_Number = r.Cells.Item("Car_Card_Number").Value
                .Driver_Phone = r.Cells.Item("Driver_Phone").Value
                .Arrive_Date = r.Cells.Item("Arrive_Date").Value
                .Arrive_Address = r.Cells.Item("Arrive_Address").Value
                .Load_Date = r.Cells.Item("Load_Date").Value
                .beginDate = r.Cells.Item("beginDate").Value
                .Rcv_Address = r.Cells.Item("Rcv_Address").Value
                .Req_Pick_Time = r.Cells.Item("Req_Pick_Time").Value
                .gpsDate = r.Cells.Item("gpsDate").Value
                .gpsAddr = r.Cells.Item("gpsAddr").Value
                ' The yes/no text in the grid goes through ConvertYesNoToBoolean before it reaches
                ' the Boolean property. is_solve below uses the same path.
                .is_Normal = ConvertYesNoToBoolean(r.Cells.Item("is_Normal").Value)
                .abnormal_explain = r.Cells.Item("abnormal_explain").Value
                .is_solve = ConvertYesNoToBoolean(r.Cells.Item("is_solve").Value)
                .measure_plan = r.Cells.Item("measure_plan").Value
                .act_arrival_time = r.Cells.Item("act_arrival_time").Value
                .act_discharge_time = r.Cells.Item("act_discharge_time").Value
                .act_on_way_time = r.Cells.Item("act_on_way_time").Value
                .press_time = r.Cells.Item("press_time").Value
                ' CType does not check that the number is a defined member of
                ' EnumZenriRenCategory_Type, so an unknown code is carried through unchanged.
                .category_type = CType(r.Cells.Item("category_type").Value, EnumZenriRenCategory_Type)
                .Doc_number = r.Cells.Item("Doc_number").Value
                .memo = r.Cells.Item("memo").Value
                .dischargeMan = r.Cells.Item("dischargeMan").Value
                .area = r.Cells.Item("area").Value

            End With
            Return onlineReport
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertDGRow2Class")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the most recently created FiveData record scanned with this begin IMEI, or Nothing
    ''' when none exists. Its detail list is not loaded.
    ''' </summary>
    Public Function GetLastestFiveDataByBeginImei(ByVal BeginImei As String, ByVal sqlConn As SqlConnection) As ClassFiveData
        Try
            ' TOP 1 with ORDER BY createdate DESC picks the newest row. If two rows share a
            ' createdate, the order between them is left to the server.
            Dim cmdTxt As String = "select top 1 *  from fivedata where beginImei='" & SqlText(BeginImei) & "' " _
                & " order by createdate desc"
            Dim fdList As List(Of ClassFiveData) = GetFiveDataByCmdTxt(sqlConn, cmdTxt)
            ' If GetFiveDataByCmdTxt failed and returned Nothing, reading Count throws. The Catch
            ' logs it and the method returns Nothing.
            If fdList.Count > 0 Then
                Return fdList(0)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastestFiveDataByBeginImei")
        End Try
        Return Nothing
    End Function
    Public Function GetLastestFiveDataByBeginImei(ByVal BeginImei As String, ByVal dbStr As String) As ClassFiveData
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetLastestFiveDataByBeginImei(BeginImei, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastestFiveDataByBeginImei")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same lookup as the begin-IMEI version, but keyed on the driver's phone number. It returns
    ''' the newest record for that phone or Nothing.
    ''' </summary>
    Public Function GetLastestFiveDataByDriverPhone(ByVal driverPhone As String, ByVal sqlConn As SqlConnection) As ClassFiveData
        Try
            Dim cmdTxt As String = "select top 1 *  from fivedata where driver_Phone='" & SqlText(driverPhone) & "' " _
                & " order by createdate desc"
            Dim fdList As List(Of ClassFiveData) = GetFiveDataByCmdTxt(sqlConn, cmdTxt)
            If fdList.Count > 0 Then
                Return fdList(0)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastestFiveDataByDriverPhone")
        End Try
        Return Nothing
    End Function
    Public Function GetLastestFiveDataByDriverPhone(ByVal driverPhone As String, ByVal dbStr As String) As ClassFiveData
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetLastestFiveDataByDriverPhone(driverPhone, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastestFiveDataByDriverPhone")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Collects every FiveData record whose receiver name contains rcvName anywhere, then loads the
    ''' line items of each one. An empty rcvName gives LIKE '%%', which matches every row with a
    ''' non-null receiver name.
    ''' </summary>
    Public Function GetFiveDataByRcvName(ByVal rcvName As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveData)
        Try

            Dim cmdTxt As String = "select * from FiveData  where rcv_name like '%" & SqlText(rcvName) & "%'"
            Dim fdList As List(Of ClassFiveData) = GetFiveDataByCmdTxt(sqlConn, cmdTxt)
            ' This runs one extra detail query per record on the same connection. That works only
            ' because GetFiveDataByCmdTxt has already closed its reader, since a SqlConnection
            ' without multiple active result sets allows one open reader at a time.
            For Each fd As ClassFiveData In fdList
                Dim fddList As List(Of ClassFiveDetailData) = GetFiveDetailDataByDocNumber(fd.Doc_Number, sqlConn)
                ' GetFiveDetailDataCommon returns Nothing for a record with no line items. In that
                ' case the record keeps the FiveDetailDataList it was constructed with.
                If fddList IsNot Nothing Then
                    fd.FiveDetailDataList = fddList
                End If
            Next
            Return fdList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByRcvName")
        End Try
        Return Nothing
    End Function
    Public Function GetFiveDataByRcvName(ByVal rcvName As String, ByVal dbStr As String) As List(Of ClassFiveData)
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataByRcvName(rcvName, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByRcvName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the records still in progress: those in the Created, BeginScaned, Loosing or
    ''' ArrivedAcked states, plus EndScaned records whose endDate falls within the last 24 hours.
    ''' Each record is then filled with its line items.
    ''' </summary>
    Public Function GetFiveDataByState(ByVal sqlConn As SqlConnection) As List(Of ClassFiveData)
        Try
            ' The states are written as their byte values. The time window is built from Now, so a
            ' call at 10:00 includes records ended after 10:00 on the previous day and before the
            ' moment of the call. The dates are turned into text with the current culture's
            ' format, so the server must be able to parse that format.
            Dim cmdTxt As String = "select * from FiveData  where currentState=" & CByte(EnumFiveDataState.Created) _
           & " or currentState=" & CByte(EnumFiveDataState.BeginScaned) _
           & " or currentState=" & CByte(EnumFiveDataState.Loosing) _
           & " or currentState=" & CByte(EnumFiveDataState.ArrivedAcked) _
           & " or ( currentState=" & CByte(EnumFiveDataState.EndScaned) & " and endDate>'" & DateAdd(DateInterval.Day, -1, Now) & "' and endDate < '" & Now & "')"
            Dim fdList As List(Of ClassFiveData) = GetFiveDataByCmdTxt(sqlConn, cmdTxt)
            For Each fd As ClassFiveData In fdList
                Dim fddList As List(Of ClassFiveDetailData) = GetFiveDetailDataByDocNumber(fd.Doc_Number, sqlConn)
                If fddList IsNot Nothing Then
                    fd.FiveDetailDataList = fddList
                End If
            Next
            Return fdList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByState")
        End Try
        Return Nothing
    End Function
    Public Function GetFiveDataByState(ByVal workState As EnumFiveDataState, ByVal dbStr As String) As List(Of ClassFiveData)
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataByState(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByState")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the records created between startDate and endDate, both ends inclusive, optionally
    ''' narrowed to one state, and loads the line items of each.
    ''' </summary>
    Public Function GetFiveDataByDate(ByVal startDate As Date, ByVal endDate As Date, ByVal workState As EnumFiveDataState, ByVal sqlConn As SqlConnection) As List(Of ClassFiveData)
        Try
            ' The Date values are turned into text in the current culture's format. A date with no
            ' time part stands for midnight, so an endDate with no time excludes records created
            ' later on that day.
            Dim cmdTxt As String = "select * from FiveData  where createdate>='" & startDate & "' and createDate<='" & endDate & "'"
            ' Parse receives the enum's numeric value as text and returns the matching member, so
            ' state ends up equal to the byte value of workState. A member whose value is 3
            ' becomes "3" and then the byte 3.
            Dim state As Byte = [Enum].Parse(GetType(EnumFiveDataState), CByte(workState))
            Select Case workState
                Case EnumFiveDataState.ArrivedAcked, EnumFiveDataState.BeginScaned, EnumFiveDataState.Created, EnumFiveDataState.EndScaned, EnumFiveDataState.Loosing
                    cmdTxt += " and currentState=" & state
                ' Any adds no state filter. Any other value not listed above, NotEnd among them,
                ' also falls through unfiltered.
                Case EnumFiveDataState.Any
            End Select

            Dim fdList As List(Of ClassFiveData) = GetFiveDataByCmdTxt(sqlConn, cmdTxt)
            For Each fd As ClassFiveData In fdList
                Dim fddList As List(Of ClassFiveDetailData) = GetFiveDetailDataByDocNumber(fd.Doc_Number, sqlConn)
                If fddList IsNot Nothing Then
                    fd.FiveDetailDataList = fddList
                End If
            Next
            Return fdList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByDate")
        End Try
        Return Nothing
    End Function
    Public Function GetFiveDataByDate(ByVal startDate As Date, ByVal endDate As Date, ByVal workState As EnumFiveDataState, ByVal dbStr As String) As List(Of ClassFiveData)
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataByDate(startDate, endDate, workState, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByDate")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Runs a FiveData query and maps each row through GetFiveDataFromReader. Rows that fail to map
    ''' come back as Nothing and are skipped. The result is an empty list when no rows match and
    ''' Nothing when the command itself fails.
    ''' </summary>
    Private Function GetFiveDataByCmdTxt(ByVal sqlConn As SqlClient.SqlConnection, ByVal cmdTxt As String, Optional ByVal p0 As String = Nothing) As List(Of ClassFiveData)
        Try
            Dim fiveDataList As New List(Of ClassFiveData)
            Dim cmd As New SqlCommand(cmdTxt, sqlConn)
            ' The @p0 parameter is bound only when a value is given. Of the callers shown, only
            ' the Car_Card_Number search uses it, and its query text must then contain @p0.
            If p0 IsNot Nothing Then cmd.Parameters.AddWithValue("@p0", p0)
            ' The reader is closed by the Using before the list is returned. The per-record detail
            ' queries in the callers depend on this.
            Using r As SqlDataReader = cmd.ExecuteReader()
                While r.Read
                    Dim fd As ClassFiveData = GetFiveDataFromReader(r)
                    If fd IsNot Nothing Then
                        fiveDataList.Add(fd)
                    End If
                End While
            End Using
            Return fiveDataList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByCmdTxt")
        End Try
        Return Nothing
    End Function
    Public Function GetFiveDataByDocNumberLike(ByVal DocNumber As String, ByVal dbStr As String, ByVal searchType As EnumZenriRenSearchType) As List(Of ClassFiveData)
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataByDocNumberLike(DocNumber, sqlConn, searchType)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByDocNumberLike")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Searches FiveData by a substring of the field chosen by searchType. The parameter named
    ''' Doc_Number holds the search text whatever the field. Each match is then filled with its line
    ''' items.
    ''' </summary>
    Public Function GetFiveDataByDocNumberLike(ByVal Doc_Number As String, ByVal sqlConn As SqlClient.SqlConnection, ByVal searchType As EnumZenriRenSearchType) As List(Of ClassFiveData)
        Try

            Dim cmdTxt As String = "select * from FiveData  where Doc_Number like '%" & SqlText(Trim(Doc_Number)) & "%'"
            ' Only Car_Card_Number, Arrive_Site_Name and projName replace the query. Every other
            ' search type keeps the Doc_Number match built above.
            Select Case searchType
                Case EnumZenriRenSearchType.Car_Card_Number
                    ' The plate search binds its text as @p0, with the % wildcards added in the
                    ' call below, instead of embedding it in the command text.
                    cmdTxt = "select * from FiveData  where Car_Card_Number like @p0"

                Case EnumZenriRenSearchType.Doc_Number

                Case EnumZenriRenSearchType.Arrive_Site_Name
                    cmdTxt = "select * from FiveData  where Rcv_Site_Name like '%" & SqlText(Trim(Doc_Number)) & "%'"

                Case EnumZenriRenSearchType.projName
                    cmdTxt = "select * from FiveData  where Rcv_Name like '%" & SqlText(Trim(Doc_Number)) & "%'"

            End Select

            ' For a plate search the argument becomes "%" & trimmed text & "%", so "A12" is bound
            ' as "%A12%". For every other type Nothing is passed and no parameter is added.
            Dim fdList As List(Of ClassFiveData) = GetFiveDataByCmdTxt(sqlConn, cmdTxt, If(searchType = EnumZenriRenSearchType.Car_Card_Number, "%" & Trim(Doc_Number) & "%", Nothing))
            For Each fd As ClassFiveData In fdList
                Dim fddList As List(Of ClassFiveDetailData) = GetFiveDetailDataByDocNumber(fd.Doc_Number, sqlConn)
                If fddList IsNot Nothing Then
                    fd.FiveDetailDataList = fddList
                End If
            Next
            Return fdList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByDocNumberLike")
        End Try
        Return Nothing
    End Function
    Public Function GetFiveDataByDocNumberExact(ByVal DocNumber As String, ByVal dbStr As String) As List(Of ClassFiveData)
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataByDocNumberExact(DocNumber, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByDocNumberExact")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Exact Doc_Number match on the trimmed value, returned as a list since more than one row can
    ''' share the number. Each record is filled with its line items.
    ''' </summary>
    Public Function GetFiveDataByDocNumberExact(ByVal Doc_Number As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveData)
        Try

            Dim cmdTxt As String = "select * from FiveData  where Doc_Number ='" & SqlText(Trim(Doc_Number)) & "'"
            Dim fdList As List(Of ClassFiveData) = GetFiveDataByCmdTxt(sqlConn, cmdTxt)
            For Each fd As ClassFiveData In fdList
                Dim fddList As List(Of ClassFiveDetailData) = GetFiveDetailDataByDocNumber(fd.Doc_Number, sqlConn)
                If fddList IsNot Nothing Then
                    fd.FiveDetailDataList = fddList
                End If
            Next
            Return fdList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByDocNumberExact")
        End Try
        Return Nothing
    End Function

    Public Function GetFiveDataByHeaderId(ByVal Header_Id As String, ByVal workState As EnumFiveDataState, ByVal dbStr As String) As List(Of ClassFiveData)
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataByHeaderId(Header_Id, workState, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByHeaderId")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the records whose Header_Id equals the given value, optionally narrowed to one
    ''' state. Header_Id is compared without trimming, unlike the Doc_Number lookups.
    ''' </summary>
    Public Function GetFiveDataByHeaderId(ByVal Header_Id As String, ByVal workState As EnumFiveDataState, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveData)
        Try
            Dim cmdTxt As String = "select * from FiveData  where Header_Id='" & SqlText(Header_Id) & "'"
            Dim state As Byte = [Enum].Parse(GetType(EnumFiveDataState), CByte(workState))
            Select Case workState
                Case EnumFiveDataState.ArrivedAcked, EnumFiveDataState.BeginScaned, EnumFiveDataState.Created, EnumFiveDataState.EndScaned, EnumFiveDataState.Loosing
                    cmdTxt += " and currentState=" & state
                Case EnumFiveDataState.Any
            End Select

            Dim fdList As List(Of ClassFiveData) = GetFiveDataByCmdTxt(sqlConn, cmdTxt)
            For Each fd As ClassFiveData In fdList
                Dim fddList As List(Of ClassFiveDetailData) = GetFiveDetailDataByDocNumber(fd.Doc_Number, sqlConn)
                If fddList IsNot Nothing Then
                    fd.FiveDetailDataList = fddList
                End If
            Next
            Return fdList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByHeaderId")
        End Try
        Return Nothing
    End Function

    Public Function GetFiveDataByVno(ByVal vno As String, ByVal workState As EnumFiveDataState, ByVal dbStr As String) As List(Of ClassFiveData)
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataByVno(vno, workState, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByVno")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the records for one plate number (Car_Card_Number equal to vno), optionally narrowed
    ''' by state, and loads the line items of each.
    ''' </summary>
    Public Function GetFiveDataByVno(ByVal vno As String, ByVal workState As EnumFiveDataState, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveData)
        Try
            Dim cmdTxt As String = "select * from FiveData  where Car_Card_Number='" & SqlText(vno) & "'"
            Dim state As Byte = [Enum].Parse(GetType(EnumFiveDataState), CByte(workState))
            Select Case workState
                Case EnumFiveDataState.ArrivedAcked, EnumFiveDataState.BeginScaned, EnumFiveDataState.Created, EnumFiveDataState.EndScaned, EnumFiveDataState.Loosing
                    cmdTxt += " and currentState=" & state
                Case EnumFiveDataState.Any
                ' NotEnd is expanded to three literal state numbers rather than enum members, so
                ' changing the enum's values does not change this filter.
                Case EnumFiveDataState.NotEnd
                    cmdTxt += " and (currentState =0 or currentState =1 or  currentState =6)"
            End Select


            Dim fdList As List(Of ClassFiveData) = GetFiveDataByCmdTxt(sqlConn, cmdTxt)
            For Each fd As ClassFiveData In fdList
                Dim fddList As List(Of ClassFiveDetailData) = GetFiveDetailDataByDocNumber(fd.Doc_Number, sqlConn)
                If fddList IsNot Nothing Then
                    fd.FiveDetailDataList = fddList
                End If
            Next
            Return fdList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByVno")
        End Try
        Return Nothing
    End Function

    Public Function GetFiveDataByTId(ByVal id As String, ByVal workState As EnumFiveDataState, ByVal dbStr As String) As List(Of ClassFiveData)
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()

                Return GetFiveDataByTId(id, workState, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByTId")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks records up by Gps_Num, using the same state handling as the plate lookup, NotEnd
    ''' included.
    ''' </summary>
    Public Function GetFiveDataByTId(ByVal tid As String, ByVal workState As EnumFiveDataState, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveData)
        Try
            Dim cmdTxt As String = "select * from FiveData  where Gps_Num='" & SqlText(tid) & "'"
            Dim state As Byte = [Enum].Parse(GetType(EnumFiveDataState), CByte(workState))
            Select Case workState
                Case EnumFiveDataState.ArrivedAcked, EnumFiveDataState.BeginScaned, EnumFiveDataState.Created, EnumFiveDataState.EndScaned, EnumFiveDataState.Loosing
                    cmdTxt += " and currentState=" & state
                Case EnumFiveDataState.Any
                Case EnumFiveDataState.NotEnd
                    cmdTxt += " and (currentState =0 or currentState =1 or currentState =6)"
            End Select


            Dim fdList As List(Of ClassFiveData) = GetFiveDataByCmdTxt(sqlConn, cmdTxt)
            For Each fd As ClassFiveData In fdList
                Dim fddList As List(Of ClassFiveDetailData) = GetFiveDetailDataByDocNumber(fd.Doc_Number, sqlConn)
                If fddList IsNot Nothing Then
                    fd.FiveDetailDataList = fddList
                End If
            Next
            Return fdList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByTId")
        End Try
        Return Nothing
    End Function
    Public Function GetLastFiveDataByTId(ByVal tid As String, ByVal dbStr As String) As List(Of ClassFiveData)
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetLastFiveDataByTId(tid, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastFiveDataByTId")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns at most one record, the newest by createdate for this Gps_Num, wrapped in a list
    ''' with its line items loaded.
    ''' </summary>
    Public Function GetLastFiveDataByTId(ByVal tid As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveData)
        Try
            Dim cmdTxt As String = "select top 1 * from FiveData  where Gps_Num='" & SqlText(tid) & "' order by createdate desc"
            Dim fdList As List(Of ClassFiveData) = GetFiveDataByCmdTxt(sqlConn, cmdTxt)
            For Each fd As ClassFiveData In fdList
                Dim fddList As List(Of ClassFiveDetailData) = GetFiveDetailDataByDocNumber(fd.Doc_Number, sqlConn)
                If fddList IsNot Nothing Then
                    fd.FiveDetailDataList = fddList
                End If
            Next
            Return fdList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastFiveDataByTId")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Deletes every FiveData row whose Doc_Number equals the trimmed Doc_Number of fd and returns
    ''' the count from SqlExecuteNonQuery. Detail rows that share the record's Header_Id are left in
    ''' place; DeleteFiveDetailDataByID removes them.
    ''' </summary>
    Public Function DeleteFiveData(ByVal fd As ClassFiveData, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            With fd
                Dim cmdTxt As String = "delete from FiveData  where Doc_Number='" & SqlText(Trim(.Doc_Number)) & "'"
                Return SqlExecuteNonQuery(sqlConn, cmdTxt)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteFiveData")
        End Try
        Return -1
    End Function


    Public Function DeleteFiveData(ByVal fd As ClassFiveData, ByVal dbStr As String) As Integer
        Try
            With fd
                Using sqlConn As New SqlConnection(dbStr)
                    sqlConn.Open()
                    Return DeleteFiveData(fd, sqlConn)
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteFiveData")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Overwrites the stored row whose sn equals fd.sn with the object's values, Doc_Number
    ''' included. beginDate, endDate, the IMEIs and the arrival acknowledgement columns are not
    ''' written here.
    ''' </summary>
    Public Function UpdateFiveData(ByVal fd As ClassFiveData, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            With fd
                ' currentState is converted with CByte and then passed to Trim, which turns it
                ' into text, so a state of value 2 is written as the bare number 2. Date columns
                ' use CStr in the current culture's format inside quotes.
                Dim cmdTxt As String = "UPDATE FiveData SET " _
                       & "Doc_Number ='" & SqlText(Trim(fd.Doc_Number)) & "', " _
                       & "Business_Mod ='" & SqlText(Trim(.Business_Mod)) & "', " _
                       & "Sub_Business_Mod ='" & SqlText(Trim(.Sub_Business_Mod)) & "', " _
                       & "Ld_Status_Code ='" & SqlText(Trim(.Ld_Status_Code)) & "', " _
                       & "Carrier_Number ='" & SqlText(Trim(.Carrier_Number)) & "', " _
                       & "Carrier_Name ='" & SqlText(Trim(.Carrier_Name)) & "', " _
                       & "Load_Date ='" & CStr(.Load_Date) & "', " _
                       & "Send_Type ='" & SqlText(Trim(.Send_Type)) & "', " _
                       & "Send_Name ='" & SqlText(Trim(.Send_Name)) & "', " _
                       & "Send_Site_Name ='" & SqlText(Trim(.Send_Site_Name)) & "', " _
                       & "Send_Address ='" & SqlText(Trim(.Send_Address)) & "', " _
                       & "Receive_Type ='" & SqlText(Trim(.Receive_Type)) & "', " _
                       & "Rcv_Name ='" & SqlText(Trim(.Rcv_Name)) & "', " _
                       & "Rcv_Site_Name = '" & SqlText(Trim(.Rcv_Site_Name)) & "', " _
                       & "Rcv_Address ='" & SqlText(Trim(.Rcv_Address)) & "', " _
                       & "Req_Pick_Time ='" & CStr(.Req_Pick_Time) & "', " _
                       & "Req_Inway_Day =" & CStr(.Req_Inway_Day) & ", " _
                       & "Driver_Name ='" & SqlText(Trim(.Driver_Name)) & "', " _
                       & "Driver_Phone ='" & SqlText(Trim(.Driver_Phone)) & "', " _
                       & "Car_Card_Number ='" & SqlText(Trim(.Car_Card_Number)) & "', " _
                       & " Gps_Num ='" & SqlText(Trim(.Gps_Num)) & "', " _
                       & " currentState =" & Trim(CByte(.currentState)) & ", " _
                      & "updateDate ='" & CStr(.updateDate) & "', " _
                       & "ContractNo='" & SqlText(.ContractNo) & "', " _
                       & "ContractInfo='" & SqlText(.ContractInfo) & "', " _
                       & "Payer='" & SqlText(.Payer) & "', " _
                       & "SendContactInfo='" & SqlText(.SendContactInfo) & "', " _
                       & "Rcv_ContactInfo='" & SqlText(.Rcv_ContactInfo) & "', " _
                       & "Rcv_Info='" & SqlText(.Rcv_Info) & "'," _
                       & "DISPATCH_SITE='" & SqlText(Trim(.dispatch_site)) & "' " _
                       & ",DISPATCHER_LONGIN_NAME= '" & SqlText(Trim(.dispatcher_longin_name)) & "' " _
                       & ",DISPATCHER_USER_NAME= '" & SqlText(Trim(.dispatcher_user_name)) & "' " _
                       & "where sn=" & CStr(fd.sn)

                    Return SqlExecuteNonQuery(sqlConn, cmdTxt)


            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveData")
        End Try
        Return -1
    End Function


    Public Function UpdateFiveData(ByVal fd As ClassFiveData, ByVal dbStr As String) As Integer
        Try
            With fd
                Using sqlConn As New SqlConnection(dbStr)
                    sqlConn.Open()
                    Return UpdateFiveData(fd, sqlConn)
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveData")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Moves one record, keyed by trimmed Doc_Number, into workState. Which columns are written
    ''' depends on the state, and the IMEI and date arguments that the chosen state does not use are
    ''' ignored.
    ''' </summary>
    Public Function UpdateFiveDataWorkStateByID(ByVal Doc_Number As String, ByVal workState As EnumFiveDataState, ByVal beginImei As String, ByVal endImei As String, ByVal arriveAckImei As String, ByVal arriveAckDate As Date, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try


            Dim state As Byte = [Enum].Parse(GetType(EnumFiveDataState), CByte(workState))
            Dim cmdTxt As String = ""
            Select Case workState
                ' Begin scan: sets the begin IMEI and stamps both beginDate and updateDate with
                ' the same moment.
                Case EnumFiveDataState.BeginScaned
                    cmdTxt = "UPDATE FiveData " _
                            & "set " _
                            & "updateDate ='" & CStr(Now) & "'," _
                     & "currentState=" & CStr(state) & " " _
                            & ", " _
                            & "beginImei='" & SqlText(beginImei) & "', " _
                            & "beginDate='" & CStr(Now) & "' " _
                     & "where " _
                     & "Doc_Number='" & SqlText(Trim(Doc_Number)) & "'"
                ' End scan: sets the end IMEI and stamps endDate, Receipt_Date, Arrive_Date and
                ' updateDate with the current time. Receipt and arrival are therefore recorded at
                ' scan time, not from the caller's arguments.
                Case EnumFiveDataState.EndScaned
                    cmdTxt = "UPDATE FiveData " _
          & "set " _
          & "updateDate ='" & CStr(Now) & "'," _
                     & "currentState=" & CStr(state) & " " _
                     & ", " _
                     & "endImei='" & SqlText(endImei) & "', " _
                     & "endDate='" & CStr(Now) & "', " _
                     & "Receipt_Date ='" & CStr(Now) & "'," _
                     & "Arrive_Date ='" & CStr(Now) & "' " _
           & "where " _
           & "Doc_Number='" & SqlText(Trim(Doc_Number)) & "'"
                ' Loosing and Created build no statement, so cmdTxt stays empty when it reaches
                ' SqlExecuteNonQuery. The same holds for any other state not listed.
                Case EnumFiveDataState.Loosing

                Case EnumFiveDataState.Created

                ' Arrival acknowledgement takes its date from the caller's arriveAckDate rather
                ' than Now, and leaves updateDate unchanged.
                Case EnumFiveDataState.ArrivedAcked
                    cmdTxt = "UPDATE FiveData " _
                           & "set " _
                           & "arriveAckDate ='" & CStr(arriveAckDate) & "'," _
                     & "currentState=" & CStr(state) & " " _
                            & ", " _
                            & "arriveAckImei='" & SqlText(arriveAckImei) & "' " _
                     & "where " _
                     & "Doc_Number='" & SqlText(Trim(Doc_Number)) & "'"
            End Select
            Return SqlExecuteNonQuery(sqlConn, cmdTxt)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveDataWorkStateByID")
        End Try
        Return -1
    End Function

    Public Function UpdateFiveDataWorkStateByID(ByVal Doc_Number As String, ByVal workState As EnumFiveDataState, ByVal beginImei As String, ByVal endImei As String, ByVal arriveAckImei As String, ByVal arriveAckDate As Date, ByVal dbStr As String) As Integer
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateFiveDataWorkStateByID(Doc_Number, workState, beginImei, endImei, arriveAckImei, arriveAckDate, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveDataWorkStateByID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Inserts one FiveData row. Before building the statement it sets Header_Id on the caller's
    ''' object to the trimmed Doc_Number, so the object passed in is changed.
    ''' </summary>
    Public Function InsertFiveData(ByVal fd As ClassFiveData, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            With fd
                ' Header_Id is the key that FiveDetailData rows join on. Line items for this
                ' record must be inserted with this same trimmed value, or the detail lookups will
                ' not find them.
                .Header_Id = Trim(fd.Doc_Number)
                ' There are 39 columns and 39 values, matched by position, so a column added or
                ' moved in one list must be added or moved in the other. beginDate, endDate and
                ' updateDate all receive the insert time whatever the object holds. The arrival
                ' acknowledgement columns are not written.
                Dim cmdTxt As String = "INSERT INTO FiveData " _
                          & "(Header_Id, " _
                          & "Doc_Number, " _
                          & "Business_Mod, " _
                          & "Sub_Business_Mod, " _
                          & "Ld_Status_Code, " _
                          & "Carrier_Number, " _
                          & "Carrier_Name, " _
                          & "Load_Date, " _
                          & "Receipt_Date, " _
                          & "Send_Type, " _
                          & "Send_Name, " _
                          & "Send_Site_Name, " _
                          & "Send_Address, " _
                          & "Receive_Type, " _
                          & "Rcv_Name, " _
                          & "Rcv_Site_Name, " _
                          & "Rcv_Address, " _
                          & "Req_Pick_Time, " _
                          & "Req_Inway_Day, " _
                          & "Driver_Name, " _
                          & "Driver_Phone, " _
                          & "Car_Card_Number, " _
                          & "Arrive_Date, " _
                          & "Gps_Num, " _
                          & "beginDate, " _
                          & "endDate, " _
                          & "currentState, " _
                          & "updateDate, " _
                          & "beginImei, " _
                          & "endImei, " _
                          & "ContractNo, " _
                          & "ContractInfo, " _
                          & "Payer, " _
                          & "SendContactInfo,  " _
                          & "Rcv_ContactInfo, " _
                          & "Rcv_Info, " _
                          & "DISPATCH_SITE," _
                          & "DISPATCHER_LONGIN_NAME ," _
                           & "DISPATCHER_USER_NAME " _
                          & ") " _
                          & "VALUES ('" & _
                           SqlText(.Header_Id) & "','" & _
                           SqlText(Trim(.Doc_Number)) & "','" & _
                           SqlText(Trim(.Business_Mod)) & "','" & _
                           SqlText(Trim(.Sub_Business_Mod)) & "','" & _
                           SqlText(Trim(.Ld_Status_Code)) & "','" & _
                           SqlText(Trim(.Carrier_Number)) & "','" & _
                           SqlText(Trim(.Carrier_Name)) & "','" & _
                           CStr(.Load_Date) & "','" & _
                           CStr(.Receipt_Date) & "','" & _
                           SqlText(Trim(.Send_Type)) & "','" & _
                           SqlText(Trim(.Send_Name)) & "','" & _
                           SqlText(Trim(.Send_Site_Name)) & "','" & _
                           SqlText(Trim(.Send_Address)) & "','" & _
                           SqlText(Trim(.Receive_Type)) & "','" & _
                           SqlText(Trim(.Rcv_Name)) & "','" & _
                           SqlText(Trim(.Rcv_Site_Name)) & "','" & _
                           SqlText(Trim(.Rcv_Address)) & "','" & _
                           CStr(.Req_Pick_Time) & "','" & _
                           CStr(.Req_Inway_Day) & "','" & _
                           SqlText(Trim(.Driver_Name)) & "','" & _
                           SqlText(Trim(.Driver_Phone)) & "','" & _
                           SqlText(Trim(.Car_Card_Number)) & "','" & _
                          CStr(.Arrive_Date) & "','" & _
                          SqlText(.Gps_Num) & "','" & _
                           CStr(Now) & "','" & _
                               CStr(Now) & "'," & _
                           CStr(.currentState) & ",'" & _
                            CStr(Now) & "','" & _
                            SqlText(.beginImei) & "','" & _
                            SqlText(.endImei) & "','" & _
                            SqlText(.ContractNo) & "' ,'" & _
                               SqlText(.ContractInfo) & "' ,'" & _
                               SqlText(.Payer) & "' ,'" & _
                               SqlText(.SendContactInfo) & "' ,'" & _
                               SqlText(.Rcv_ContactInfo) & "' ,'" & _
                               SqlText(.Rcv_Info) & "' , '" & _
                               SqlText(.dispatch_site) & "' , '" & _
                               SqlText(.dispatcher_longin_name) & "' , '" & _
                               SqlText(.dispatcher_user_name) & "')"

                Return SqlExecuteNonQuery(sqlConn, cmdTxt)


            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertFiveData")
        End Try
        Return -1
    End Function
    Public Function GetGroupListByProjectName(ByVal projName As String, ByVal dbStr As String) As List(Of ClassGroup)
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetGroupListByProjectName(projName, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupListByProjectName")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupListByProjectName(ByVal projName As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassGroup)
        Try
            ' A group is returned only when its GroupPhone equals the project number and its
            ' GroupName equals the project name of the same ZenriRenProject row. Groups named
            ' after the project but holding another phone value are left out.
            Dim cmdTxt As String = "SELECT GroupInfo.*  FROM  GroupInfo INNER JOIN  ZenriRenProject " & _
             "ON GroupInfo.GroupPhone = ZenriRenProject.project_no AND GroupInfo.GroupName = ZenriRenProject.project_name " & _
             " WHERE (GroupInfo.GroupName = '" & SqlText(projName) & "') "
            ' The loop stops at the first row that the reader returns.
            Dim returnList As New List(Of ClassGroup)
            Using r As SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetGroupListByProjectName")
                While r.Read
                    Dim grp As ClassGroup = groupManager.GetGroupInfoFromReader(r)
                    If grp IsNot Nothing Then
                        returnList.Add(grp)
                    End If
                End While
            End Using
            ' An empty result is returned as Nothing, matching the other list lookups in this
            ' class.
            If returnList.Count > 0 Then
                Return returnList
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupListByProjectName")
        End Try
        Return Nothing
    End Function

    Public Function InsertFiveData(ByVal fd As ClassFiveData, ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return InsertFiveData(fd, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertFiveData")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns the line items of records whose receiver name equals projName exactly and whose
    ''' blade_model equals bladeModel. Both values are trimmed. The result is Nothing when there are
    ''' none.
    ''' </summary>
    Public Function GetFiveDetailDataByProjNameBladeModel(ByVal projName As String, ByVal bladeModel As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDetailData)
        Try
            Dim cmdTxt As String = "SELECT FiveDetailData.* FROM  FiveDetailData " _
                & "INNER JOIN FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id  " _
                & "WHERE (FiveData.rcv_name = '" + SqlText(Trim(projName)) + "') " _
                & " AND (FiveDetailData.blade_model = '" & SqlText(Trim(bladeModel)) & "')"

            Return GetFiveDetailDataCommon(cmdTxt, sqlConn)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByProjNameBladeModel")
        End Try
        Return Nothing
    End Function
    Public Function GetFiveDetailDataByProjNameBladeModel(ByVal projName As String, ByVal bladeModel As String, ByVal dbStr As String) As List(Of ClassFiveDetailData)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()

                Return GetFiveDetailDataByProjNameBladeModel(projName, bladeModel, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByProjNameBladeModel")

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the line items for one project, blade model and machine model whose parent record
    ''' reached the BeginScaned, EndScaned or ArrivedAcked state and whose beginDate lies in the
    ''' current calendar month.
    ''' </summary>
    Public Function GetFiveDetailDataLandBeginInCurMth(ByVal projName As String, ByVal blade_model As String, ByVal machine_model As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDetailData)
        Try
            Dim currentState As Byte = 0
            ' The window runs from 00:00:01 on day 1 to 23:59:59 on the last day of the month. In
            ' a 30-day month a beginDate of exactly midnight on day 1, or later than 23:59:59 on
            ' day 30, falls outside it.
            Dim startTimeToCompare As New Date(Now.Year, Now.Month, 1, 0, 0, 1)
            Dim EndTimeToCompare As New Date(Now.Year, Now.Month, Date.DaysInMonth(Now.Year, Now.Month), 23, 59, 59)
            Dim cmdTxt As String = "SELECT FiveDetailData.* FROM  FiveDetailData " _
                    & "INNER JOIN  FiveData ON FiveDetailData.header_id = FiveData.header_id " _
                    & " WHERE (FiveData.Rcv_Name = '" & SqlText(projName) & "')" _
                        & " AND ( FiveData.currentState = " & CByte(EnumFiveDataState.BeginScaned) _
                             & " or FiveData.currentState = " & CByte(EnumFiveDataState.EndScaned) _
                                                        & " or FiveData.currentState = " & CByte(EnumFiveDataState.ArrivedAcked) _
                                                        & ") AND (FiveData.beginDate >= '" _
                                                        & CStr(startTimeToCompare) & "' AND FiveData.beginDate <='" & CStr(EndTimeToCompare) _
                            & "') and blade_model='" & SqlText(blade_model) & "' and machine_model='" & SqlText(machine_model) & "' "


            Return GetFiveDetailDataCommon(cmdTxt, sqlConn)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataLandBeginInCurMth")
        End Try
        Return Nothing
    End Function

    Public Function GetFiveDetailDataLandBeginInCurMth(ByVal projName As String, ByVal blade_model As String, ByVal machine_model As String, ByVal dbStr As String) As List(Of ClassFiveDetailData)
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDetailDataLandBeginInCurMth(projName, blade_model, machine_model, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataLandBeginInCurMth")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same window and filters as GetFiveDetailDataLandBeginInCurMth, but the Created state is also
    ''' counted. The difference between the two results is the items whose record is still Created
    ''' yet already has a beginDate in this month.
    ''' </summary>
    Public Function GetFiveDetailDataSendInCurMth(ByVal projName As String, ByVal blade_model As String, ByVal machine_model As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDetailData)
        Try
            Dim startTimeToCompare As New Date(Now.Year, Now.Month, 1, 0, 0, 1)
            Dim EndTimeToCompare As New Date(Now.Year, Now.Month, Date.DaysInMonth(Now.Year, Now.Month), 23, 59, 59)
            Dim cmdTxt As String = "SELECT FiveDetailData.* FROM  FiveDetailData " _
                    & "INNER JOIN  FiveData ON FiveDetailData.header_id = FiveData.header_id " _
                    & " WHERE (FiveData.Rcv_Name = '" & SqlText(projName) & "')" _
                        & " AND (FiveData.currentState = " & CByte(EnumFiveDataState.Created) _
                                                        & " or FiveData.currentState = " & CByte(EnumFiveDataState.BeginScaned) _
                                                        & " or FiveData.currentState = " & CByte(EnumFiveDataState.EndScaned) _
                                                        & " or FiveData.currentState = " & CByte(EnumFiveDataState.ArrivedAcked) _
                                                        & ") AND (FiveData.beginDate >= '" _
                                                        & CStr(startTimeToCompare) & "' AND FiveData.beginDate <='" & CStr(EndTimeToCompare) _
                            & "')  and blade_model='" & SqlText(blade_model) & "' and machine_model='" & SqlText(machine_model) & "' "


            Return GetFiveDetailDataCommon(cmdTxt, sqlConn)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataSendInCurMth")
        End Try
        Return Nothing
    End Function
    Public Function GetFiveDetailDataSendInCurMth(ByVal projName As String, ByVal blade_model As String, ByVal machine_model As String, ByVal dbStr As String) As List(Of ClassFiveDetailData)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()

                Return GetFiveDetailDataSendInCurMth(projName, blade_model, machine_model, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataSendInCurMth")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the line items whose parent record has currentState 2 and whose endDate, not
    ''' beginDate, lies in the current month, for one project, blade model and machine model.
    ''' </summary>
    Public Function GetFiveDetailDataLandOverInCurMth(ByVal projName As String, ByVal blade_model As String, ByVal machine_model As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDetailData)
        Try
            Dim currentState As Byte = 2
            ' The same month window is used: 00:00:01 on day 1 through 23:59:59 on the last day.
            Dim startTimeToCompare As New Date(Now.Year, Now.Month, 1, 0, 0, 1)
            Dim EndTimeToCompare As New Date(Now.Year, Now.Month, Date.DaysInMonth(Now.Year, Now.Month), 23, 59, 59)
            Dim cmdTxt As String = "SELECT FiveDetailData.* FROM  FiveDetailData " _
                    & "INNER JOIN  FiveData ON FiveDetailData.header_id = FiveData.header_id " _
                    & " WHERE (FiveData.Rcv_Name = '" & SqlText(projName) & "')" _
                        & " AND (FiveData.currentState = " & CByte(currentState) _
                                                        & ") AND (FiveData.endDate >= '" _
                                                        & CStr(startTimeToCompare) & "' AND FiveData.endDate <='" & CStr(EndTimeToCompare) _
                            & "')  and blade_model='" & SqlText(blade_model) & "' and machine_model='" & SqlText(machine_model) & "' "


            Return GetFiveDetailDataCommon(cmdTxt, sqlConn)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataLandOverInCurMth")
        End Try
        Return Nothing
    End Function
    Public Function GetFiveDetailDataLandOverInCurMth(ByVal projName As String, ByVal blade_model As String, ByVal machine_model As String, ByVal dbStr As String) As List(Of ClassFiveDetailData)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDetailDataLandOverInCurMth(projName, blade_model, machine_model, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataLandOverInCurMth")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the line items of every record whose receiver name equals the trimmed projName. This
    ''' is an exact match, unlike the substring match of GetFiveDataByRcvName.
    ''' </summary>
    Public Function GetFiveDetailDataByProjName(ByVal projName As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDetailData)
        Try
            Dim cmdTxt As String = "SELECT FiveDetailData.* FROM  FiveDetailData " _
                & "INNER JOIN FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id  " _
                & "WHERE (FiveData.rcv_name = '" + SqlText(Trim(projName)) + "') "
            Return GetFiveDetailDataCommon(cmdTxt, sqlConn)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByProjName")
        End Try
        Return Nothing
    End Function
    Public Function GetFiveDetailDataByProjName(ByVal projName As String, ByVal dbStr As String) As List(Of ClassFiveDetailData)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDetailDataByProjName(projName, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByProjName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Finds line items through the join on Header_Id, so it works from a record's Doc_Number even
    ''' though the detail table itself has no Doc_Number filter here. If several records share the
    ''' number, the items of all of them are returned together.
    ''' </summary>
    Public Function GetFiveDetailDataByDocNumber(ByVal Doc_Number As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDetailData)
        Try
            Dim cmdTxt As String = "SELECT FiveDetailData.* FROM  FiveDetailData " _
                & "INNER JOIN FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id  " _
                & "WHERE (FiveData.Doc_Number = '" + SqlText(Trim(Doc_Number)) + "') "
            Return GetFiveDetailDataCommon(cmdTxt, sqlConn)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByDocNumber")
        End Try
        Return Nothing
    End Function
    Public Function GetFiveDetailDataByDocNumber(ByVal DocNumber As String, ByVal dbStr As String) As List(Of ClassFiveDetailData)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDetailDataByDocNumber(DocNumber, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByDocNumber")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Queries the detail table directly by trimmed Header_Id, with no join to FiveData, so it also
    ''' returns detail rows whose parent record no longer exists.
    ''' </summary>
    Public Function GetFiveDetailDataByHeaderID(ByVal Header_ID As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDetailData)
        Try
            Dim cmdTxt As String = "SELECT FiveDetailData.* FROM  FiveDetailData " _
                 & " WHERE (FiveDetailData.Header_Id = '" + SqlText(Trim(Header_ID)) + "') "
            Return GetFiveDetailDataCommon(cmdTxt, sqlConn)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByHeaderID")
        End Try
        Return Nothing
    End Function
    Public Function GetFiveDetailDataByHeaderID(ByVal Header_ID As String, ByVal dbStr As String) As List(Of ClassFiveDetailData)

        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDetailDataByHeaderID(Header_ID, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByHeaderID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Runs any detail query whose columns match FiveDetailData and maps each row. A row that fails
    ''' to map is skipped. Nothing is returned both for zero rows and for a failed query, so every
    ''' caller must test for Nothing.
    ''' </summary>
    Public Function GetFiveDetailDataCommon(ByVal cmdTxt As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDetailData)
        Try
            Using r As SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetFiveDetailDataCommon")
                Dim fddList As New List(Of ClassFiveDetailData)
                While r.Read
                    Dim fdd As ClassFiveDetailData = GetFiveDetailDataFromReader(r)
                    If fdd IsNot Nothing Then
                        fddList.Add(fdd)
                    End If
                End While
                If fddList.Count > 0 Then
                    Return fddList
                Else
                    Return Nothing
                End If
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataCommon")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Deletes one line item by its sn and returns the count from SqlExecuteNonQuery.
    ''' </summary>
    Public Function DeleteFiveDetailDataSingle(ByVal fdd As ClassFiveDetailData, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            With fdd
                Dim cmdTxt As String = "DELETE FROM FiveDetailData " _
                    & " WHERE  sn=" & CStr(.sn)
                Return SqlExecuteNonQuery(sqlConn, cmdTxt)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteFiveDetailDataSingle")
        End Try
        Return -1
    End Function
    Public Function DeleteFiveDetailDataSingle(ByVal fdd As ClassFiveDetailData, ByVal dbStr As String) As Integer
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()

                Return DeleteFiveDetailDataSingle(fdd, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteFiveDetailDataSingle")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes every line item under the trimmed Header_Id. It is the counterpart to
    ''' DeleteFiveData, which leaves these rows in place.
    ''' </summary>
    Public Function DeleteFiveDetailDataByID(ByVal Header_Id As String, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            Dim cmdTxt As String = "delete from  FiveDetailData  where Header_Id='" & SqlText(Trim(Header_Id)) & "'"
            Return SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteFiveDetailDataByID")
        End Try
        Return -1
    End Function

    Public Function DeleteFiveDetailDataByID(ByVal Header_Id As String, ByVal dbStr As String) As Integer
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteFiveDetailDataByID(Header_Id, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteFiveDetailDataByID")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Updates each item in turn and sums only the positive row counts. A failed item adds nothing
    ''' and does not stop the loop, so results of 1, -1 and 1 give a return of 2. A Nothing list
    ''' throws at the For Each and returns -1.
    ''' </summary>
    Public Function UpdateFiveDetailData(ByVal fddList As List(Of ClassFiveDetailData), ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            Dim row As Integer = 0
            For Each fdd As ClassFiveDetailData In fddList
                With fdd
                    Dim returnInt As Integer = UpdateFiveDetailData(fdd, sqlConn)
                    If returnInt > 0 Then
                        row += returnInt
                    End If
                End With
            Next
            Return row
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveDetailData")
        End Try
        Return -1
    End Function
    Public Function UpdateFiveDetailData(ByVal fddList As List(Of ClassFiveDetailData), ByVal dbStr As String) As Integer
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateFiveDetailData(fddList, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveDetailData")
        End Try
        Return -1
    End Function



    ''' <summary>
    ''' The row is matched on Header_Id, line_id and trimmed item_num together. An item whose key
    ''' values differ from the stored row updates nothing and returns 0. createDate is reset to the
    ''' current time on every update.
    ''' </summary>
    Public Function UpdateFiveDetailData(ByVal fdd As ClassFiveDetailData, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            With fdd
                Dim cmdTxt As String = "UPDATE FiveDetailData  " _
                     & "SET " _
                     & "Line_Number ='" & SqlText(Trim(.Line_Number)) & "', " _
                     & " category_Type= " & CStr(.category_Type) & " ," _
                     & " item_desc ='" & SqlText(Trim(.item_desc)) & "', " _
                     & "Unit_Of_Measure ='" & SqlText(Trim(.Unit_Of_Measure)) & "'," _
                     & "Require_Quantity =" & CStr(.Require_Quantity) & ", " _
                     & "Load_Amount =" & CStr(.Load_Amount) & ", " _
                     & "Receive_Amount =" & CStr(.Receive_Amount) & ", " _
                     & "Cancel_Quantity =" & CStr(.Cancel_Quantity) & ", " _
                     & "Batch_Number ='" & SqlText(Trim(.Batch_Number)) & "', " _
                     & "Serial_Number ='" & SqlText(Trim(.Serial_Number)) & "', " _
                     & "blade_model ='" & SqlText(Trim(.blade_model)) & "', " _
                     & "machine_model ='" & SqlText(Trim(.machine_model)) & "', " _
                     & "createDate ='" & CStr(Now) & "'," _
                     & "remarks='" & SqlText(.remarks) & "' " _
                     & ",CATEGORY_CODE= '" & SqlText(.category_code) & "' " _
                     & ", CATEGORY_DESCRIPTION='" & SqlText(.category_description) & "'" _
                     & ", CATEGORY_ID=" & .category_id _
                     & " where  Header_Id='" & SqlText(.Header_Id) & "' and line_id='" & CStr(.Line_Id) & "' and item_num ='" & SqlText(Trim(.item_num)) & "'"

                Return SqlExecuteNonQuery(sqlConn, cmdTxt)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveDetailData")
        End Try
        Return -1
    End Function
    Public Function UpdateFiveDetailData(ByVal fdd As ClassFiveDetailData, ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateFiveDetailData(fdd, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveDetailData")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Inserts one line item. Its 19 columns are matched to 19 values by position. Header_Id must
    ''' already equal the trimmed Doc_Number that InsertFiveData gave the parent record. Line_Id,
    ''' category_Type, Require_Quantity and category_id go in as bare numbers.
    ''' </summary>
    Public Function InsertFiveDetailData(ByVal fdd As ClassFiveDetailData, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            With fdd
                Dim cmdTxt As String = "INSERT INTO FiveDetailData " _
                     & "(Line_Id, " _
                     & "Header_Id, " _
                     & "Line_Number, " _
                     & "item_num, " _
                     & "category_Type, " _
                     & "item_desc, " _
                     & "Unit_Of_Measure, " _
                     & "Require_Quantity, " _
                     & "Load_Amount, " _
                     & " Receive_Amount, " _
                     & "Cancel_Quantity, " _
                     & "Batch_Number, " _
                     & "Serial_Number, " _
                     & "blade_model, " _
                     & "machine_model, " _
                     & "remarks,CATEGORY_CODE , CATEGORY_ID, CATEGORY_DESCRIPTION" _
                     & ")" _
                      & "VALUES (" & _
                       CStr(.Line_Id) & ",'" & _
                       SqlText(.Header_Id) & "','" & _
                       SqlText(Trim(.Line_Number)) & "','" & _
                       SqlText(Trim(.item_num)) & "'," & _
                       CStr(.category_Type) & " ,'" & _
                       SqlText(Trim(.item_desc)) & "','" & _
                       SqlText(Trim(.Unit_Of_Measure)) & "'," & _
                       CStr(.Require_Quantity) & ",'" & _
                       CStr(.Load_Amount) & "','" & _
                       CStr(.Receive_Amount) & "','" & _
                       CStr(.Cancel_Quantity) & "','" & _
                       SqlText(Trim(.Batch_Number)) & "','" & _
                       SqlText(Trim(.Serial_Number)) & "','" & _
                       SqlText(Trim(.blade_model)) & "','" & _
                        SqlText(Trim(.machine_model)) & "','" & _
                       SqlText(Trim(.remarks)) & "', '" & _
                       SqlText(Trim(.category_code)) & "' , " & _
                       CStr(.category_id) & ", '" & _
                       SqlText(Trim(.category_description)) & "')"
                Return SqlExecuteNonQuery(sqlConn, cmdTxt)
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertFiveDetailData")
        End Try
        Return -1
    End Function
    Public Function InsertFiveDetailData(ByVal fdd As ClassFiveDetailData, ByVal dbStr As String) As Integer
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()

                Return InsertFiveDetailData(fdd, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertFiveDetailData")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Inserts items in list order and returns the total row count. It stops at the first item that
    ''' returns -1, and the items already inserted stay in the table: if the second of three fails,
    ''' the first is stored and the result is -1.
    ''' </summary>
    Public Function InsertFiveDetailData(ByVal fddList As List(Of ClassFiveDetailData), ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            Dim row As Integer = 0
            For Each fdd As ClassFiveDetailData In fddList
                With fdd
                    Dim returnInt As Integer = InsertFiveDetailData(fdd, sqlConn)
                    If returnInt = -1 Then
                        Return -1
                    Else
                        row += returnInt

                    End If
                End With
            Next
            Return row
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertFiveDetailData")
        End Try
        Return -1
    End Function
    Public Function InsertFiveDetailData(ByVal fddList As List(Of ClassFiveDetailData), ByVal dbStr As String) As Integer
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return InsertFiveDetailData(fddList, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertFiveDetailData")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Maps one detail row. Text columns that may be NULL go through isStrDbNullReturnEmpty. The
    ''' quantities, ids, CreateDate and CATEGORY_* columns are read directly through r.Item, so a
    ''' NULL in one of them either reaches the property as it is or makes the conversion throw, and
    ''' the whole row then yields Nothing.
    ''' </summary>
    Public Function GetFiveDetailDataFromReader(ByVal r As SqlDataReader) As ClassFiveDetailData
        Try
            Dim fdd As New ClassFiveDetailData
            With fdd
                .Batch_Number = isStrDbNullReturnEmpty(r, "Batch_Number")
                .blade_model = isStrDbNullReturnEmpty(r, "blade_model")
                .Cancel_Quantity = r.Item("Cancel_Quantity")
                .Header_Id = r.Item("Header_Id")
                .item_desc = isStrDbNullReturnEmpty(r, "item_desc")
                .item_num = isStrDbNullReturnEmpty(r, "item_num")
                ' The stored number is cast to EnumZenriRenCategory_Type without validation, in
                ' the same way as the grid conversion above.
                .category_Type = CType(r.Item("category_Type"), EnumZenriRenCategory_Type)
                .Line_Id = r.Item("Line_Id")
                .Line_Number = isStrDbNullReturnEmpty(r, "Line_Number")
                .Load_Amount = r.Item("Load_Amount")
                .machine_model = isStrDbNullReturnEmpty(r, "machine_model")
                .Receive_Amount = r.Item("Receive_Amount")
                .Require_Quantity = r.Item("Require_Quantity")
                .Serial_Number = isStrDbNullReturnEmpty(r, "Serial_Number")
                .sn = r.Item("sn")
                .Unit_Of_Measure = isStrDbNullReturnEmpty(r, "Unit_Of_Measure")
                .createDate = r.Item("CreateDate")
                .remarks = isStrDbNullReturnEmpty(r, "remarks")
                .category_code = r.Item("CATEGORY_CODE")
                .category_description = r.Item("CATEGORY_DESCRIPTION")
                .category_id = r.Item("CATEGORY_ID")
            End With
            Return fdd
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps one FiveData row. Nullable text and date columns go through the isStr/isDate/isByte
    ''' DbNull helpers, while Header_Id, Req_Inway_Day, sn, the DISPATCH* columns and the arrival
    ''' acknowledgement columns are read directly. A conversion failure on any column makes the row
    ''' yield Nothing, which GetFiveDataByCmdTxt skips.
    ''' </summary>
    Public Function GetFiveDataFromReader(ByVal r As SqlDataReader) As ClassFiveData
        Try

            Dim fd As New ClassFiveData
            With fd
                .Arrive_Date = isDateDbNull(r, "Arrive_Date")
                .Business_Mod = isStrDbNullReturnEmpty(r, "Business_Mod")
                .Car_Card_Number = isStrDbNullReturnEmpty(r, "Car_Card_Number")
                .Carrier_Name = isStrDbNullReturnEmpty(r, "Carrier_Name")
                .Carrier_Number = isStrDbNullReturnEmpty(r, "Carrier_Number")
                .Doc_Number = isStrDbNullReturnEmpty(r, "Doc_Number")
                .Driver_Name = isStrDbNullReturnEmpty(r, "Driver_Name")
                .Gps_Num = isStrDbNullReturnEmpty(r, "Gps_Num")
                .Header_Id = r.Item("Header_Id")
                .Ld_Status_Code = isStrDbNullReturnEmpty(r, "Ld_Status_Code")
                .Load_Date = isDateDbNull(r, "Load_Date")

                .Rcv_Address = isStrDbNullReturnEmpty(r, "Rcv_Address")
                .Rcv_Name = isStrDbNullReturnEmpty(r, "Rcv_Name")
                .Rcv_Site_Name = isStrDbNullReturnEmpty(r, "Rcv_Site_Name")
                .Receipt_Date = isDateDbNull(r, "Receipt_Date")
                .Receive_Type = isStrDbNullReturnEmpty(r, "Receive_Type")

                .Req_Inway_Day = r.Item("Req_Inway_Day")
                .Req_Pick_Time = isDateDbNull(r, "Req_Pick_Time")

                .Send_Address = isStrDbNullReturnEmpty(r, "Send_Address")
                .Send_Name = isStrDbNullReturnEmpty(r, "Send_Name")
                .Send_Site_Name = isStrDbNullReturnEmpty(r, "Send_Site_Name")
                .Send_Type = isStrDbNullReturnEmpty(r, "Send_Type")
                .sn = r.Item("sn")
                .Sub_Business_Mod = isStrDbNullReturnEmpty(r, "Sub_Business_Mod")
                .Driver_Phone = isStrDbNullReturnEmpty(r, "Driver_phone")
                .beginDate = isDateDbNull(r, "BeginDate")
                .endDate = isDateDbNull(r, "EndDate")
                .currentState = isByteDbNull(r, "CurrentState")
                .updateDate = isDateDbNull(r, "updateDate")
                ' The IMEIs use isStrDbNull rather than isStrDbNullReturnEmpty, so a NULL IMEI can
                ' be read back differently from NULL in the other text columns.
                .beginImei = isStrDbNull(r, "BeginImei")
                .endImei = isStrDbNull(r, "EndImei")
                .ContractNo = isStrDbNullReturnEmpty(r, "ContractNo")
                .ContractInfo = isStrDbNullReturnEmpty(r, "ContractInfo")
                .Payer = isStrDbNullReturnEmpty(r, "Payer")
                .SendContactInfo = isStrDbNullReturnEmpty(r, "SendContactInfo")
                .Rcv_ContactInfo = isStrDbNullReturnEmpty(r, "Rcv_ContactInfo")
                .Rcv_Info = isStrDbNullReturnEmpty(r, "Rcv_Info")
                .dispatch_site = r.Item("DISPATCH_SITE")
                .dispatcher_longin_name = r.Item("DISPATCHER_LONGIN_NAME")
                .dispatcher_user_name = r.Item("DISPATCHER_USER_NAME")
                .arriveAckDate = r.Item("arriveAckDate")
                .arriveAckImei = r.Item("arriveAckImei")
            End With

            Return fd
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataFromReader")
        End Try
        Return Nothing
    End Function


    Public Function UpdateProject(ByVal proj As ClassZenriRenProject, ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateProject(proj, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateProject")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Updates every ZenriRenProject row whose project_no equals the trimmed number. createTime is
    ''' overwritten with the current time on each update, so it records the last change, not the
    ''' creation.
    ''' </summary>
    Public Function UpdateProject(ByVal proj As ClassZenriRenProject, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            With proj
                Dim cmdTxt As String = "UPDATE ZenriRenProject  " _
                     & "SET " _
                     & " project_name ='" & SqlText(Trim(.project_name)) & "'," _
                     & " region ='" & SqlText(Trim(.region)) & "'," _
                     & " status ='" & SqlText(Trim(.status)) & "'," _
                     & " person_cn_charge_account ='" & SqlText(Trim(.person_cn_charge_account)) & "'," _
                     & " person_cn_charge_name = '" & SqlText(Trim(.person_cn_charge_name)) & "'," _
                     & " createTime='" & CStr(Now()) & "'  " _
                     & " WHERE (project_no = '" & SqlText(Trim(proj.project_no)) & "')"


                Return SqlExecuteNonQuery(sqlConn, cmdTxt)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateProject")
        End Try
        Return -1
    End Function
    Public Function InsertProject(ByVal proj As ClassZenriRenProject, ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return InsertProject(proj, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertProject")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Inserts a project with six trimmed text columns. createTime is not written by this
    ''' statement.
    ''' </summary>
    Public Function InsertProject(ByVal proj As ClassZenriRenProject, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            With proj
                Dim cmdTxt As String = "INSERT INTO ZenriRenProject " _
                     & "(project_no, " _
                     & "project_name, " _
                     & "region, " _
                     & "status, " _
                    & "person_cn_charge_account, " _
                    & "person_cn_charge_name" _
                     & ")" _
                      & "VALUES ('" & _
                       SqlText(Trim(.project_no)) & "','" & _
                       SqlText(Trim(.project_name)) & "','" & _
                       SqlText(Trim(.region)) & "','" & _
                       SqlText(Trim(.status)) & "','" & _
                       SqlText(Trim(.person_cn_charge_account)) & "','" & _
                       SqlText(Trim(.person_cn_charge_name)) & "')"
                Return SqlExecuteNonQuery(sqlConn, cmdTxt)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertProject")
        End Try
        Return -1
    End Function
    Public Function GetProjectListByStatus(ByVal status As EnumZenriRenProjectStatus, ByVal dbStr As String) As List(Of ClassZenriRenProject)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetProjectListByStatus(status, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectListByStatus")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The status is matched by the enum member's name as a substring of the stored status. If
    ''' status is not a defined member, GetName returns Nothing and the pattern becomes '%%', which
    ''' matches every non-null status.
    ''' </summary>
    Public Function GetProjectListByStatus(ByVal status As EnumZenriRenProjectStatus, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassZenriRenProject)
        Try
            Dim sstatus As String = System.Enum.GetName(GetType(EnumZenriRenProjectStatus), status)
            Dim cmdTxt As String = "SELECT sn, project_no, project_name, region, status, person_cn_charge_account, person_cn_charge_name, createTime  FROM  ZenriRenProject where status like '%" & sstatus & "%'"

            Dim projList As New List(Of ClassZenriRenProject)
            Using r As SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetProjectListByStatus")
                While r.Read
                    Dim proj As ClassZenriRenProject = GetProjectFromReader(r)
                    If proj IsNot Nothing Then
                        projList.Add(proj)
                    End If
                End While
            End Using
            If projList.Count > 0 Then
                Return projList
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectListByStatus")
        End Try
        Return Nothing
    End Function
    Public Function GetFiveDataListByProjectNameSendSite(ByVal projName As String, ByVal sendSite As String, ByVal dbStr As String) As List(Of ClassFiveData)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataListByProjectNameSendSite(projName, sendSite, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataListByProjectNameSendSite")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Exact match on both receiver name and sending site. Unlike most FiveData lookups, it does
    ''' not load line items, and it returns Nothing rather than an empty list when nothing matches.
    ''' </summary>
    Public Function GetFiveDataListByProjectNameSendSite(ByVal projName As String, ByVal sendSite As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveData)
        Try
            Dim cmdTxt As String = "SELECT *" _
                  & " FROM  FiveData " _
                  & " WHERE (Rcv_Name = '" & SqlText(projName) & "')" _
                    & " AND (Send_Site_Name = '" & SqlText(sendSite) & "')"

            Dim fdList As New List(Of ClassFiveData)
            Using r As SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetFiveDataListByProjectNameSendSite")
                While r.Read
                    Dim fd As ClassFiveData = GetFiveDataFromReader(r)
                    If fd IsNot Nothing Then
                        fdList.Add(fd)
                    End If
                End While
            End Using
            If fdList.Count > 0 Then
                Return fdList
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataListByProjectNameSendSite")
        End Try
        Return Nothing
    End Function
    Public Function GetProjectByProjectNameLike(ByVal projName As String, ByVal dbStr As String) As List(Of ClassZenriRenProject)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetProjectByProjectNameLike(projName, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectByProjectNameLike")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Substring match on the trimmed project name. An empty name matches every project with a
    ''' non-null name.
    ''' </summary>
    Public Function GetProjectByProjectNameLike(ByVal projName As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassZenriRenProject)
        Try
            Dim cmdTxt As String = "SELECT sn, project_no, project_name, region, status, person_cn_charge_account, person_cn_charge_name, createTime  FROM  ZenriRenProject where project_name like '%" & SqlText(Trim(projName)) & "%'"

            Dim projList As New List(Of ClassZenriRenProject)
            Using r As SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetProjectByProjectNameLike")
                While r.Read
                    Dim proj As ClassZenriRenProject = GetProjectFromReader(r)
                    If proj IsNot Nothing Then
                        projList.Add(proj)
                    End If
                End While
            End Using
            If projList.Count > 0 Then
                Return projList
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectByProjectNameLike")
        End Try
        Return Nothing
    End Function
    Public Function GetProjectByProjectNameExact(ByVal projName As String, ByVal dbStr As String) As List(Of ClassZenriRenProject)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetProjectByProjectNameExact(projName, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectByProjectNameExact")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Exact match on the trimmed name, returning every project with that name.
    ''' GetFiveDataCountReport builds its per-project reports from this list.
    ''' </summary>
    Public Function GetProjectByProjectNameExact(ByVal projName As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassZenriRenProject)
        Try
            Dim cmdTxt As String = "SELECT sn, project_no, project_name, region, status, person_cn_charge_account, person_cn_charge_name, createTime  FROM  ZenriRenProject where project_name ='" & SqlText(Trim(projName)) & "'"

            Dim projList As New List(Of ClassZenriRenProject)
            Using r As SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetProjectByProjectNameExact")
                While r.Read
                    Dim proj As ClassZenriRenProject = GetProjectFromReader(r)
                    If proj IsNot Nothing Then
                        projList.Add(proj)
                    End If
                End While
            End Using
            If projList.Count > 0 Then
                Return projList
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectByProjectNameExact")
        End Try
        Return Nothing
    End Function
    Public Function GetProjectByProjectNo(ByVal projNo As String, ByVal dbStr As String) As ClassZenriRenProject
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetProjectByProjectNo(projNo, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectByProjectNo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the first project with this number, or Nothing. The While loop exits on its first
    ''' pass through the Return, so it acts as an If. projNo is not trimmed here, unlike the name
    ''' lookups.
    ''' </summary>
    Public Function GetProjectByProjectNo(ByVal projNo As String, ByVal sqlConn As SqlClient.SqlConnection) As ClassZenriRenProject
        Try
            Dim cmdTxt As String = "SELECT sn, project_no, project_name, region, status, person_cn_charge_account, person_cn_charge_name, createTime  FROM  ZenriRenProject where project_no='" & SqlText(projNo) & "'"
            Using r As SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetProjectByProjectNo")
                While r.Read
                    Return GetProjectFromReader(r)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectByProjectNo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps one project row and needs all eight columns that the project SELECTs above list. A NULL
    ''' in any of them is read through r.Item without a DBNull check, and a failed conversion yields
    ''' Nothing.
    ''' </summary>
    Public Function GetProjectFromReader(ByVal r As SqlDataReader) As ClassZenriRenProject
        Try
            Dim proj As New ClassZenriRenProject
            With proj
                .createTime = r.Item("createTime")
                .person_cn_charge_account = r.Item("person_cn_charge_account")
                .person_cn_charge_name = r.Item("person_cn_charge_name")
                .project_name = r.Item("project_name")
                .project_no = r.Item("project_no")
                .region = r.Item("region")
                .sn = r.Item("sn")
                .status = r.Item("status")

            End With
            Return proj
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectFromReader")
        End Try
        Return Nothing
    End Function
    Public Function InsertUser(ByVal user As ClassZenriRenUser, ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return InsertUser(user, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertUser")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Inserts a user from trimmed account, full name and department values. enabled is written as
    ''' quoted text from CStr.
    ''' </summary>
    Public Function InsertUser(ByVal user As ClassZenriRenUser, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            With user
                Dim cmdTxt As String = "INSERT INTO ZenriRenUser " _
                     & " (account_name, full_name, dept_name, enabled) " _
                     & " VALUES ('" & _
                       SqlText(Trim(.account_name)) & "','" & _
                       SqlText(Trim(.full_name)) & "','" & _
                       SqlText(Trim(.dept_name)) & "','" & _
                       CStr(.enabled) & "')"
                Return SqlExecuteNonQuery(sqlConn, cmdTxt)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertUser")
        End Try
        Return -1
    End Function

    Public Function GetUserByUserName(ByVal projNo As String, ByVal dbStr As String) As ClassZenriRenUser
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetUserByUserName(projNo, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserByUserName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the first user whose account_name equals the trimmed userName, or Nothing when there
    ''' is none or the query fails.
    ''' </summary>
    Public Function GetUserByUserName(ByVal userName As String, ByVal sqlConn As SqlClient.SqlConnection) As ClassZenriRenUser
        Try
            Dim cmdTxt As String = "SELECT *  FROM  ZenriRenUser where account_name='" & SqlText(Trim(userName)) & "'"
            Using r As SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetUserByUserName")
                While r.Read
                    Return GetUserFromReader(r)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserByUserName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one user row. createDate and sn come from the table, since InsertUser does not supply
    ''' them.
    ''' </summary>
    Public Function GetUserFromReader(ByVal r As SqlDataReader) As ClassZenriRenUser
        Try
            Dim u As New ClassZenriRenUser
            With u
                .account_name = r.Item("account_name")
                .createDate = r.Item("createDate")
                .dept_name = r.Item("dept_name")
                .enabled = r.Item("enabled")
                .full_name = r.Item("full_name")
                .sn = r.Item("sn")

            End With
            Return u
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a quoted SQL literal. ab'c becomes
    ''' ab''c, which the server reads back as ab'c. Numbers and dates that the callers concatenate
    ''' do not pass through here.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

End Class
End Namespace
