' Holds one UDP command (its bytes, serial number and target IP and port) and resends it on a
' timer until it is disposed from outside or its retries run out. GetCrcStr arms the timer and
' hands the bytes back for the first send. Each Elapsed tick sends again and stretches the
' interval, and the fourth tick disposes the timer. ReSend resets the retry count, rebuilds the
' timer if it was disposed, restarts it and sends at once. The retry count and the disposed flag
' are shared between ReSend and the timer handler.
Imports System.Data.SqlClient
Imports System.Net.Sockets
Imports System.Threading
Imports Microsoft.VisualBasic
Public Class ClassCrcByteUdp
    ''' <summary>
    ''' Base resend interval in milliseconds; the Elapsed handler multiplies it by the retry count
    ''' to space out later resends.
    ''' </summary>
    Private reSendTime As Integer = 10000
    Private sNoValue As Integer
    Private ipValue As String
    Private portValue As Integer
    Private sendCmdValue As System.Array
    Private WithEvents myTimerValue As Timers.Timer = New Timers.Timer
    ''' <summary>
    ''' Starts at 1 and is bumped after every tick, so it reads 1, 2 and 3 on the three resends and
    ''' 4 when the timer is torn down.
    ''' </summary>
    Private reTryCOuntValue As Integer = 1
    ''' <summary>
    ''' Set by Dispose so that ReSend knows the timer must be recreated before it can be started
    ''' again.
    ''' </summary>
    Private timerDisposed As Boolean = False

    Public Sub New(ByVal serialNo As Integer, ByVal cmdArr As Byte(), ByVal rip As String, ByVal rport As Integer)
        Try
            sendCmdValue = cmdArr
            sNoValue = serialNo
            Me.IP = rip
            Me.Port = rport
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCrcNew")
        End Try
    End Sub

    Public Sub Dispose(ByVal source As String)
        Try
            myTimerValue.Stop()
            myTimerValue.Close()
            myTimerValue.Dispose()
            timerDisposed = True
            MyBase.Finalize()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCDispose")
        End Try
    End Sub

    ''' <summary>
    ''' The caller sends the returned bytes itself; this only starts the countdown to the first
    ''' resend, 10 seconds with the default interval.
    ''' </summary>
    Public Function GetCrcStr() As System.Array
        Try
            myTimerValue.Interval = reSendTime
            myTimerValue.Start()
            Return sendCmdValue
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCrcStr")
        End Try
        Return Nothing
    End Function
    Public ReadOnly Property Sno() As Integer
        Get
            Return sNoValue
        End Get
    End Property
    Public Property IP() As String
        Get
            Return ipValue
        End Get
        Set(ByVal value As String)
            ipValue = value
        End Set
    End Property
    Public Property Port() As Integer
        Get
            Return portValue
        End Get
        Set(ByVal value As Integer)
            portValue = value
        End Set
    End Property
    Public ReadOnly Property SendCmd() As System.Array
        Get
            Return sendCmdValue
        End Get
    End Property

    Public ReadOnly Property RetryCount() As Integer
        Get
            Return reTryCOuntValue
        End Get
    End Property

    Public Sub ReSend()
        Try
            reTryCOuntValue = 1
            If timerDisposed Then
                ' Assigning a WithEvents field moves the Elapsed handler onto the new timer, so
                ' resends resume without any explicit AddHandler.
                myTimerValue = New Timers.Timer(reSendTime)
                timerDisposed = False
            End If
            If Not (myTimerValue Is Nothing) Then

                myTimerValue.Interval = reSendTime
                myTimerValue.Start()
                Using udp As New UdpClient
                    udp.Send(sendCmdValue, sendCmdValue.Length, IP, Port)
                End Using
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCrcReSendByteUdp")
        End Try
    End Sub

    Private Sub myTimerValue_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles myTimerValue.Elapsed
        Try
            If RetryCount < 4 Then
                If Not (Me.IP Is Nothing) Then
                    Using udp As New UdpClient
                        udp.Send(sendCmdValue, sendCmdValue.Length, IP, Port)
                    End Using
                End If
                ' With the default 10000 ms, tick 1 sets 10000, tick 2 sets 20000 and tick 3 sets
                ' 30000, so resends fall 10 s, 20 s and 40 s after GetCrcStr and disposal comes at
                ' 70 s.
                myTimerValue.Interval = reSendTime * RetryCount
                My.Application.Log.WriteEntry(String.Format("重发命令：{0},第{1}次", BitConverter.ToString(sendCmdValue), RetryCount))
            Else
                Me.Dispose("myTimerValue_Elapsed")
            End If
            reTryCOuntValue += 1
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCrcmyTimerValue_TickUdp")
        End Try
    End Sub
End Class
