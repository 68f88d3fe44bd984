' Keeps a grid of vehicles in a zone, numbered in sequence, with a text log of their enter and
' leave events. The sync button empties the grid, makes sure the columns exist and sends the F1064
' command. BatchSortTableInfo parses a message through ClassMonitor, adds or removes a row,
' renumbers the xuhao column and appends a log line. Menu items export or delete rows, and the log
' box clears itself once it grows past 200 lines.
Imports WindowsControlLibrary
Imports CommonDll

Public Class FormSortTable

    ''' <summary>
    ''' Clearing the rows before sending the request means the grid is rebuilt from scratch.
    ''' CheckCols runs first so that later row adds have columns to fill.
    ''' </summary>
    Private Sub ToolStripButtonSyncSortTable_Click(sender As Object, e As EventArgs) Handles ToolStripButtonSyncSortTable.Click
        Try
            Me.DataGridViewList.Rows.Clear()
            CheckCols()
            SendMsgToComm(EnumCommCmd.F1064, "")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripButtonSyncSortTable_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Columns are created only when the grid has none, so repeated calls are harmless. The names
    ''' xuhao and vno are looked up elsewhere in this class, so renaming them breaks lookups and
    ''' renumbering.
    ''' </summary>
    Sub CheckCols()
        Try
            With DataGridViewList
                If .ColumnCount = 0 Then
                    .Columns.Add("xuhao", "序号")
                    .Columns.Add("vno", "车牌号")
                    .Columns.Add("inzoneTime", "入站时间")
                    .Columns.Add("ptname", "站名")

                    .Columns(0).Width = 40
                    .Columns(1).Width = 100
                    .Columns(2).Width = 160
                    .Columns(3).Width = 300

                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CheckCols")
        End Try

    End Sub

    Sub SortDGVL()
        Try
            With Me.DataGridViewList
                .Sort(.Columns("xuhao"), System.ComponentModel.ListSortDirection.Ascending)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SortDGVL")
        End Try
    End Sub

    ''' <summary>
    ''' If GetVehicleFromStr returns False, nothing is added, removed or logged.
    ''' </summary>
    Sub BatchSortTableInfo(ByVal mystr() As String, ByVal vlist As Hashtable)
        CheckCols()
        Try
            Dim resvalue As Boolean
            Dim mon As New ClassMonitor
            resvalue = mon.GetVehicleFromStr(mystr, vlist)
            If resvalue = False Then Exit Sub
            Dim sti As New SortTableInfo
            With mon
                sti.VehicleNO = .Vno
                sti.Pointsn = .MyRemotePort
                ' A value of -1 means the vehicle left and 1 means it entered. Any other value
                ' leaves VAction unassigned here.
                Select Case .MyRecInterval
                    Case -1
                        sti.VAction = SortTableAction.Left
                    Case 1
                        sti.VAction = SortTableAction.enter
                End Select
                ' The monitor's MyRemoteHostIP and MyRecSpeed fields carry the station name and
                ' the sequence number for this table.
                sti.PtName = .MyRemoteHostIP
                sti.InZoneTime = mon.MyRecDate
                sti.SortIndex = mon.MyRecSpeed
            End With

            Select Case sti.VAction
                Case SortTableAction.enter
                    ' A repeated enter for a vehicle already listed skips the add but still
                    ' reaches the log line.
                    Dim ii As Integer = GetItemIndex(sti.VehicleNO)
                    If ii <> -1 Then
                        GoTo out0
                    End If
                    With DataGridViewList.Rows

                        ' A sequence number above 1 is used as given. Otherwise the row is
                        ' numbered Count+1, so with 3 rows a new vehicle gets 4.
                        If sti.SortIndex > 1 Then
                            .Add(sti.SortIndex, sti.VehicleNO, sti.InZoneTime, sti.PtName)
                        Else
                            .Add(.Count + 1, sti.VehicleNO, sti.InZoneTime, sti.PtName)
                        End If

                    End With
                Case SortTableAction.Left
                    Dim ii As Integer = GetItemIndex(sti.VehicleNO)
                    ' A leave for a vehicle not in the grid changes nothing but is still logged.
                    If ii = -1 Then Exit Select
                    With DataGridViewList
                        .Rows.RemoveAt(ii)
                    End With
                    ' Rows from the removed position onward take index+1, which keeps xuhao
                    ' contiguous. Removing index 1 of 4 rows turns the old numbers 3 and 4 into 2
                    ' and 3.
                    For Each dr As DataGridViewRow In DataGridViewList.Rows
                        If dr.Index >= ii Then
                            dr.Cells("xuhao").Value = dr.Index + 1
                        End If
                    Next
            End Select

