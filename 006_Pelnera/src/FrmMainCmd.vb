Imports WindowsControlLibrary

''' <summary>
''' The reply handlers and helpers that DoRecStr (FrmMain.MessageDispatch.vb) calls and that no other piece
''' holds. Most replies come as "&lt;cmd&gt;,begin|list|end,...": begin empties what the last download
''' left, each list row is kept, end hands the rows to the window that asked for them.
''' </summary>
Partial Public Class FrmMain

    ''' <summary>
    ''' Runs on a thread-pool thread for each received command (dataManager_RecNormalCmd) and
    ''' hands it to DoRecStr on the form's thread.
    ''' </summary>
    Public Sub DoRecStrThread(ByVal myRecStr As Object)
        Try
            DoRecStrInvoke(CStr(myRecStr))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DoRecStrThread")
        End Try
    End Sub

    ''' <summary>
    ''' "crc,&lt;index&gt;,&lt;command...&gt;": a command the service center sends with a check. It is
    ''' acknowledged with "crcok,&lt;index&gt;" and then handled as the command it carries.
    ''' </summary>
    Public Sub BatchRecCrc(ByVal mySplit() As String)
        If mySplit.Length < 3 Then Exit Sub
        TcpClientMain.Send("crcok," & mySplit(1) & ";")
        DoRecStr(String.Join(",", mySplit, 2, mySplit.Length - 2))
    End Sub

    ''' <summary>Orders track points by their time.</summary>
    Public Function CompareClassPosition(ByVal x As KeyValuePair(Of DateTime, ClassSendMsg), ByVal y As KeyValuePair(Of DateTime, ClassSendMsg)) As Integer
        Return x.Key.CompareTo(y.Key)
    End Function

#Region "日报"
    ''' <summary>The index of a vehicle's daily report in dayLyReportList, or -1.</summary>
    Public Function IsContainsDailyReport(ByVal vno As String) As Integer
        For i As Integer = 0 To dayLyReportList.Count - 1
            If dayLyReportList(i).Vno = vno Then Return i
        Next
        Return -1
    End Function

    ''' <summary>The index of a row with the same row index in a vehicle's rows, or -1.</summary>
    Public Function IsContainsDailyReportBasic(ByVal drBasicList As List(Of ClassDayReportBasic), ByVal drBasic As ClassDayReportBasic) As Integer
        For i As Integer = 0 To drBasicList.Count - 1
            If drBasicList(i).Index = drBasic.Index Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Once a vehicle's rows reach the total the center announced, they go to the extended report
    ''' and leave the list.
    ''' </summary>
    Public Sub BatchDailyReportOk(ByVal vno As String, ByVal total As Integer)
        Try
            Dim index As Integer = IsContainsDailyReport(vno)
            ' A vehicle with no rows in the period is done too: its empty batch counts as answered.
            If index = -1 AndAlso total = 0 Then FormExtendReport.BatchExtendReportAdd(vno, ConvertHashtableToList(vehiclelist), New List(Of ClassDayReportBasic))
            If index = -1 Then Exit Sub
            Dim dr As ClassDayreport = dayLyReportList(index)
            If dr.DRBasicList.Count < total Then Exit Sub
            dayLyReportList.RemoveAt(index)
            FormExtendReport.BatchExtendReportAdd(vno, ConvertHashtableToList(vehiclelist), dr.DRBasicList)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchDailyReportOk")
        End Try
    End Sub
#End Region

