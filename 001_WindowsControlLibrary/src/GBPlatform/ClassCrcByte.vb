' Tracks one outgoing command and resends it on a timer until its retries run out. The constructor
' stores the bytes, the serial number and the connection. When asked, it also starts the timer at
' the given interval. Each Elapsed tick sends the same bytes again and lengthens the next wait.
' The fourth tick stops the timer, sets IsStopped and disposes. ReSend restarts the cycle from the
' first retry and sends at once, and Dispose releases the timer and clears the stored fields.
Imports System.Timers
Imports NetLibrary
Imports CommonDll
Namespace GBPlatform
Public Class ClassCrcByte
Implements IDisposable
    Protected disposed As Boolean = False
    Private _disposeSrc As String = ""

    ''' <summary>
    ''' Bytes sent on every retry; the constructor points this and sendCmdValue at the same array.
    ''' </summary>
    Private crcStr() As Byte = New Byte() {}
    ''' <summary>
    ''' Base retry interval in milliseconds; the constructor argument replaces this default.
    ''' </summary>
    Private reSendTime As Integer = 3000

    Private createDateValue As DateTime = Now
    Private sNoValue As Integer
    Private itcpValue As TITCP
    Private xorStrValue As String
    Private sendCmdValue() As Byte = New Byte() {}
    Private WithEvents myTimerValue As New Timer
    ''' <summary>
    ''' Starts at 1 and rises by one per tick; it is both the multiplier for the next interval and
    ''' the bound checked before stopping.
    ''' </summary>
    Private reTryCOuntValue As Integer = 1

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Sub Final()
        Finalize()
    End Sub
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Clean-up runs only while disposed is False, and the flag is raised only when disposing
        ' is True, as on the Dispose() path.
        If disposed = False Then
            If disposing Then
                disposed = True
            End If
            
            If myTimerValue IsNot Nothing Then
                Try
                    myTimerValue.Stop()
                    myTimerValue.Close()
                    myTimerValue.Dispose()
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCrcByte _myTimerValue" & ex.StackTrace)
                End Try
            Else
                ClassMyLog.WriteEntry(String.Format("停止timer:Sno:{0}, RetryCount:{1},myTimerValue is nothing", Sno, RetryCount))
            End If
            ' These resets make Sno, RetryCount, SendCmd and XorStr report zero or Nothing after
            ' disposal.
            crcStr = Nothing
            reSendTime = 0
            reTryCOuntValue = 0
            sendCmdValue = Nothing
            sNoValue = 0
            xorStrValue = Nothing
            _disposeSrc = Nothing
        End If
    End Sub

    Public Sub Disposes(ByVal src As String)
        _disposeSrc = src
        Call Dispose()
    End Sub
    Public Sub New(ByVal serialNo As Integer, ByVal cmd() As Byte, ByVal TITCP As TITCP, ByVal start As Boolean, ByVal reSendInterval As Integer)
        Try
            crcStr = cmd
            sendCmdValue = cmd
            xorStrValue = XorStr
            sNoValue = serialNo
            itcpValue = TITCP
            reSendTime = reSendInterval
            createDate = Now
            ' When start is False the timer stays idle until ReSend starts it.
            If start Then
                myTimerValue.Interval = reSendInterval
                myTimerValue.Start()
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCrcNew")
        End Try
    End Sub

    Public Property createDate() As DateTime
        Get
            Return createDateValue
        End Get
        Set(ByVal Value As DateTime)
            createDateValue = Value
        End Set
    End Property

    Public ReadOnly Property Sno() As Integer
        Get
            Return sNoValue
        End Get
    End Property

    Public ReadOnly Property TITCP() As TITCP
        Get
            Return itcpValue
        End Get
    End Property

    Public ReadOnly Property XorStr() As String
        Get
            Return xorStrValue
        End Get
    End Property

    Public ReadOnly Property SendCmd() As Byte()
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
            ' Resetting the counter to 1 gives the same 1x, 2x, 3x interval schedule as a freshly
            ' started object.
            reTryCOuntValue = 1
            If myTimerValue IsNot Nothing Then
                myTimerValue.Interval = reSendTime
                ' The timer starts before the send, so the retry cycle still runs if Send throws.
                myTimerValue.Start()
                ClassMyLog.WriteEntry(String.Format("222重发{0},{1}", Sno, BitConverter.ToString(crcStr)))
                TITCP.Send(crcStr)
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCrcReSendByte")
        End Try
    End Sub
    Private Sub myTimerValue_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles myTimerValue.Elapsed
        Try
            ' Worked schedule for a 3000 ms interval: tick 1 (count 1) sends and sets 3000, tick 2
            ' sends and sets 6000, tick 3 sends and sets 9000, and tick 4 sees count 4 and stops.
            ' That is three resends, with the last tick about 21 seconds after start.
            If RetryCount < 4 Then
                If TITCP IsNot Nothing Then TITCP.Send(crcStr)
                ' Setting Interval on a running System.Timers.Timer restarts its countdown, so the
                ' new value is the wait until the next tick.
                myTimerValue.Interval = reSendTime * RetryCount
            Else
                myTimerValue.Stop()
                IsStopped = True


                Call Dispose()
            End If
            reTryCOuntValue += 1

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCrcmyTimerValue_TickByte")
        End Try
    End Sub
    Private isStoppedValue As Boolean
    Public Property IsStopped() As Boolean
        Get
            Return isStoppedValue
        End Get
        Set(ByVal Value As Boolean)
            isStoppedValue = Value
        End Set
    End Property
    

End Class
End Namespace
