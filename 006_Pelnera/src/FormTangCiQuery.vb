''' <summary>
''' Requests two kinds of trip query results for a chosen time range and shows them in two grids.
''' The two download buttons do not fetch data themselves: they copy the range from
''' UserControlDateTimePickerTangCi and a command type onto FrmPosition, then show that form. The
''' grids are filled later, when other code assigns the TangCiSQL or TangCiDetails property, whose
''' setters rebuild the matching grid. Clicking a grid records its name so the save menu item knows
''' which grid to export to Excel.
''' </summary>
Public Class FormTangCiQuery
    ''' <summary>
    ''' Name of the grid clicked last. While it is still empty, the save menu item matches no case
    ''' and exports nothing.
    ''' </summary>
    Private clickDataGridView As String = String.Empty
    Private Sub ButtonDownLoadTangCi_Click(sender As System.Object, e As System.EventArgs) Handles ButtonDownLoadTangCi.Click
        Try
            With FrmPosition
                .StartTime = UserControlDateTimePickerTangCi.StartTime
                .EndTime = UserControlDateTimePickerTangCi.EndTime
                ' Selects the summary query. The details button sets a different command on the
                ' same form.
                .CmdType = WindowsControlLibrary.EnumCommCmd.CMD_TANG_CI_QUERY
                ' The form is shown with FrmMain as owner only when it is not yet visible.
                ' Otherwise a plain Show() is used.
                If Not .Visible Then
                    .Show(FrmMain)
                Else
                    .Show()
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub
   

    Private tangCiSqlValue As New List(Of TangCISql)
    Public Property TangCiSQL() As List(Of TangCISql)
        Get
            Return tangCiSqlValue
        End Get
        Set(ByVal value As List(Of TangCISql))
            ' The list is stored before the grid is touched, so the getter returns the new list
            ' even if filling the grid fails and the error is logged.
            tangCiSqlValue = value
            Try
                ' Rows are cleared on every assignment, so each result replaces the previous one.
                ' Columns are created only when the grid has none, which is on the first
                ' assignment.
                DataGridViewSql.Rows.Clear()
                With DataGridViewSql.Columns
                    If .Count = 0 Then
                        '创建栏
                        .Add("vno", "车牌号")
                        .Add("tcnum", "趟次数量")
                        .Add("recDate", "日期")
                        .Add("notes", "备注")
                    End If
                End With
                With DataGridViewSql
                    ' The widths are set by index, so they rely on the column order from the Add
                    ' calls above.
                    .Columns(0).Width = 60
                    .Columns(1).Width = 80
                    .Columns(2).Width = 140
                    .Columns(3).Width = 300
                End With
                ' If value is Nothing, For Each throws, and the Catch logs the error, leaving the
                ' grid empty. A list of two items adds two rows and raises RowsAdded for each.
                For Each item As TangCISql In value
                    With DataGridViewSql.Rows
                        ' The four values must keep the same order as the four columns.
                        .Add(item.Vno, item.TcNum, item.RecDate, item.Notes)
                    End With
                Next
            Catch ex As Exception
                FrmGisClientNew.SystemLogWrite(ex.Message + "TangCiSql")
            End Try
        End Set
    End Property
    Private tangCiDetailsValue As New List(Of TangCIDetails)
    Public Property TangCiDetails() As List(Of TangCIDetails)
        Get
            Return tangCiDetailsValue
        End Get
        Set(ByVal value As List(Of TangCIDetails))
            tangCiDetailsValue = value
            Try
                DataGridViewDetails.Rows.Clear()
                With DataGridViewDetails.Columns
                    If .Count = 0 Then
                        '创建栏
                        .Add("vno", "车牌号")
                        .Add("recDate", "日期")
                        .Add("notes", "备注")
                    End If
                End With
                With DataGridViewDetails
                    .Columns(0).Width = 60
                    .Columns(1).Width = 140
                    .Columns(2).Width = 300

                End With
                For Each item As TangCIDetails In value
                    With DataGridViewDetails.Rows
                        ' Details fills the third column, the one created as "notes".
                        .Add(item.Vno, item.RecDate, item.Details)
                    End With
                Next
            Catch ex As Exception
                FrmGisClientNew.SystemLogWrite(ex.Message + "TangCiSql")
            End Try
        End Set
    End Property


    Private Sub FormTangCiQuery_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ButtonDownLoadDetails_Click(sender As System.Object, e As System.EventArgs) Handles ButtonDownLoadDetails.Click
        Try
            With FrmPosition
                .StartTime = UserControlDateTimePickerTangCi.StartTime
                .EndTime = UserControlDateTimePickerTangCi.EndTime
                .CmdType = WindowsControlLibrary.EnumCommCmd.CMD_TANG_CI_DETAILS_QUERY
                If Not .Visible Then
                    .Show(FrmMain)
                Else
                    .Show()
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub 保存ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 保存ToolStripMenuItem.Click
        ' Compares against the grid Name values that the Click handlers store in
        ' clickDataGridView.
        Select Case clickDataGridView
            Case DataGridViewSql.Name
                Call WindowsControlLibrary.ModuleExcel.ExportDataGridViewToExcel(DataGridViewSql, "趟次统计信息", "趟次统计信息")
            Case DataGridViewDetails.Name
                Call WindowsControlLibrary.ModuleExcel.ExportDataGridViewToExcel(DataGridViewDetails, "趟次详细信息", "趟次详细信息")
        End Select
    End Sub

    Private Sub DataGridViewDetails_Click(sender As System.Object, e As System.EventArgs) Handles DataGridViewDetails.Click
        clickDataGridView = DataGridViewDetails.Name
    End Sub

    Private Sub DataGridViewSql_Click(sender As System.Object, e As System.EventArgs) Handles DataGridViewSql.Click
        clickDataGridView = DataGridViewSql.Name
    End Sub

    Private Sub DataGridViewDetails_RowsAdded(sender As Object, e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewDetails.RowsAdded
        Try
            ' Runs once for each row added by the TangCiDetails setter, using the index of the new
            ' row.
            WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewRowHeader(DataGridViewDetails, e.RowIndex)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DataGridViewDetails_RowsAdded")
        End Try
    End Sub

    Private Sub DataGridViewSql_RowsAdded(sender As Object, e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewSql.RowsAdded
        Try
            ' Runs once for each row added by the TangCiSQL setter. A failure here is written to
            ' the application log instead of the system log.
            WindowsControlLibrary.ModulePublicFunction.DisplayDatagridViewRowHeader(DataGridViewSql, e.RowIndex)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DataGridViewSql_RowsAdded")
        End Try
    End Sub
End Class
