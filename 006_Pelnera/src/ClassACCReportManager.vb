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
End Class