#Region "油耗报表"
    ''' <summary>Whether a row of the same vehicle and time is already held.</summary>
    Public Function IsContainsExtendInfo(ByVal sm As ClassSendMsg, ByVal bySystemTime As Boolean) As Boolean
        For Each held As ClassSendMsg In extendInfo
            If held.Vno = sm.Vno AndAlso If(bySystemTime, held.SystemTime = sm.SystemTime, held.MyRecDate = sm.MyRecDate) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' "cmdoilreportok": one vehicle's rows are complete; late rows are refused and the rows go, in
    ''' time order, to the report that asked for them: 综合统计's download (停车报表) to
    ''' BatchMultiReport, else the oil report, with the vehicle they are of.
    ''' </summary>
    Public Sub BatchOilReport()
        Try
            oilRecOver = True
            Dim rows As List(Of ClassSendMsg) = extendInfo.OrderBy(Function(s) s.SystemTime).ToList()
            If FrmPosition.CmdType = EnumCommCmd.停车报表 Then
                BatchMultiReport(rows)
                Exit Sub
            End If
            Dim v As ClassVehicleInfo = If(rows.Count > 0, ModuleOther.GetVehicleInfoByVno(rows(0).Vno, vehiclelist), Nothing)
            If v IsNot Nothing Then
                FormOilReport.VInfo = v
                FormOilReport.SetVno(v.VehicleNO)
            End If
            FormOilReport.ProgressBarDownload.Value = 100
            FormOilReport.SetExtendInfo = rows
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchOilReport")
        End Try
    End Sub

    ''' <summary>
    ''' One vehicle's rows of 综合统计's download: its oil, speed, load and ignition reports, worked out
    ''' with the thresholds of pelnera.ini (the oil ones a share of the vehicle's tank, as the oil report
    ''' takes them), are added to FrmMain's report managers, which 下载数据 empties, and FormMutiReport's
    ''' lists show them, for the vehicles chosen in FrmPosition.
    ''' </summary>
    Public Sub BatchMultiReport(ByVal rows As List(Of ClassSendMsg))
        Try
            If rows.Count = 0 Then Exit Sub
            Dim v As ClassVehicleInfo = ModuleOther.GetVehicleInfoByVno(rows(0).Vno, vehiclelist)
            Dim tank As Double = If(v Is Nothing, 0, Convert.ToDouble(v.fullCostOil))
            Dim oil As New ClassOilReportManager
            oil.BatchOilReport(rows, tank * Val(iniManager.ReadIniValue(ClassIniManager.EnumINI.oilAddValue)) / 100, tank * Val(iniManager.ReadIniValue(ClassIniManager.EnumINI.oilSubValue)) / 100, My.Settings.appFilterCount)
            oilReportManager.oilAddNormalList.AddRange(oil.oilAddNormalList)
            oilReportManager.oilSubNormalList.AddRange(oil.oilSubNormalList)
            oilReportManager.oilAddUnNormalList.AddRange(oil.oilAddUnNormalList)
            oilReportManager.oilSubUnNormalList.AddRange(oil.oilSubUnNormalList)
            Dim speed As New ClassSpeedReportManager
            speed.BatchExtendInfoForSpeedChange(rows, Val(iniManager.ReadIniValue(ClassIniManager.EnumINI.overSpeedValue)), Val(iniManager.ReadIniValue(ClassIniManager.EnumINI.lowSpeedValue)))
            SpeedReportManager.overSpeedList.AddRange(speed.overSpeedList)
            SpeedReportManager.lowSpeedList.AddRange(speed.lowSpeedList)
            SpeedReportManager.normalRunList.AddRange(speed.normalRunList)
            SpeedReportManager.RunList.AddRange(speed.RunList)
            SpeedReportManager.stopList.AddRange(speed.stopList)
            Dim loadOn As New ClassLoadOnReportManager(True)
            loadOn.BatchLoadOn(rows)
            LoadOnReportManager.LoadOnList.AddRange(loadOn.LoadOnList)
            LoadOnReportManager.LoadOnOrphantList.AddRange(loadOn.LoadOnOrphantList)
            Dim acc As New ClassACCReportManager(True)
            acc.BatchACC(rows)
            accReportManager.ACCList.AddRange(acc.ACCList)
            With FormMutiReport
                .OilAddNormalList = oilReportManager.oilAddNormalList
                .OilSubNormalList = oilReportManager.oilSubNormalList
                .OilAddUnNormalList = oilReportManager.oilAddUnNormalList
                .OilSubUnNormalList = oilReportManager.oilSubUnNormalList
                .OverSpeedList = SpeedReportManager.overSpeedList
                .LowSpeedList = SpeedReportManager.lowSpeedList
                .NormalRunList = SpeedReportManager.normalRunList
                .RunList = SpeedReportManager.RunList
                .StopList = SpeedReportManager.stopList
                .LoadOnList = LoadOnReportManager.LoadOnList
                .LoadOnOrphantList = LoadOnReportManager.LoadOnOrphantList
                .AccPowerOnList = accReportManager.ACCList.Where(Function(r) r.PreExtendInfo.IsPowerOn = CommonDll.EnumIsPowerOn.点火).ToList()
                .AccPowerOffList = accReportManager.ACCList.Where(Function(r) r.PreExtendInfo.IsPowerOn <> CommonDll.EnumIsPowerOn.点火).ToList()
                .VnoList = FrmPosition.GetCheckedVehicles().Select(Function(c) c.VehicleNO).ToList()
                .LabelProgress.Text = rows(0).Vno & "统计完毕"
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchMultiReport")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' "cmdreport,begin|list|end,...": the trip summary rows (list: the fields from 2 on, one row
    ''' of the summary grid) of FormReport.
    ''' </summary>
    Public Sub CmdReport(ByVal mySplit() As String)
        Try
            With FormReport
                If Not .IsHandleCreated Then Exit Sub
                Select Case mySplit(1)
                    Case "begin"
                        .DataGridViewTotal.Rows.Clear()
                        .LabelProgress.Text = "开始下载"
                    Case "list"
                        Dim cells As New List(Of Object)
                        For i As Integer = 2 To Math.Min(mySplit.Length, .DataGridViewTotal.ColumnCount + 2) - 1
                            cells.Add(mySplit(i))
                        Next
                        .DataGridViewTotal.Rows.Add(cells.ToArray())
                        .LabelProgress.Text = "正在下载" & mySplit(2)
                    Case "end"
                        .LabelProgress.Text = "下载完成"
                End Select
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdReport")
        End Try
    End Sub

    ''' <summary>
    ''' "cmddriver,&lt;action&gt;,&lt;ok|fail&gt;": the answer to a driver command of FormDriverManager;
    ''' the answer is logged and the driver list shown again. The list (刷新司机) comes as
    ''' "cmddriver,list,begin|list|end": each list row is "&lt;DriverID&gt;,&lt;vehicle serial&gt;," and a
    ''' ClassDriver.FromTxtLine line (the licence in the column it passes over), kept in DriverManager;
    ''' end shows them. An ok answer carries the driver the same way after "ok": DriverManager takes
    ''' it (add, update, updatedv) or drops it (delete, deletedb).
    ''' </summary>
    Public Sub CmdDriver(ByVal mySplit() As String)
        Try
            Dim cd As New ClassDriver
            If (mySplit(2) = "list" OrElse mySplit(2) = "ok") AndAlso cd.FromTxtLine(String.Join(",", mySplit, 5, mySplit.Length - 5)) Then
                cd.DriverID = CInt(mySplit(3))
                cd.Vehiclesn = CInt(mySplit(4))
                cd.DriverZhengShu = mySplit(10)
                cd.CenterSN = UserInfo.CenterSN
                If mySplit(1).StartsWith("delete") Then DriverManager.Remove(cd) Else DriverManager.Add(cd)
            End If
            If mySplit(1) = "list" Then
                Select Case mySplit(2)
                    Case "begin"
                        DriverManager.Clear()
                    Case "end"
                        If FormDriverManager.IsHandleCreated Then FormDriverManager.ShowDriver()
                End Select
                Exit Sub
            End If
            FrmGisClientNew.CmdLogWrite("司机" & String.Join(",", mySplit, 1, mySplit.Length - 1))
            If FormDriverManager.IsHandleCreated Then FormDriverManager.ShowDriver()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDriver")
        End Try
    End Sub

    ''' <summary>
    ''' "cmdzar,begin|list|end,&lt;vno&gt;,&lt;report&gt;": zone-alert report rows (ClassZoneAlertReport,
    ''' "|"-separated) for FormZoneAlertReport.
    ''' </summary>
    Public Sub CmdZar(ByVal mySplit() As String, ByVal myRecStr As String)
        Try
            Select Case mySplit(1)
                Case "begin"
                    FormZoneAlertReport.Clear()
                Case "list"
                    Dim zar As ClassZoneAlertReport = New ClassZoneAlertReport().FromStr(mySplit(3))
                    If zar IsNot Nothing Then FormZoneAlertReport.Add(zar, mySplit(2))
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdZar:" & myRecStr)
        End Try
    End Sub

    ''' <summary>
    ''' "cmdphorpt,begin|list|end,&lt;report&gt;": the photo counts per vehicle (ClassPhotoReport) for
    ''' FormPhotoReport.
    ''' </summary>
    Public Sub CmdPhoRpt(ByVal mySplit() As String)
        Try
            Select Case mySplit(1)
                Case "begin"
                    photoReportManager.Clear()
                Case "list"
                    Dim cpr As New ClassPhotoReport
                    cpr.FromStr(String.Join(",", mySplit, 2, mySplit.Length - 2))
                    photoReportManager.Add(cpr)
                Case "end"
                    FormPhotoReport.DataBind(photoReportManager.PrList)
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdPhoRpt")
        End Try
    End Sub

    ''' <summary>
    ''' "cmduser,&lt;action&gt;,&lt;ok|fail&gt;": the answer to a user command (a password change sent by
    ''' FrmChangePwd). After a changed password the new one is what a re-login sends.
    ''' </summary>
    Public Sub CmdUser(ByVal mySplit() As String)
        Try
            Dim action As String = mySplit(1)
            Dim result As String = If(mySplit.Length > 2, mySplit(2).ToLower(Globalization.CultureInfo.CurrentCulture), "")
            Select Case result
                Case "ok"
                    If action = "chanpwd" AndAlso mySplit.Length > 3 AndAlso mySplit(3).Length > 0 Then
                        UserInfo.UserPwd = mySplit(3)
                        My.Settings.appPassword = mySplit(3)
                    End If
                    MsgBox("修改成功！", MsgBoxStyle.Information, GetDisplayTitle())
                Case "fail"
                    MsgBox("修改失败！", MsgBoxStyle.Critical, GetDisplayTitle())
            End Select
            FrmGisClientNew.CmdLogWrite("用户" & action & ":" & result)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdUser")
        End Try
    End Sub

    ''' <summary>
    ''' "cmdllj,begin|list|end,&lt;vno&gt;,&lt;index&gt;,&lt;position from 4&gt;": flow-meter rows for
    ''' FormLiuLiangJi, kept in LiuLiangJiManager.
    ''' </summary>
    Public Sub CmdLiuLiangJi(ByVal mySplit() As String, ByVal myRecStr As String)
        Try
            Select Case mySplit(1)
                Case "begin"
                    LiuLiangJiManager.Clear()
                    FormLiuLiangJi.DisplayStatus("开始下载")
                Case "list"
                    Dim sm As New ClassSendMsg
                    If sm.FromStr(mySplit, 4) Then
                        sm.Vno = mySplit(2)
                        LiuLiangJiManager.Add(sm)
                    End If
                    FormLiuLiangJi.DisplayStatus("正在下载" & mySplit(2))
                Case "end"
                    FormLiuLiangJi.ShowList(LiuLiangJiManager.GetList())
                    FormLiuLiangJi.DisplayStatus("下载完成")
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdLiuLiangJi:" & myRecStr)
        End Try
    End Sub

    ''' <summary>
    ''' "cmddt,&lt;vsn&gt;,&lt;tid&gt;,&lt;distance&gt;,&lt;tips&gt;": a distance (maintenance) tip of a
    ''' vehicle; it is kept in dtList and written to the command log.
    ''' </summary>
    Public Sub CmdDistanceTIps(ByVal mySplit() As String)
        Try
            Dim dt As New DistanceTips
            dt.Vsn = CInt(mySplit(1))
            dt.Tid = mySplit(2)
            dt.Distance = CSng(mySplit(3))
            dt.TipsInfo = If(mySplit.Length > 4, mySplit(4), "")
            dt.BatchTime = Now
            dtList.RemoveAll(Function(d) d.Vsn = dt.Vsn)
            dtList.Add(dt)
            FrmGisClientNew.CmdLogWrite(String.Format("{0} 里程{1}:{2}", dt.Tid, dt.Distance, dt.TipsInfo))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDistanceTIps")
        End Try
    End Sub

    ''' <summary>
    ''' "cmdtangci,sql|details,begin|list|end,...": trip-count (趟次) rows for FormTangCiQuery;
    ''' sql rows are vno, count, date, notes; details rows are vno, date, details.
    ''' </summary>
    Public Sub CmdTangCi(ByVal mySplit() As String)
        Try
            Dim kind As String = mySplit(1)
            Dim flag As String = mySplit(2)
            Select Case kind
                Case "sql"
                    Select Case flag
                        Case "begin"
                            TangCiSql.Clear()
                        Case "list"
                            Dim t As New TangCISql
                            t.Vno = mySplit(3)
                            t.TcNum = CInt(mySplit(4))
                            t.RecDate = CDate(mySplit(5))
                            t.Notes = If(mySplit.Length > 6, mySplit(6), "")
                            TangCiSql.Add(t)
                        Case "end"
                            FormTangCiQuery.TangCiSQL = New List(Of TangCISql)(TangCiSql)
                    End Select
                Case "details"
                    Select Case flag
                        Case "begin"
                            TangCiDetails.Clear()
                        Case "list"
                            Dim t As New TangCIDetails
                            t.Vno = mySplit(3)
                            t.RecDate = CDate(mySplit(4))
                            t.Details = If(mySplit.Length > 5, mySplit(5), "")
                            TangCiDetails.Add(t)
                        Case "end"
                            FormTangCiQuery.TangCiDetails = New List(Of TangCIDetails)(TangCiDetails)
                    End Select
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdTangCi")
        End Try
    End Sub

    ''' <summary>
    ''' "cmdvmassql,&lt;ok|fail&gt;": the answer to saving the vehicles' map alert settings; it is
    ''' written to the map object log. "cmdvmassql,list,&lt;setting&gt;" (the answer to the request
    ''' after the zone download) is a vehicle's alert setting of a point, line or zone.
    ''' </summary>
    Public Sub CmdVmassql(ByVal mySplit() As String)
        Try
            If mySplit.Length > 3 Then plzManager.Add(mySplit, ConvertHashtableToList(vehiclelist)) : Exit Sub
            Dim result As String = If(mySplit.Length > 1, mySplit(1), "")
            FrmGisClientNew.CmdLogWrite("车辆报警设置保存" & If(result = "ok", "成功", "失败"))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdVmassql")
        End Try
    End Sub

    ''' <summary>
    ''' "cmdvehdisrep,begin|list|end,&lt;vno&gt;,&lt;start&gt;,&lt;end&gt;,&lt;distance&gt;": mileage rows for
    ''' FormVehicleDistanceReport, one answer for each vehicle of its download (the form empties its grid as
    ''' the download starts).
    ''' </summary>
    Public Sub CmdVehicleDistanceReport(ByVal mySplit() As String)
        Try
            Select Case mySplit(1)
                Case "begin"
                    FormVehicleDistanceReport.DisplayStatus("开始下载")
                Case "list"
                    FormVehicleDistanceReport.AddRow(New String() {mySplit(2), mySplit(3), mySplit(4), mySplit(5)})
                    FormVehicleDistanceReport.DisplayStatus("正在下载" & mySplit(2))
                Case "end"
                    FormVehicleDistanceReport.DisplayStatus("下载完成")
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdVehicleDistanceReport")
        End Try
    End Sub
#Region "点线区域保存"
    ''' <summary>
    ''' Thread-pool entry: writes the downloaded points to the point xml file, on the form's thread,
    ''' where the point list and the monitor map are redrawn from the file (plzManagerValue's events).
    ''' </summary>
    Public Sub SavePointToXmlFileInvoke(ByVal pts As Object)
        Try
            If InvokeRequired Then BeginInvoke(New Action(Of Object)(AddressOf SavePointToXmlFileInvoke), New Object() {pts}) : Exit Sub
            plzManagerValue.SavePointToXmlFile(CType(pts, List(Of NetLibrary.Mapx.MMapPoint)))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SavePointToXmlFileInvoke")
        End Try
    End Sub

    ''' <summary>Writes downloaded lines; the argument is {list of lines, object type}. As for points, on the form's thread.</summary>
    Public Sub SaveLineToXmlFileInvoke(ByVal o As Object)
        Try
            If InvokeRequired Then BeginInvoke(New Action(Of Object)(AddressOf SaveLineToXmlFileInvoke), New Object() {o}) : Exit Sub
            plzManagerValue.SaveLineToXmlFile(o)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SaveLineToXmlFileInvoke")
        End Try
    End Sub

    ''' <summary>Thread-pool entry: writes downloaded zones (kept as lines) to the zone xml file; {list, type}.</summary>
    Public Sub SaveZoneToXmlFileInvoke(ByVal o As Object)
        SaveLineToXmlFileInvoke(o)
    End Sub
#End Region
End Class
