' Formats the selected rows of a DataGridView as text: a line of column header texts, then one
' line per selected row, with three spaces after every value. A menu click also opens at most one
' debug window per terminal id. Open windows are tracked in debugFormHash, keyed by TId, until
' each window's FormClosed handler removes its entry. The file also declares the VehicleList
' property, which the debug lookup searches, and several delegate types for the class.
Imports System.Text
Imports WindowsControlLibrary

Partial Public Class FrmGisClientNew
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>
    '''  复制表中选中行的内容
    ''' </summary>
    Public Function CopyContentFromDataGridViewSelectedRows(ByVal dgv As DataGridView) As String
        ' With no selected rows the result is an empty string, so not even the header line is
        ' produced.
        If dgv.SelectedRows.Count = 0 Then
            Return ""
        End If
        Dim sb As New StringBuilder
        sb.AppendLine(GetDataGridViewHeaders(dgv))
        For Each r As DataGridViewRow In dgv.SelectedRows
            sb.AppendLine(GetDataGridViewRowContent(r))
        Next
        Return sb.ToString
    End Function
    Public Function GetDataGridViewRowContent(ByVal r As DataGridViewRow) As String
        Dim i As Integer = 0
        Dim sb As New StringBuilder
        While i < r.Cells.Count
            ' Values are joined with &, so a cell holding Nothing adds nothing but its padding;
            ' cells "A" and "B" give "A   B   ", with trailing spaces.
            sb.Append(r.Cells(i).Value & Space(3))
            i = i + 1
        End While
        Return sb.ToString()
    End Function
    Public Function GetDataGridViewHeaders(dgv As DataGridView) As String
        Dim i As Integer
        Dim sb As New StringBuilder
        For i = 0 To dgv.Columns.Count - 1
            ' Every column index is visited, hidden or not, matching the row loop, which walks
            ' every cell.
            sb.Append(dgv.Columns(i).HeaderText & Space(3))
        Next
        Return sb.ToString
    End Function

    Private Sub 调试ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 调试ToolStripMenuItem.Click
        Try
            Dim vnoStr As String = ToolStripMenuVehicleName

            Dim result As ClassVehicleInfo = Nothing
            result = WindowsControlLibrary.ModuleOther.GetVehicleInfoByVno(vnoStr, Me.VehicleList)

            ' When no vehicle in VehicleList matches the number, nothing is opened.
            If result Is Nothing Then
                Exit Sub
            End If

            ' A second click for a terminal that already has a window does nothing; the existing
            ' window is not brought forward.
            If Not debugFormHash.Contains(result.TId) Then
                Dim f As New FormDebug
                With f

                    .TabText = String.Format("车牌号:{0}终端号{1}调试窗口", vnoStr, result.TId)
                    .Text = String.Format("车牌号:{0}终端号{1}调试窗口", vnoStr, result.TId)
                    .Tag = String.Format("车牌号:{0}终端号{1}调试窗口", vnoStr, result.TId)
                    .tid = result.TId
                    .vno = result.VehicleNO
                    .ShowInTaskbar = False
                    .Show(FrmMain.DockPanelMain)
                    ' The close handler frees the terminal id, so a later click can open a new
                    ' window.
                    AddHandler f.FormClosed, AddressOf FormDebugClosed
                End With

                ' The entry is added only after Show succeeds; if an earlier step throws, the
                ' exception is logged and nothing is recorded.
                debugFormHash.Add(result.TId, f)
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "调试ToolStripMenuItem_Click")
        End Try
    End Sub
    Public Sub FormDebugClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        ' sender is the closing debug window; removing its tid keeps debugFormHash in step with
        ' the open windows.
        Dim f As FormDebug = sender
        If Not f Is Nothing Then
            debugFormHash.Remove(f.tid)
        End If
    End Sub

    Public Delegate Sub DelegateBytesInvoke(ByVal sendbytes() As Byte)

    Private Delegate Sub DelegateSendToComm(ByVal cmdStr As String)

    Private Delegate Sub DelegateSystemLogWriteDoInvoke(ByVal logStr As String)

    Private Delegate Sub DelegateCmdLogWriteDoInvoke(ByVal logStr As String)

    ''' <summary>
    ''' 调度执行匹配时，提示信息窗口
    ''' </summary>
    Private Delegate Sub DelegatePopUpDoInvoke(ByVal logStr As String)

    Private Delegate Sub DelegateVehicleListAddDisp(ByVal vl As Hashtable)
    ''' <summary>
    ''' 将收到的消息添加到列表框中，这里异步调度
    ''' </summary>
    ''' <param name="recMsgInfo"></param>
    Private Delegate Sub DelegateAddMsgListInvoke(ByVal recMsgInfo As PublicClass.RecMsgInfo)

    Public Delegate Sub DelegateDataGridDispAddInvoke(ByVal recstr() As String)

    Private Delegate Sub DelegateAddAlertMsgListDoInvoke(ByVal alertMsg As List(Of ClassAlertMsg))

    ''' <summary>
    ''' 报警
    ''' </summary>
    Public Delegate Sub DelegateCmdAlert(ByVal mystr() As String)


    Private Delegate Sub DelegateDataGridFocusInvoke(ByVal args() As Object)

    ''' <summary>
    ''' This is the table GetVehicleInfoByVno searches by vehicle number in the debug menu handler.
    ''' </summary>
    Public Property VehicleList As Hashtable

    Private Delegate Sub DelegateRefreshOnlineVehicleCountDo()

    Private Delegate Sub DelegateDoRecStr(ByVal myRecStr As Object)


    Private Delegate Sub DelegateInvoke(ByVal para As Object)

End Class
