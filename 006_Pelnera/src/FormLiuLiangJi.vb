Imports WindowsControlLibrary

''' <summary>
''' The flow-meter (流量计) report document: the rows of a "cmdllj" download that FrmMain keeps in
''' LiuLiangJiManager and hands over with ShowList.
''' </summary>
Public Class FormLiuLiangJi
    ''' <summary>
    ''' ShowList re-posts itself through this delegate when it is called from a thread other than
    ''' the form's.
    ''' </summary>
    Private Delegate Sub DelegateShowList(ByVal sml As List(Of ClassSendMsg))
    Private Delegate Sub DelegateDisplayStatus(ByVal s As String)

    ''' <summary>
    ''' The Count check lets both Load and ShowList call this without adding the six columns twice.
    ''' </summary>
    Private Sub FormLiuLiangJi_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        With Me.DataGridViewLiuLiangJi.Columns
            If .Count = 0 Then
                .Add("ColumnVno", "车牌号")
                .Add("ColumnTime", "时间")
                .Add("ColumnOil", "流量")
                .Add("ColumnSpeed", "速度")
                .Add("ColumnLng", "经度")
                .Add("ColumnLat", "纬度")
            End If
        End With
    End Sub

    Public Sub DisplayStatus(ByVal s As String)
        If Me.InvokeRequired Then
            ' BeginInvoke queues the call on the UI thread and returns at once, so the caller does
            ' not wait for the label.
            Me.BeginInvoke(New DelegateDisplayStatus(AddressOf DisplayStatus), New Object() {s})
            Exit Sub
        End If
        Me.ToolStripStatusLabel1.Text = s
    End Sub

    Public Sub ShowList(ByVal sml As List(Of ClassSendMsg))
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateShowList(AddressOf ShowList), New Object() {sml})
            Exit Sub
        End If
        Try
            ' Rows.Add needs the columns, so they are added here if Load has not run yet.
            If Me.DataGridViewLiuLiangJi.Columns.Count = 0 Then FormLiuLiangJi_Load(Me, EventArgs.Empty)
            ' Each call replaces the whole grid with sml, in list order.
            Me.DataGridViewLiuLiangJi.Rows.Clear()
            For Each sm As ClassSendMsg In sml
                ' Values follow the column order set in Load.
                Me.DataGridViewLiuLiangJi.Rows.Add(sm.Vno, sm.MyRecDate, sm.Oil, sm.MyRecSpeed, sm.MyRecLongtitude, sm.MyRecLatitude)
            Next
        Catch ex As Exception
            ' Errors are only logged; rows added before the failure stay.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormLiuLiangJi.ShowList")
        End Try
    End Sub
End Class