' Both the normal path and the duplicate-enter jump arrive here, so every parsed message gets a
' log line.
out0:

            WriteSortTableLog(sti)

        Catch ex As Exception
            ' Errors in this method go to the GIS client's system log rather than to ClassMyLog.
            publicModule._frmGisClientNew.SystemLogWrite("BatchSortTable" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Formats the vehicle, time, action word and station into one line. An action other than enter
    ''' or Left leaves the action word empty.
    ''' </summary>
    Public Sub WriteSortTableLog(ByVal st As SortTableInfo)
        Try
            'Try to write log
            Dim logstr As String = String.Empty
            With st
                Dim actStr As String = String.Empty
                Select Case .VAction
                    Case SortTableAction.enter
                        actStr = "进入"
                    Case SortTableAction.Left
                        actStr = "离开"
                End Select
                logstr = String.Format("{0}于{1}{2}{3}", .VehicleNO, .InZoneTime, actStr, .PtName)
            End With
            ' The leading vbCrLf puts each entry on its own line.
            RichTextBoxLog.AppendText(vbCrLf & logstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "WriteSortTableLog")
        End Try
    End Sub

    ''' <summary>
    ''' Scans rows in order and returns the index of the first row whose vno cell equals vno. It
    ''' returns -1 when no row matches or an exception occurs.
    ''' </summary>
    Function GetItemIndex(vno As String) As Integer
        Try
            For Each dr As DataGridViewRow In Me.DataGridViewList.Rows
                If dr.Cells("vno").Value = vno Then
                    Return dr.Index
                End If
            Next dr
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetItemIndex")
        End Try
        Return -1
    End Function

    Private Sub DataGridViewList_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles DataGridViewList.RowsAdded
        Try
            ' Updates the header only for the row just added, starting at e.RowIndex.
            ModulePublicFunction.DisplayDatagridViewRowHeader(Me.DataGridViewList, e.RowIndex, "DataGridViewList_RowsAdded")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DataGridViewList_RowsAdded")
        End Try
    End Sub

    Private Sub DataGridViewList_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles DataGridViewList.RowsRemoved
        ' Refreshes all row headers, because removal shifts the positions of later rows.
        ModulePublicFunction.DisplayDatagridViewHeader(DataGridViewList)
    End Sub

    Private Sub RichTextBoxLog_TextChanged(sender As Object, e As EventArgs) Handles RichTextBoxLog.TextChanged
        ' Past 200 lines the whole log is wiped rather than trimmed.
        If Me.RichTextBoxLog.Lines.Length > 200 Then
            Me.RichTextBoxLog.Clear()
        End If
    End Sub

    Private Sub 保存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存ToolStripMenuItem.Click

    End Sub

    Private Sub 保存为EXCELToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存为EXCELToolStripMenuItem.Click
        ExportDataGridViewToExcel(Me.DataGridViewList, "出入站排序表", "出入站排序表")
    End Sub

    Private Sub 保存为文本ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存为文本ToolStripMenuItem.Click
        Dim myshowstr As String = ExportDataGridViewToTxtFile(Me.DataGridViewList, "出入站排序表")
        ShowReportTxt(myshowstr, "出入站排序表")
    End Sub

    Private Sub FormSortTable_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub DataGridViewList_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewList.CellContentClick

    End Sub

    Private Sub 删除ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 删除ToolStripMenuItem.Click
        Try
            With DataGridViewList
                Dim ii As Integer = .Rows.Count
                ' ii starts at Rows.Count, so with nothing selected the renumbering loop touches
                ' no row. Otherwise ii ends at the lowest selected index.
                For Each dro As DataGridViewRow In .SelectedRows
                    ii = Math.Min(ii, dro.Index)
                    .Rows.Remove(dro)
                Next
                ' Selecting indexes 2 and 5 of 7 rows gives ii = 2, and every remaining row from
                ' index 2 onward is renumbered to index+1.
                For Each dr As DataGridViewRow In .Rows
                    If dr.Index >= ii Then
                        dr.Cells("xuhao").Value = dr.Index + 1
                    End If
                Next
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "删除ToolStripMenuItem_Click")
        End Try
    End Sub
End Class
