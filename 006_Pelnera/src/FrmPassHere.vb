' Lets the user draw rectangles on the map, sends a time-bounded query for them, shows the
' vehicles returned, and fills in their addresses. ButtonSelect_Click hides the form for drawing,
' and AddSelectedPoints records each rectangle's two corners. ButtonPassHereOk_Click sends the
' query and switches the grid from the four-column rectangle layout (InitLngLatTable) to the
' result layout (InitTable). GetAddr queues each result row's coordinates with addrManager.
' NeedSendAddr sends the address requests, and RecAddr writes each returned address back into the
' matching rows.
Imports WindowsControlLibrary
Imports WindowsControlLibrary.Mapx
Imports WindowsControlLibrary.MyControls
Public Class FrmPassHere

    Private WithEvents addrManager As New ClassTrackAddrManager
    '列表双击定位
    Private Sub DataGridViewPassHere_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewPassHere.CellClick
        Try
            ' A click on the column header row reports row index -1, which has no data row to
            ' read.
            If e.RowIndex = -1 Then
                Exit Sub
            End If
            Dim row As DataGridViewRow = DataGridViewPassHere.Rows(e.RowIndex)
            ' Only the result layout built by InitTable has these columns; the rectangle layout
            ' uses the Left/Right coordinate names instead.
            Dim lng As Decimal = row.Cells("ColumnLng").Value
            Dim lat As Decimal = row.Cells("ColumnLat").Value

            MapCenter(lng, lat, FrmGisClientNew.GMapMain, True)
            row = Nothing
        Catch ex As Exception
            FrmGisClientNew.SystemLogWrite(ex.Message & "CellClick")
        End Try
    End Sub

    '给当前list添加插入新行的序号
    Private Sub DataGridViewPassHere_RowsAdded(sender As Object, e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewPassHere.RowsAdded
        ' The row header shows a 1-based number, so the row at index 0 shows "1".
        Me.DataGridViewPassHere.Rows(e.RowIndex).HeaderCell.Value = CStr(e.RowIndex + 1)
    End Sub

    Public Sub InitTable()

        Dim columns = DataGridViewPassHere.Columns
        ' Clearing drops the rectangle columns so the grid can be reused for query results.
        columns.Clear()
        columns.Add("组名", "组名")
        columns.Add("车牌号", "车牌号")
        columns.Add("车速", "车速")
        ' RecAddr writes addresses into this column by name, and GetAddr and CellClick read
        ' ColumnLng and ColumnLat by name, so renaming any of them breaks those handlers.
        columns.Add("所在地", "所在地")
        columns.Add("时间", "时间")
        columns.Add("方向", "方向")
        columns.Add("ColumnLng", "经度")
        columns.Add("ColumnLat", "纬度")
        columns.Add("terminalID", "终端号")
        columns = Nothing
        With DataGridViewPassHere
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
        End With
    End Sub

    '排序后更新首列的序号
    Private Sub DataGridViewPassHere_Sorted(sender As Object, e As System.EventArgs) Handles DataGridViewPassHere.Sorted
        '排序后更新首列的序号
        For Each row As DataGridViewRow In Me.DataGridViewPassHere.Rows
            ' Sorting moves rows to new indices, so every header number is rewritten from the
            ' row's current index.
            Me.DataGridViewPassHere.Rows(row.Index).HeaderCell.Value = CStr(row.Index + 1)
        Next
    End Sub

    Private Sub ButtonPassHereOk_Click(sender As Object, e As EventArgs) Handles ButtonPassHereOk.Click
        Try
            If Me.DataGridViewPassHere.Rows.Count > 0 Then
                Dim gpsData = String.Empty
                For Each row As DataGridViewRow In Me.DataGridViewPassHere.Rows
                    ' AddSelectedPoints stores its second point in the Right columns and its first
                    ' in the Left columns, so east comes from p2 and west from p1. The string cell
                    ' values are converted to Single here.
                    Dim lngEast As Single = row.Cells("ColumnLngRight").Value
                    Dim latEast As Single = row.Cells("ColumnLatRight").Value
                    Dim lngWest As Single = row.Cells("ColumnLngLeft").Value
                    Dim latWest As Single = row.Cells("ColumnLatLeft").Value
                    NetLibrary.Mapx.ModuleMapx.DeCorrectLngLat(IsGoogleMap(FrmGisClientNew.GMapMain), lngEast, latEast)
                    NetLibrary.Mapx.ModuleMapx.DeCorrectLngLat(IsGoogleMap(FrmGisClientNew.GMapMain), lngWest, latWest)
                    ' Every rectangle adds a segment that starts with "*". Two rows give
                    ' "*w1//s1//e1//n1*w2//s2//e2//n2", using whatever values the variables hold
                    ' after the DeCorrectLngLat calls.
                    gpsData = gpsData & "*" & lngWest & "//" & latWest & "//" & lngEast & "//" & latEast
                Next
                ' The message has the form start,end,segments, and the segments part begins with
                ' the first "*".
                Dim strGpsData As String = UserControlDateTimePickerPassHere.StartTime & "," & UserControlDateTimePickerPassHere.EndTime & "," & gpsData
                FrmMain.SendMsgToComm("cmdpass", strGpsData)
                ' The rectangle rows are removed before the schema switch, so a new query needs
                ' new rectangles.
                Me.DataGridViewPassHere.Rows.Clear()
                Me.ToolStripStatusLabelPassHere.Text = "正在查询，请稍候..."
                Me.ButtonPassHereOk.Enabled = False
                Me.ButtonSelect.Enabled = False
                With DataGridViewPassHere
                    Dim columns As DataGridViewColumnCollection = .Columns
                    columns.Clear()
                    ' Columns were just cleared, so this test always passes and InitTable always
                    ' runs.
                    If columns.Count = 0 Then
                        .AllowUserToDeleteRows = False
                        InitTable()
                    End If
                    columns = Nothing
                End With
            End If
        Catch ex As Exception
            FrmGisClientNew.SystemLogWrite(ex.Message & "Pass")
        End Try
    End Sub

    Private Sub FrmPassHere_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        InitLngLatTable()
    End Sub

    Public Sub InitLngLatTable()
        With DataGridViewPassHere
            Dim columns As DataGridViewColumnCollection = .Columns
            ' Deletion is allowed here so the user can drop a rectangle before querying. The
            ' result layout turns deletion off.
            .AllowUserToDeleteRows = True
            columns.Clear()
            If columns.Count = 0 Then
                columns.Add("ColumnLngLeft", "经度")
                columns.Add("ColumnLatLeft", "纬度")
                columns.Add("ColumnLngRight", "经度")
                columns.Add("ColumnLatRight", "纬度")
            End If
            columns = Nothing
        End With
    End Sub

    Public Sub AddSelectedPoints(p1 As GMap.NET.PointLatLng, p2 As GMap.NET.PointLatLng)
        With DataGridViewPassHere
            Dim rows As DataGridViewRowCollection = .Rows
            ' Each coordinate is stored as text with five decimals, so 120.123456 becomes
            ' "120.12346".
            rows.Add(p1.Lng.ToString("f5"), p1.Lat.ToString("f5"), p2.Lng.ToString("f5"), p2.Lat.ToString("f5"))
            rows = Nothing
        End With
    End Sub

    Private Sub ButtonSelect_Click(sender As Object, e As EventArgs) Handles ButtonSelect.Click
        ' If the grid is still showing results, it is reset to the rectangle layout before a new
        ' rectangle is added.
        If Not IsContainsColumn("ColumnLngLeft") Then
            Me.InitLngLatTable()
        End If
        FrmGisClientNew.SearchRect(EnumCursorType.RectSelect)
        ' The form is hidden so the user can draw the rectangle on the map.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Scans columns by name. It is used to tell which of the two layouts the grid is showing.
    ''' </summary>
    Public Function IsContainsColumn(colName As String) As Boolean
        For Each c As DataGridViewColumn In DataGridViewPassHere.Columns
            If c.Name = colName Then
                Return True
            End If
        Next
        Return False

    End Function

    Private Sub 导出TXTToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出TXTToolStripMenuItem.Click
        Dim reportName = "区域查车"
        ' Both exports take the grid as it currently looks, so they export whichever layout is
        ' showing.
        Dim reportFile = WindowsControlLibrary.ModuleExcel.ExportDataGridViewToTxtFile(DataGridViewPassHere, reportName)
        ShowReportTxt(reportFile, reportName)
    End Sub

    Private Sub 导出EXCELToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出EXCELToolStripMenuItem.Click
        Dim sheetName = "区域查车"
        Dim title = "区域查车"
        ExportDataGridViewToExcel(DataGridViewPassHere, sheetName, title)
    End Sub

#Region "GetAddr"
    Public Sub GetAddr()
        Try
            ' The counter follows row order, so each queued entry carries the grid row index that
            ' RecAddr later writes to.
            Dim index As Integer = 0
            For Each row As DataGridViewRow In DataGridViewPassHere.Rows
                Dim lng As Double = row.Cells("ColumnLng").Value
                Dim lat As Double = row.Cells("ColumnLat").Value
                addrManager.Add(lng, lat, index, -1)
                index += 1
            Next
            addrManager.Start()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAddr")
        End Try
    End Sub

    Public Sub SetAddr(ByVal addRsp As ClassAddrRsp)
        Try
            ' Failures from the manager are logged and not rethrown.
            addrManager.Remove(addRsp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetAddr")
        End Try
    End Sub

    Private Sub addrManager_GetAddrOver(sender As Object) Handles addrManager.GetAddrOver

    End Sub

    Private Sub addrManager_NeedSendAddr(sender As Object, tr As ClassTrackAddr) Handles addrManager.NeedSendAddr
        Try
            ' The manager may raise this event off the UI thread. BeginInvoke posts the send to
            ' the form's thread without waiting for it.
            If Me.InvokeRequired Then
                Me.BeginInvoke(New DelegateInvokeObject(AddressOf SendAddrInvoke), New Object() {tr})
                Return
            End If

            SendAddrInvoke(tr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "addrManager_NeedSendAddr")
        End Try
    End Sub

    Sub SendAddrInvoke(tr)
        Try
            ' The request object is disposed when the Using block ends, after its bytes have been
            ' sent.
            Using addrReq = New ClassAddrReq
                With addrReq
                    .AddrCmd = EnumAddrCmd.AddrCmd_GetOneAddr
                    .CmdSrc = EnumAddrReqCmdSrc.CmdSrc_TimerMap
                    .IndexID = -1
                    .Lat = tr.Lat
                    .Lng = tr.lng
                    .SocketID = -1
                    .VehicleNo = String.Empty
                End With
                FrmGisClientNew.SendAddr(addrReq.ToBytes)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendAddrInvoke")
        End Try
    End Sub


    Private Sub addrManager_RecAddr(sender As Object, tr As ClassTrackAddr) Handles addrManager.RecAddr
        Try
            ' The sender must be a ClassAddrRsp. Anything else makes DirectCast throw, and the
            ' exception is logged.
            Dim addrRsp = DirectCast(sender, ClassAddrRsp)
            For Each kvp In tr.IndexList
                With DataGridViewPassHere
                    ' Every key in IndexList is a grid row index, so one address can fill several
                    ' rows.
                    .Rows(kvp.Key).Cells("所在地").Value = addrRsp.Addr
                End With
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetAddr")
        End Try
    End Sub
#End Region
End Class
