' Keeps a grid of vehicles that are in a zone, each row holding a sequence number, plate, entry
' time and station name, plus a running text log of their movements. The sync button clears the
' grid, makes sure the columns exist and sends a GETSORTTABLE request through SendMsgToComm.
' BatchSortTableInfo parses a message with ClassMonitor, then adds a row when a vehicle enters or
' removes and renumbers rows when it leaves, logging each event. The delete menu removes selected
' rows and renumbers the same way, and the grid can be exported to Excel or text.
Imports WindowsControlLibrary
Public Class FormSortTable

    Private Sub ToolStripButtonSyncSortTable_Click(sender As Object, e As EventArgs) Handles ToolStripButtonSyncSortTable.Click
        Try
            DataGridViewList.Rows.Clear()
            ' Columns must exist before any row is added, because rows are added by positional
            ' values and looked up by the column names "xuhao" and "vno".
            CheckCols()
            SendMsgToComm(EnumCommCmd.GETSORTTABLE, "")
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToolStripButtonSyncSortTable_Click")
        End Try
    End Sub
    Public Sub CheckCols()
        Try
            With DataGridViewList
                ' Columns are only built when the grid has none, so repeated calls leave the
                ' layout and widths unchanged.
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
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CheckCols")
        End Try
    End Sub
    Public Sub SortDGVL()
        Try
            With DataGridViewList
                .Sort(.Columns("xuhao"), System.ComponentModel.ListSortDirection.Ascending)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SortDGVL")
        End Try
    End Sub
    Sub BatchSortTableInfo(mystr() As String, vlist As Hashtable)
        CheckCols()
        Dim resul As Boolean
        Dim vInfo As SortTableInfo
        Dim r As ClassMonitor
        Dim vr As DataGridViewRow
        Dim vItemIndex As Integer
        Try
            r = New ClassMonitor
            ' GetVehicleFromStr fills r's properties from the message; when it returns False the
            ' grid and log stay untouched.
            resul = r.GetVehicleFromStr(mystr, vlist)
            If resul Then
                vInfo = New SortTableInfo
                With vInfo
                    .VehicleNO = r.Vno
                    .Pointsn = r.MyRemotePort
                    ' MyRecInterval serves as the direction flag: 1 means enter and -1 means
                    ' leave. Any other value leaves VAction as New SortTableInfo set it.
                    Select Case r.MyRecInterval
                        Case 1
                            .VAction = SortTableAction.Enter
                        Case -1
                            .VAction = SortTableAction.Leave
                    End Select
                    ' The station name comes from MyRemoteHostIP and the sequence number from
                    ' MyRecSpeed, which CInt rounds to an integer.
                    .PtName = r.MyRemoteHostIP
                    .InZoneTime = r.MyRecDate
                    .SortIndex = CInt(r.MyRecSpeed)
                End With
                With vInfo
                    Select Case .VAction
                        Case SortTableAction.Enter
                            vItemIndex = Me.GetItemIndex(.VehicleNO)
                            ' A plate already in the grid is not added again, so a repeated enter
                            ' message changes nothing but the log.
                            If vItemIndex = -1 Then
                                With DataGridViewList.Rows
                                    ' A given index above 1 is used as it stands. Otherwise the
                                    ' row is numbered after the existing ones, for example 4 when
                                    ' 3 rows exist. The row is appended at the end either way, not
                                    ' inserted at its number.
                                    If vInfo.SortIndex > 1 Then
                                        .Add(vInfo.SortIndex, vInfo.VehicleNO, vInfo.InZoneTime, vInfo.PtName)
                                    Else
                                        .Add(.Count + 1, vInfo.VehicleNO, vInfo.InZoneTime, vInfo.PtName)
                                    End If
                                End With
                            End If
                        Case SortTableAction.Leave
                            vItemIndex = Me.GetItemIndex(.VehicleNO)
                            ' A leave message for a plate not in the grid removes nothing.
                            If vItemIndex <> -1 Then
                                With DataGridViewList
                                    .Rows.RemoveAt(vItemIndex)
                                End With
                                ' Only rows from the removed position on are renumbered. Removing
                                ' index 2 of 5 rows shifts the old rows 3 and 4 to indexes 2 and
                                ' 3, which get numbers 3 and 4.
                                For Each vr In DataGridViewList.Rows
                                    If vr.Index >= vItemIndex Then
                                        vr.Cells("xuhao").Value = vr.Index + 1
                                    End If
                                Next
                            End If
                    End Select
                    ' The log entry is written even when the enter or leave changed no row.
                    Me.WriteSortTableLog(vInfo)
                End With
            End If
        Catch ex As Exception
            FrmGisClientNew.SystemLogWrite("BatchSortTable" & ex.Message)
        End Try
    End Sub

    Sub WriteSortTableLog(st As SortTableInfo)
        Dim vAction As String
        Dim itemstr As String
        Dim vstr As String
        Try
            itemstr = String.Empty
            With st
                Select Case .VAction
                    Case SortTableAction.Enter
                        vAction = "进入"
                    Case SortTableAction.Leave
                        vAction = "离开"
                End Select
                ' The entry reads plate, 于, entry time, the action word and then the station name.
                vstr = String.Format("{0}于{1}{2}{3}", .VehicleNO, .InZoneTime, vAction, .PtName)
                RichTextBoxLog.AppendText(vbCrLf & vstr)
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteSortTableLog")
        End Try
    End Sub
    Function GetItemIndex(vno As String) As Integer
        Try
            For Each vr As DataGridViewRow In DataGridViewList.Rows
                ' The first row whose plate cell equals vno wins.
                If vr.Cells("vno").Value = vno Then
                    Return vr.Index
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetItemIndex")
        End Try
        ' -1 means not found, and it is also returned when the search throws.
        Return -1
    End Function
    Private Sub DataGridViewList_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles DataGridViewList.RowsAdded
        Try
            With DataGridViewList
                ' Sets the header of the newly added row, while removal refreshes every header.
                ModulePublicFunction.DisplayDatagridViewRowHeader(DataGridViewList, e.RowIndex)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DataGridViewList_RowsAdded")
        End Try
    End Sub

    Private Sub DataGridViewList_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles DataGridViewList.RowsRemoved
        ModulePublicFunction.DisplayDatagridViewHeader(DataGridViewList)
    End Sub

    Private Sub RichTextBoxLog_TextChanged(sender As Object, e As EventArgs) Handles RichTextBoxLog.TextChanged
        ' Once the log passes 200 lines it is cleared entirely rather than trimmed.
        If RichTextBoxLog.Lines.Length > 200 Then
            RichTextBoxLog.Clear()
        End If
    End Sub

    Private Sub 保存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存ToolStripMenuItem.Click

    End Sub

    Private Sub 保存为EXCELToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存为EXCELToolStripMenuItem.Click
        WindowsControlLibrary.ModuleExcel.ExportDataGridViewToExcel(DataGridViewList, "出入站排序表", "出入站排序表")
    End Sub

    Private Sub 保存为文本ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存为文本ToolStripMenuItem.Click
        Dim myfilepath As String
        ' The text export returns the file path, which is then opened for display.
        myfilepath = WindowsControlLibrary.ModuleExcel.ExportDataGridViewToTxtFile(DataGridViewList, "出入站排序表")
        ShowReportTxt(myfilepath, "出入站排序表")
    End Sub

    Private Sub FormSortTable_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub DataGridViewList_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewList.CellContentClick

    End Sub

    Private Sub 删除ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 删除ToolStripMenuItem.Click
        Try
            With DataGridViewList
                ' Starting at Count means that, with nothing selected, no row meets the
                ' renumbering condition below.
                Dim vItemIndex As Integer = .Rows.Count
                For Each row As DataGridViewRow In .SelectedRows
                    ' The lowest index is read before Remove, because removing a row shifts the
                    ' indexes of the rows after it.
                    vItemIndex = Math.Min(vItemIndex, row.Index)
                    .Rows.Remove(row)
                Next
                ' Renumbers from the lowest removed position, so the numbers stay consecutive in
                ' row order.
                For Each vr As DataGridViewRow In .Rows
                    If vr.Index >= vItemIndex Then
                        vr.Cells("xuhao").Value = vr.Index + 1
                    End If
                Next
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "删除ToolStripMenuItem_Click")
        End Try
    End Sub
End Class
