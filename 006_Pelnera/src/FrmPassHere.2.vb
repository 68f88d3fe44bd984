' Lets the user mark rectangular map areas, sends a time range plus those rectangles as one query,
' and then reuses the same grid to list the returned vehicles. The grid switches between two
' column layouts: InitLngLatTable builds four corner columns for the selected rectangles, and
' InitTable builds the result columns. ButtonPassHereOk reads the corner columns before it
' replaces them, so it only works while the corner layout is active. For address lookup, GetAddr
' queues every result row's coordinates with its row index in addrManager, NeedSendAddr turns each
' queued point into a request sent through the main form, and RecAddr writes the returned address
' into the 所在地 cell of each listed row.
Imports CommonDll
Imports NetLibrary.Mapx
Imports WindowsControlLibrary

Public Class FrmPassHere

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind NeedSendAddr, RecAddr and GetAddrOver to this
    ''' one instance, which GetAddr and SetAddr also use.
    ''' </summary>
    Private WithEvents addrManager As New ClassTrackAddrManager
    Private Sub DataGridViewPassHere_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewPassHere.CellClick
        Try
            ' A click on the column header row reports RowIndex -1 and has no coordinates to
            ' centre on.
            If e.RowIndex = -1 Then
                Exit Sub
            End If
            With DataGridViewPassHere.Rows(e.RowIndex)
                ' ColumnLng and ColumnLat exist only in the result layout, so in the corner layout
                ' this lookup throws and the Catch logs it.
                Dim dlng As Decimal = .Cells("ColumnLng").Value
                Dim dlat As Decimal = .Cells("ColumnLat").Value
                MapCenter(dlng, dlat, _frmGisClientNew.GMapMain, True)
            End With
        Catch ex As Exception
            _frmGisClientNew.SystemLogWrite(ex.Message & "CellClick") '窗体内有关闭时dispose出错
        End Try
    End Sub

    Private Sub DataGridViewPassHere_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewPassHere.RowsAdded
        ' Row headers are numbered from 1, so the row at index 0 shows "1".
        DataGridViewPassHere.Rows(e.RowIndex).HeaderCell.Value = (e.RowIndex + 1).ToString
    End Sub
    ''' <summary>
    ''' Other methods look up the column names ColumnLng, ColumnLat and 所在地, not the header texts,
    ''' so renaming them breaks CellClick, GetAddr and RecAddr.
    ''' </summary>
    Public Sub InitTable()

        With DataGridViewPassHere.Columns
            .Clear()
            .Add("组名", "组名")
            .Add("车牌号", "车牌号")
            .Add("车速", "车速")
            .Add("所在地", "所在地")
            .Add("时间", "时间")
            .Add("方向", "方向")
            .Add("ColumnLng", "经度")
            .Add("ColumnLat", "纬度")
            .Add("terminalID", "终端号")
        End With
        DataGridViewPassHere.SelectionMode = DataGridViewSelectionMode.FullRowSelect '修复鼠标单击选择行后不能单击编辑单元格
    End Sub
    ''' <summary>
    ''' Sorting reorders the rows, so the headers are renumbered from each row's new index.
    ''' </summary>
    Private Sub DataGridViewPassHere_Sorted(sender As Object, e As EventArgs) Handles DataGridViewPassHere.Sorted
        Dim curRow As DataGridViewRow
        For Each curRow In DataGridViewPassHere.Rows
            DataGridViewPassHere.Rows.Item(curRow.Index).HeaderCell.Value = (curRow.Index + 1).ToString()
        Next curRow
    End Sub
    '开始串口查询
    Private Sub ButtonPassHereOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPassHereOk.Click
        Try
            ' When no rectangle has been selected, nothing is sent and the grid keeps its layout.
            If DataGridViewPassHere.Rows.Count > 0 Then
                Dim str_pointlatlng As String = String.Empty
                Dim dataLatlng As DataGridViewRow
                Dim lngRight As Single
                Dim latRight As Single
                Dim lngLeft As Single
                Dim latLeft As Single
                For Each dataLatlng In DataGridViewPassHere.Rows
                    lngRight = CSng(dataLatlng.Cells("ColumnLngRight").Value)
                    latRight = CSng(dataLatlng.Cells("ColumnLatRight").Value)
                    lngLeft = CSng(dataLatlng.Cells("ColumnLngLeft").Value)
                    latLeft = CSng(dataLatlng.Cells("ColumnLatLeft").Value)
                    ' Each corner goes through DeCorrectLngLat before it is formatted, with a flag
                    ' saying whether the main map is a Google map.
                    DeCorrectLngLat(IsGoogleMap(_frmGisClientNew.GMapMain), lngRight, latRight)
                    DeCorrectLngLat(IsGoogleMap(_frmGisClientNew.GMapMain), lngLeft, latLeft)
                    ' Each rectangle adds "*lngLeft//latLeft//lngRight//latRight", so two rows
                    ' give "*a//b//c//d*e//f//g//h" and the string always starts with "*".
                    str_pointlatlng &= "*" & lngLeft & "//" & latLeft & "//" & lngRight & "//" & latRight
                Next
                ' The payload is "start,end,*…", for example "S,E,*1//2//3//4".
                Dim queryPars As String = Me.UserControlDateTimePickerPassHere.StartTime & "," & _
                Me.UserControlDateTimePickerPassHere.EndTime & "," & str_pointlatlng
                FrmMain.SendMsgToComm("cmdpass", queryPars)
                ' The grid is cleared and switched to the result layout only after the command has
                ' been sent, and both buttons are left disabled by this method.
                DataGridViewPassHere.Rows.Clear()
                ToolStripStatusLabelPassHere.Text = "正在查询，请稍候..."
                ButtonPassHereOk.Enabled = False
                ButtonSelect.Enabled = False
                With DataGridViewPassHere.Columns
                    .Clear()
                    ' Clear has just emptied Columns, so Count is 0 and this branch always runs.
                    If .Count = 0 Then
                        DataGridViewPassHere.AllowUserToDeleteRows = False '不可以删除行
                        Call InitTable() '初始化表,添加列
                    End If

                End With

            End If
        Catch ex As Exception
            _frmGisClientNew.SystemLogWrite(ex.Message & "Pass")
        End Try
    End Sub

    Private Sub FrmPassHere_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Call InitLngLatTable()
    End Sub
    Public Sub InitLngLatTable()
        With DataGridViewPassHere.Columns

            ' In the corner layout the user can delete a row to drop a rectangle, while the result
            ' layout turns deletion off.
            DataGridViewPassHere.AllowUserToDeleteRows = True '可以删除行
            .Clear()
            ' Columns was just cleared, so the four corner columns are always added.
            If .Count = 0 Then
                .Add("ColumnLngLeft", "经度")
                .Add("ColumnLatLeft", "纬度")
                .Add("ColumnLngRight", "经度")
                .Add("ColumnLatRight", "纬度")
            End If
        End With
    End Sub
    ''' <summary>
    ''' Values are added in corner-column order (p1 longitude, p1 latitude, p2 longitude, p2
    ''' latitude) with five decimals, so 116.4 is stored as "116.40000", and the corner layout must
    ''' be active.
    ''' </summary>
    Public Sub AddSelectedPoints(ByVal p1 As GMap.NET.PointLatLng, ByVal p2 As GMap.NET.PointLatLng)
        With DataGridViewPassHere.Rows
            .Add(p1.Lng.ToString("f5"), p1.Lat.ToString("f5"), p2.Lng.ToString("f5"), p2.Lat.ToString("f5"))
        End With
    End Sub
    Private Sub ButtonSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelect.Click
        ' If the grid still shows results, it is switched back to corners, which discards those
        ' results, before the user draws a new rectangle and the form hides.
        If Not IsContainsColumn("ColumnLngLeft") Then Call InitLngLatTable()
        _frmGisClientNew.SearchRect(EnumCursorType.MacroSelect)
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Compares against each column's Name, not its header text, with case-sensitive equality.
    ''' </summary>
    Public Function IsContainsColumn(ByVal colName As String) As Boolean
        For Each item As DataGridViewColumn In DataGridViewPassHere.Columns
            If item.Name = colName Then Return True

        Next
        Return False
    End Function

    ''' <summary>
    ''' 导出TXT
    ''' </summary>
    Private Sub 导出TXTToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出TXTToolStripMenuItem.Click
        Dim strFilePath As String = WindowsControlLibrary.ExportDataGridViewToTxtFile(DataGridViewPassHere, "区域查车")
        Call Functions.ShowReportTxt(strFilePath, "区域查车")
    End Sub

    ''' <summary>
    ''' EXCEL导出
    ''' </summary>
    Private Sub 导出EXCELToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出EXCELToolStripMenuItem.Click
        Call WindowsControlLibrary.ExportDataGridViewToExcel(Me.DataGridViewPassHere, "区域查车", "区域查车")
    End Sub
#Region "地址解析"
    ''' <summary>
    ''' 查询缓存地址
    ''' </summary>
    Public Sub GetAddr()
        Try
            Dim i As Integer = 0
            ' i matches the row's position, so the reply can later be written back to that row,
            ' and -1 is passed through unchanged.
            For Each SortRow As DataGridViewRow In Me.DataGridViewPassHere.Rows
                Dim triLng As Double = CDbl(SortRow.Cells("ColumnLng").Value)
                Dim triLat As Double = CDbl(SortRow.Cells("ColumnLat").Value)
                addrManager.Add(triLng, triLat, i, -1)
                i = i + 1
            Next
            ' Started only after every row has been queued.
            addrManager.Start()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAddr")
        End Try
    End Sub
    ''' <summary>
    ''' 接收到地址
    ''' </summary>
    ''' <param name="addRsp"></param>
    Public Sub SetAddr(ByVal addRsp As WindowsControlLibrary.ClassAddrRsp)
        Try
            ' Only hands the response to addrManager, and the grid cell is filled later by the
            ' RecAddr handler.
            addrManager.Remove(addRsp)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetAddr")
        End Try
    End Sub

    Private Sub addrManager_GetAddrOver(ByVal sender As Object) Handles addrManager.GetAddrOver
    End Sub

    Private Sub addrManager_NeedSendAddr(ByVal sender As Object, ByVal tr As ClassTrackAddr) Handles addrManager.NeedSendAddr
        Try
            ' The event may arrive off the UI thread, so BeginInvoke posts the send to the form's
            ' thread without waiting for it.
            If Me.InvokeRequired Then
                BeginInvoke(New Functions.DelegateInvokeObject(AddressOf SendAddrInvoke), tr)
            Else
                SendAddrInvoke(tr)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "addrManager_NeedSendAddr")
        End Try
    End Sub
    Public Sub SendAddrInvoke(ByVal tr As Object)
        Try
            ' IndexID and SocketID are -1 and VehicleNo is empty, so only the coordinates describe
            ' the request, and tr is an Object, so Lat and lng are bound late.
            Using ClientNewReq As New WindowsControlLibrary.ClassAddrReq
                With ClientNewReq
                    .AddrCmd = WindowsControlLibrary.EnumAddrCmd.GetAddr
                    .CmdSrc = WindowsControlLibrary.EnumAddrReqCmdSrc.Track
                    .IndexID = -1
                    .Lat = tr.Lat
                    .Lng = tr.lng
                    .SocketID = -1
                    .VehicleNo = String.Empty
                End With
                _frmGisClientNew.SendAddr(ClientNewReq.ToBytes)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendAddrInvoke")
        End Try
    End Sub

    Private Sub addrManager_RecAddr(ByVal sender As Object, ByVal tr As ClassTrackAddr) Handles addrManager.RecAddr
        Try
            ' The sender must be the ClassAddrRsp, otherwise DirectCast throws and the error is
            ' logged.
            Dim clientAddr As WindowsControlLibrary.ClassAddrRsp = DirectCast(sender, WindowsControlLibrary.ClassAddrRsp)

            ' Each key in IndexList is a grid row index queued by GetAddr, and every such row
            ' receives the same address.
            For Each kv As KeyValuePair(Of Integer, Integer) In tr.IndexList
                With DataGridViewPassHere
                    .Rows(kv.Key).Cells("所在地").Value = clientAddr.Addr
                End With

            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetAddr")
        End Try
    End Sub
#End Region

End Class
