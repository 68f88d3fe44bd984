' Manages a blocked-phone list for the current center through three server endpoints (add, query,
' delete) and shows the results in a grid bound to a DataTable. The add button is a two-step
' toggle: the first click unlocks inputs and disables delete and query, and the second validates,
' posts, restores the buttons and re-queries. Query rebuilds the table and hands the decoded list
' to FormTaxiCall.blackPhoneList. Delete sends whatever phone is in the text box, which a grid
' click fills, and then re-queries.
Imports CommonDll
Imports NetLibrary
Imports WindowsControlLibrary

Public Class FormCallPhoneBlack

    ''' <summary>
    ''' One call helper, typed to WeixinOpenResult, serves add, query and delete, and each response
    ''' is read through its ErrorCode and GResult.
    ''' </summary>
    Private mvcCall As New ClassMVCCall(Of WeixinOpenResult)(isWriteLog, "", Nothing, "")
    Private jsHelper As New ClassJSONHelper
    ''' <summary>
    ''' Bound as the grid's DataSource in InitLogDataTable, so rows added here appear in the grid;
    ''' its column names are the keys used when filling rows and reading clicked cells.
    ''' </summary>
    Private dgvLogDatatable As New DataTable
    Private Sub FormCallPhoneBlack_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' InitLogDataTable must run before any query, because rows are written by column name.
        EnableControl(False)
        InitLogDataTable()

    End Sub

    Private Sub YnButtonCreate_Click(sender As Object, e As EventArgs) Handles YnButtonCreate.Click
        Try
            ' The button caption acts as the mode flag: the first click switches to confirm mode
            ' and the second click submits.
            If YnButtonCreate.Text = "添加" Then
                YnButtonCreate.Text = "确定"
                Call EnableControl(True)
                ' While an entry is pending, delete and query stay disabled so the grid and text
                ' boxes can't change underneath it.
                YnButtonDelete.Enabled = False
                YnButtonQuery.Enabled = False

            Else
                Dim phone = Trim(TextBoxPhone.Text)
                Dim reason = Trim(TextBoxReason.Text)
                ' Validation runs before the mode resets. For example, "12345" has length 5, so a
                ' message shows and the form stays in confirm mode for correction.
                If phone.Length < 7 Then
                    MsgBox("电话长度过短", MsgBoxStyle.Critical)
                    Exit Sub
                End If
                YnButtonCreate.Text = "添加"
                Call EnableControl(False)
                YnButtonDelete.Enabled = True
                YnButtonQuery.Enabled = True
                ' The add result isn't checked here; the re-query below refreshes the grid
                ' whatever CreateBlackPhone reported.
                Call CreateBlackPhone(Trim(TextBoxPhone.Text), Trim(TextBoxReason.Text))
                Call QueryBlackPhone()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Posts centersn, phone and reason. A null response or a nonzero ErrorCode only shows a
    ''' message, with GResult appended to the failure text.
    ''' </summary>
    Public Sub CreateBlackPhone(phone As String, reason As String)
        Try
            Dim url = $"{serverUrl}/ws/wxopen/TaxiBlackPhoneAdd"
            Dim ps As New List(Of KeyValuePair(Of String, String))
            Dim p1 As New KeyValuePair(Of String, String)("centersn", UserInfo.CenterSN)
            ps.Add(p1)
            Dim p2 As New KeyValuePair(Of String, String)("phone", phone)
            ps.Add(p2)
            Dim p3 As New KeyValuePair(Of String, String)("reason", reason)
            ps.Add(p3)
            Dim isNeedShowErrInfo = False
            Dim err = ""
            Dim j = mvcCall.GetMvcCallData(url, ps, isNeedShowErrInfo, err)
            If j Is Nothing Then
                MsgBox("服务失败", MsgBoxStyle.Critical)
                Exit Sub
            End If

            If j.ErrorCode <> 0 Then
                MsgBox("创建失败" & j.GResult, MsgBoxStyle.Critical)
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)

        End Try
    End Sub
    ''' <summary>
    ''' Toggles only the operator and reason boxes; the phone box keeps its state.
    ''' </summary>
    Public Sub EnableControl(b As Boolean)
        TextBoxOprUser.Enabled = b
        TextBoxReason.Enabled = b
    End Sub


    Private Sub YnButtonQuery_Click(sender As Object, e As EventArgs) Handles YnButtonQuery.Click

        Try
            Call EnableControl(False)
            Call QueryBlackPhone()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' If the fetch returns Nothing after a service error, server error or exception, the early
    ''' exit leaves the grid and the shared list untouched.
    ''' </summary>
    Public Sub QueryBlackPhone()
        Try
            Dim list = QueryBlackPhoneList()
            If list Is Nothing Then
                Exit Sub
            End If
            With dgvLogDatatable
                ' Rows are cleared and rebuilt, so the grid always mirrors the latest successful
                ' response.
                .Rows.Clear()
                For Each it In list
                    Dim r = .NewRow
                    r("序号") = it.id
                    r("禁用电话") = it.tel
                    r("创建日期") = it.createDate
                    r("操作人") = it.oprUser
                    r("禁用原因") = it.reason
                    .Rows.Add(r)
                Next
            End With

            ' Gives FormTaxiCall the same list, keeping that form in step with each successful
            ' query.
            FormTaxiCall.blackPhoneList = list

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Sends centersn with an empty phone. On success GResult is decoded by JsonDeserializerUzip
    ''' into the list, and every failure path shows a message and returns Nothing.
    ''' </summary>
    Public Function QueryBlackPhoneList() As List(Of ClassTaxiCallPhoneBlack)
        Try
            Dim url = $"{serverUrl}/ws/wxopen/TaxiBlackPhoneQuery"
            Dim ps As New List(Of KeyValuePair(Of String, String))
            Dim p1 As New KeyValuePair(Of String, String)("centersn", UserInfo.CenterSN)
            ps.Add(p1)
            Dim p2 As New KeyValuePair(Of String, String)("phone", "")
            ps.Add(p2)
            Dim isNeedShowErrInfo = False
            Dim err = ""
            Dim j = mvcCall.GetMvcCallData(url, ps, isNeedShowErrInfo, err)
            If j Is Nothing Then
                MsgBox("服务失败", MsgBoxStyle.Critical)
                Return Nothing

            End If

            If j.ErrorCode <> 0 Then
                MsgBox("查询失败" & j.GResult, MsgBoxStyle.Critical)
                Return Nothing
            End If
            Return jsHelper.JsonDeserializerUzip(Of List(Of ClassTaxiCallPhoneBlack))(j.GResult)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function


    Private Sub 导出EXCELToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出EXCELToolStripMenuItem.Click
        ' The minute-precision timestamp prefixes both the file name and title arguments, so two
        ' exports in the same minute get the same name.
        ExportDataGridViewToExcel(YDataGridViewlist, Now.ToString("yyyyMMddHHmm") & "电话黑名单", Now.ToString("yyyyMMddHHmm") & "电话黑名单")
    End Sub


    Sub InitLogDataTable()
        With dgvLogDatatable
            .Clear()
            .Columns.Add(NewDataTableCol("序号", "序号", 20, False))
            .Columns.Add(NewDataTableCol("禁用电话", "禁用电话", 20, False))
            .Columns.Add(NewDataTableCol("创建日期", "创建日期", 40, False))
            .Columns.Add(NewDataTableCol("操作人", "操作人", 40, False))
            .Columns.Add(NewDataTableCol("禁用原因", "禁用原因", 40, False))

        End With

        With YDataGridViewlist
            ' Clearing DataSource before binding makes the grid rebuild its columns from the
            ' table, and the width lookups by name below rely on those columns.
            .DataSource = Nothing
            .DataSource = dgvLogDatatable

            .Columns("序号").Width = 80

            .Columns("创建日期").Width = 120
            .Columns("禁用电话").Width = 100
            .Columns("操作人").Width = 120
            .Columns("禁用原因").Width = 300
        End With
    End Sub


    Private Sub YDataGridViewlist_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles YDataGridViewlist.CellContentClick
        Try
            ' An index of -1 means a header row or column was clicked, which carries no data.
            If e.RowIndex = -1 Or e.ColumnIndex = -1 Then
                Exit Sub
            End If
            Dim row = YDataGridViewlist.Rows(e.RowIndex)
            If (row Is Nothing) Then
                Exit Sub
            End If

            ' Copies the row into the inputs so that the delete button, which reads TextBoxPhone,
            ' targets this number.
            TextBoxPhone.Text = row.Cells("禁用电话").Value
            TextBoxOprUser.Text = row.Cells("操作人").Value
            TextBoxReason.Text = row.Cells("禁用原因").Value
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub YnButtonDelete_Click(sender As Object, e As EventArgs) Handles YnButtonDelete.Click
        Try
            Dim url = $"{serverUrl}/ws/wxopen/TaxiBlackPhoneDelete"
            Dim ps As New List(Of KeyValuePair(Of String, String))
            Dim p1 As New KeyValuePair(Of String, String)("centersn", UserInfo.CenterSN)
            ps.Add(p1)
            ' The phone sent is whatever the box holds, usually set by a grid click.
            Dim p2 As New KeyValuePair(Of String, String)("phone", Trim(TextBoxPhone.Text))
            ps.Add(p2)
            Dim isNeedShowErrInfo = False
            Dim err = ""
            Dim j = mvcCall.GetMvcCallData(url, ps, isNeedShowErrInfo, err)
            If j Is Nothing Then
                MsgBox("服务失败", MsgBoxStyle.Critical)
                Exit Sub
            End If

            If j.ErrorCode <> 0 Then
                MsgBox("删除失败" & j.GResult, MsgBoxStyle.Critical)
            Else
                MsgBox("删除成功")
            End If

            ' Re-queries after both success and failure so the grid reflects the server's current
            ' list.
            Call QueryBlackPhone()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)

        End Try
    End Sub

End Class
