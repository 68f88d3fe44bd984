' Tracks every command still awaiting an answer, one ClassCrcByteUdp per command, and removes an
' entry when its reply arrives, when its endpoint disconnects, or when it has no IP. Add numbers
' the command, stores it and returns its bytes for the caller to send, after which the entry's own
' timer does the resending. Both Remove overloads and RemoveDisConnect dispose the entry's timer
' before dropping it from the list, and Resend restarts one entry's retries. A separate timer here
' calls the parameterless RemoveDisConnect on the interval given to the constructor. Because
' crcList is touched from timer threads as well as from callers, syncObj guards it.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Net.Sockets

Public Class ClassCrcSendByteUdp
    Private WithEvents myTimerValue As Timers.Timer = New Timers.Timer
    ''' <summary>
    ''' Last serial number issued; it is only changed while syncObj is held.
    ''' </summary>
    Private serialNo As Integer = 0
    Private crcList As New List(Of ClassCrcByteUdp)
    Private syncObj As New Object()

    ''' <summary>
    ''' interval is in milliseconds and sets how often entries without an IP are purged.
    ''' </summary>
    Public Sub New(ByVal interval As Integer)
        myTimerValue.Interval = interval
        myTimerValue.Enabled = True
        myTimerValue.Start()
    End Sub
    ''' <summary>
    ''' 添加命令
    ''' </summary>
    Public Function Add(ByVal cmd As System.Array, ByVal rip As String, ByVal rport As Integer) As System.Array
        Try
            SyncLock syncObj
                ' The check runs before the increment, so the counter climbs 1, 2, … 65536, 65537
                ' and then wraps to 0.
                If serialNo > 65536 Then
                    serialNo = 0
                Else
                    serialNo += 1
                End If
                Dim crcNew As New ClassCrcByteUdp(serialNo, cmd, rip, rport)
                ' The first Nothing slot is reused before the list grows.
                For i As Integer = 0 To crcList.Count - 1
                    If (crcList.Item(i) Is Nothing) Then
                        crcList.Item(i) = crcNew
                        Return crcNew.GetCrcStr
                    End If
                Next
                crcList.Add(crcNew)
                Return crcNew.GetCrcStr
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCADDu1")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 移除命令
    ''' </summary>
    Public Sub Remove(ByVal sno As Integer)
        Try
            ' The lookup takes and releases the lock itself; if another thread removes the entry
            ' in between, List.Remove simply returns False.
            Dim crc As ClassCrcByteUdp = Me.GetCrcBySerialNo(sno)
            If Not (crc Is Nothing) Then

                SyncLock syncObj
                    crc.Dispose("crcok")
                    crcList.Remove(crc)
                End SyncLock
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCRemove")
        End Try
    End Sub


    Public Sub Remove(ByVal sendBytes As Byte(), ByVal ip As String, ByVal port As Integer)
        Try
            Dim crc As ClassCrcByteUdp = Me.GetCrcByIpPortContent(ip, port, sendBytes)
            If Not (crc Is Nothing) Then

                SyncLock syncObj
                    crc.Dispose("crcok")
                    crcList.Remove(crc)
                End SyncLock
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCRemove")
        End Try
    End Sub

    ''' <summary>
    ''' An entry matches only if its IP, port and every byte agree, and the first match in list
    ''' order wins. A sendBytes that is not a Byte array makes DirectCast throw, which is logged and
    ''' yields Nothing.
    ''' </summary>
    Public Function GetCrcByIpPortContent(ByVal rip As String, ByVal rport As Integer, ByVal sendBytes As Array) As ClassCrcByteUdp
        Try
            SyncLock syncObj
                For i As Integer = 0 To crcList.Count - 1
                    If Not (crcList(i) Is Nothing) Then
                        With crcList.Item(i)
                            If (.IP = rip And .Port = rport) Then
                                If (IsArrayEqual(DirectCast(.SendCmd, Byte()), DirectCast(sendBytes, Byte()))) Then
                                    Return crcList(i)
                                End If
                            End If
                        End With
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCrcBySerialNo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 判断数组是否相同
    ''' </summary>
    Public Function IsArrayEqual(ByVal srcByte As Byte(), ByVal dstByte As Byte()) As Boolean
        Try
            If (srcByte.Length <> dstByte.Length) Then
                Return False
            End If
            For i As Integer = 0 To srcByte.Length - 1
                If (srcByte(i) <> dstByte(i)) Then
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsArrayEqual")
        End Try
        Return False
    End Function


    ''' <summary>
    ''' 重发命令
    ''' </summary>
    Public Sub Resend(ByVal sno As Integer)
        Try
            Dim crc As ClassCrcByteUdp = Me.GetCrcBySerialNo(sno)
            If Not crc Is Nothing Then
                crc.ReSend()
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCResend")
        End Try

    End Sub
    ''' <summary>
    ''' 查找指令crc
    ''' </summary>
    Public Function GetCrcBySerialNo(ByVal sno As Integer) As ClassCrcByteUdp
        Try
            SyncLock syncObj
                For i As Integer = 0 To crcList.Count - 1
                    If Not (crcList(i) Is Nothing) Then
                        If (crcList(i).Sno = sno) Then Return crcList(i)
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCrcBySerialNo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 清空所有服务器连接已断开的
    ''' </summary>
    Public Sub RemoveDisConnect(ByVal rip As String, ByVal rport As Integer)
        Try
            Dim removeCRCList As New List(Of ClassCrcByteUdp)

            ' Candidates are gathered first and removed in a second loop, because removing inside
            ' this index loop would shift later items while the upper bound stays fixed.
            For i As Integer = 0 To crcList.Count - 1
                If Not (crcList(i) Is Nothing) Then
                    If (crcList(i).IP Is Nothing) Then
                        removeCRCList.Add(crcList(i))
                    Else
                        If (crcList(i).IP = rip And crcList(i).Port = rport) Then
                            removeCRCList.Add(crcList(i))
                        End If
                    End If
                End If
            Next
            For Each crc As ClassCrcByteUdp In removeCRCList
                ' Disposing stops the entry's resend timer, so it sends nothing further once it
                ' leaves the list.
                crc.Dispose("RemoveDisConnect")
                SyncLock syncObj
                    crcList.Remove(crc)
                End SyncLock
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCRemoveDisConnect")
        End Try

    End Sub
    ''' <summary>
    ''' 清空所有服务器连接已断开的
    ''' </summary>
    Public Sub RemoveDisConnect()
        Try
            Dim removeCRCList As New List(Of ClassCrcByteUdp)

            For i As Integer = 0 To crcList.Count - 1
                If Not (crcList(i) Is Nothing) Then
                    If (crcList(i).IP Is Nothing) Then removeCRCList.Add(crcList(i))
                End If
            Next
            For Each crc As ClassCrcByteUdp In removeCRCList
                crc.Dispose("RemoveDisConnect")
                SyncLock syncObj
                    crcList.Remove(crc)
                End SyncLock
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCRemoveDisConnect")
        End Try

    End Sub
    ''' <summary>
    ''' 获取校验值
    ''' </summary>
    Public Function GetCrcValue(ByVal cmd As String) As Integer
        Try
            Dim d As Char
            Dim szLen As Integer
            szLen = 0
            For Each d In cmd
                szLen = szLen Xor AscW(d)
            Next
            Return szLen
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCrcValue")
        End Try
        Return 0
    End Function


    ''' <summary>
    ''' Fires on the constructor's interval, on a thread-pool thread, to purge entries that have no
    ''' IP.
    ''' </summary>
    Private Sub myTimerValue_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles myTimerValue.Elapsed
        Me.RemoveDisConnect()
    End Sub
End Class
