''' <summary>
''' The transparent (pass-through) data document: the records of a "cmdtransdata" download, which
''' FrmMain hands over with AddData; DisplayStatus shows the download's progress.
''' </summary>
Public Class FormTransData
    Private Delegate Sub DelegateAddData(ByVal tdl As List(Of ClassTransData))
    Private Delegate Sub DelegateDisplayStatus(ByVal s As String)

    Private Sub FormTransData_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' InitColumns runs from Load and from AddData; its Count check keeps the three columns
        ' from being added twice.
        InitColumns()
    End Sub

    Private Sub InitColumns()
        With Me.DataGridViewTransData.Columns
            If .Count = 0 Then
                .Add("ColumnTid", "终端号")
                .Add("ColumnTime", "时间")
                .Add("ColumnData", "数据")
            End If
        End With
    End Sub

    Public Sub AddData(ByVal tdl As List(Of ClassTransData))
        If Me.InvokeRequired Then
            ' A call from another thread queues AddData on the UI thread and returns without
            ' waiting.
            Me.BeginInvoke(New DelegateAddData(AddressOf AddData), New Object() {tdl})
            Exit Sub
        End If
        InitColumns()
        ' Each call replaces the rows with tdl in list order; an empty list leaves an empty grid.
        Me.DataGridViewTransData.Rows.Clear()
        For Each td As ClassTransData In tdl
            Me.DataGridViewTransData.Rows.Add(td.Tid, td.RecDate, td.Data)
        Next
    End Sub

    Public Sub DisplayStatus(ByVal s As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateDisplayStatus(AddressOf DisplayStatus), New Object() {s})
            Exit Sub
        End If
        Me.ToolStripStatusLabel1.Text = s
    End Sub
End Class
