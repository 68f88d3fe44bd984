Imports WindowsControlLibrary

''' <summary>
''' The ACC (ignition) report of a download, built like ClassLoadOnReportManager: the rows that
''' pair a state with the one before it, and the rows that found no partner. FormMutiReport clears
''' it before each download.
''' </summary>
Public Class ClassACCReportManager
    Public Property IsCollectEvent As Boolean

    Public Sub New(ByVal isCollect As Boolean)
        Me.IsCollectEvent = isCollect
    End Sub

    Public ReadOnly Property ACCList As New List(Of ClassExtendInfoReport)
    Public ReadOnly Property ACCOrphantList As New List(Of ClassExtendInfoReport)

    Public Sub Clear()
        Me.ACCList.Clear()
        Me.ACCOrphantList.Clear()
    End Sub

    ''' <summary>
    ''' The ignition runs of one vehicle's positions, in time order: each run pairs the position where
    ''' IsPowerOn took its value (Pre) with the one where it changed, the last run with the last
    ''' position (Cur). Clears first.
    ''' </summary>
    Public Sub BatchACC(ByVal points As List(Of ClassSendMsg))
        Clear()
        If points.Count = 0 OrElse Not IsCollectEvent Then Exit Sub
        Dim runStart As ClassSendMsg = points(0)
        For i As Integer = 1 To points.Count - 1
            If points(i).IsPowerOn <> runStart.IsPowerOn OrElse i = points.Count - 1 Then
                Me.ACCList.Add(New ClassExtendInfoReport With {.PreExtendInfo = runStart, .CurExtendInfo = points(i)})
                runStart = points(i)
            End If
        Next
    End Sub
End Class
