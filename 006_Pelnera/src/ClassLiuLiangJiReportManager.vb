Imports WindowsControlLibrary

''' <summary>
''' The flow-meter (流量计) report rows of one download ("cmdllj"), kept by FrmMain.LiuLiangJiManager
''' for FormLiuLiangJi.
''' </summary>
Public Class ClassLiuLiangJiReportManager
    Private ReadOnly rows As New List(Of ClassSendMsg)

    Public Sub Clear()
        SyncLock rows
            rows.Clear()
        End SyncLock
    End Sub

    Public Sub Add(ByVal sm As ClassSendMsg)
        SyncLock rows
            rows.Add(sm)
        End SyncLock
    End Sub

    ''' <summary>A copy of the rows held, in the order they came.</summary>
    Public Function GetList() As List(Of ClassSendMsg)
        SyncLock rows
            Return New List(Of ClassSendMsg)(rows)
        End SyncLock
    End Function
End Class
