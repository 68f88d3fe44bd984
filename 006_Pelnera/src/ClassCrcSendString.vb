''' <summary>
''' The commands FrmMain sends with a check (crcList): each is sent as "crc,&lt;index&gt;,&lt;command&gt;"
''' and kept until the service center answers "crcok,&lt;index&gt;" (Remove) or "crcfail,&lt;index&gt;"
''' (Resend). A command still unanswered after the resend interval is sent again; one older than
''' the life time is dropped.
''' </summary>
Public Class ClassCrcSendString
    Private Class CrcItem
        Public Index As Integer
        Public Text As String
        Public Socket As Object
        Public FirstSent As DateTime
        Public LastSent As DateTime
    End Class

    Private ReadOnly items As New Dictionary(Of Integer, CrcItem)
    Private ReadOnly itemLock As New Object
    Private nextIndex As Integer = 0
    Private ReadOnly resendInterval As Integer
    Private ReadOnly lifeTime As Integer
    Private WithEvents checkTimer As New Timers.Timer

    ''' <summary>Both times are in milliseconds.</summary>
    Public Sub New(ByVal resendIntervalMilliseconds As Integer, ByVal lifeTimeMilliseconds As Integer)
        resendInterval = resendIntervalMilliseconds
        lifeTime = lifeTimeMilliseconds
        checkTimer.Interval = Math.Max(1000, resendIntervalMilliseconds \ 3)
        checkTimer.Start()
    End Sub

    ''' <summary>The number of commands waiting for their answer.</summary>
    Public ReadOnly Property Count As Integer
        Get
            SyncLock itemLock
                Return items.Count
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Sends a command (ending in ";") through the socket with a new index and keeps it; returns
    ''' the index.
    ''' </summary>
    Public Function Add(ByVal sendStr As String, ByVal socket As Object) As Integer
        Dim item As New CrcItem
        SyncLock itemLock
            nextIndex += 1
            item.Index = nextIndex
            item.Text = sendStr
            item.Socket = socket
            item.FirstSent = Now
            items(item.Index) = item
        End SyncLock
        Send(item)
        Return item.Index
    End Function

    ''' <summary>The answer crcok: the command has arrived.</summary>
    Public Sub Remove(ByVal index As Integer, ByVal socket As Object)
        SyncLock itemLock
            items.Remove(index)
        End SyncLock
    End Sub

    ''' <summary>The answer crcfail: the command is sent again, through the given socket.</summary>
    Public Sub Resend(ByVal index As Integer, ByVal socket As Object)
        Dim item As CrcItem = Nothing
        SyncLock itemLock
            If Not items.TryGetValue(index, item) Then Exit Sub
            If socket IsNot Nothing Then item.Socket = socket
        End SyncLock
        Send(item)
    End Sub

    Private Sub Send(ByVal item As CrcItem)
        item.LastSent = Now
        Try
            If item.Socket IsNot Nothing Then item.Socket.Send("crc," & item.Index & "," & item.Text)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Warning, "ClassCrcSendString.Send")
        End Try
    End Sub

    Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Dim resendList As New List(Of CrcItem)
        SyncLock itemLock
            For Each item As CrcItem In items.Values.ToList()
                If (Now - item.FirstSent).TotalMilliseconds >= lifeTime Then
                    items.Remove(item.Index)
                ElseIf (Now - item.LastSent).TotalMilliseconds >= resendInterval Then
                    resendList.Add(item)
                End If
            Next
        End SyncLock
        For Each item As CrcItem In resendList
            Send(item)
        Next
    End Sub
End Class
