' Reads and writes a serial port with a producer/consumer split. A System.Timers.Timer polls the
' port and enqueues each chunk of received bytes. A thread-pool loop started by OpenSerialPort
' dequeues the chunks and raises RecSerialPortPacket once per chunk. The queue is the state the
' two threads share, and every access to it is under SyncLock. Nothing is read or sent until
' OpenSerialPort has opened the port.
Imports CommonDll
Imports System.IO.Ports
Imports System.Threading

Public Class ClassSerialPort
    ''' <summary>
    ''' Raised on the consumer thread. The same chunk goes into both byte arguments, along with a
    ''' new TcpClientConnState and an empty device id.
    ''' </summary>
    Public Event RecSerialPortPacket(sender As Object, ar As TcpClientConnState, entirePacket() As Byte, recBytes() As Byte, deviceId As String)

    Dim WithEvents serialPortValue As New SerialPort
    Dim WithEvents serialPortReadTimer As New System.Timers.Timer

    Dim WithEvents SerialPortDataQueue As New Queue(Of Byte())

    Private _serialPortName As String = ""
    Private _isWriteLog As Boolean = False

    Public Sub Write(ByVal str As String)
        ' Text is sent as its UTF-8 bytes.
        Dim data() As Byte = System.Text.Encoding.UTF8.GetBytes(str)
        Me.Write(data)
    End Sub

    ''' <summary>
    ''' Bytes are sent only while the port is open, yet the hex log entry is written either way when
    ''' logging is on.
    ''' </summary>
    Public Sub Write(ByVal sendBytes() As Byte)
        With serialPortValue
            If .IsOpen Then
                .Write(sendBytes, 0, sendBytes.Length)
            End If
        End With
        If _isWriteLog Then
            ClassMyLog.WriteEntry(String.Format("给{0}发送{1}", _serialPortName, BitConverter.ToString(sendBytes)))
        End If
    End Sub

    ''' <summary>
    ''' Only records the port name and the log flag; the port stays closed until OpenSerialPort
    ''' runs.
    ''' </summary>
    Public Sub New(serialPortName As String, isWriteLog As Boolean)
        _serialPortName = serialPortName
        _isWriteLog = isWriteLog
    End Sub

    ''' <summary>
    ''' Stops polling and closes any previous port, then builds a new 8-N-1 port with no handshake;
    ''' a baud value that matches no case stays 9600. Assigning the WithEvents field moves the
    ''' handlers to the new port. With isFst, the timer gets its 100 ms interval and one more
    ''' endless consumer loop is queued. Otherwise only the timer restarts, and an already running
    ''' loop keeps draining the queue.
    ''' </summary>
    Public Sub OpenSerialPort(ByVal baudRate As EnumBaudrate, isFst As Boolean)
        Try
            Dim p = My.Computer.Ports
            serialPortReadTimer.Stop()
            serialPortValue.Close()
            Dim baud As Integer = 9600
            Select Case baudRate
                Case EnumBaudrate._9600
                    baud = 9600
                Case EnumBaudrate._57600
                    baud = 57600
                Case EnumBaudrate._38400
                    baud = 38400
                Case EnumBaudrate._19200
                    baud = 19200
                Case EnumBaudrate._115200
                    baud = 115200
            End Select

            serialPortValue = New SerialPort(_serialPortName, baud, Parity.None, 8, StopBits.One)
            With serialPortValue
                .Handshake = Handshake.None
            End With
            serialPortValue.Open()
            ClassMyLog.WriteEntry(String.Format("串口{0}打开成功", _serialPortName))
            If isFst Then
                serialPortReadTimer.Interval = 100
                serialPortReadTimer.Start()
                ThreadPool.QueueUserWorkItem(AddressOf BatchPortReceived)
            Else
                serialPortReadTimer.Start()
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, String.Format("OpenSerialPort:{0}", _serialPortName) & ex.StackTrace)
        End Try
    End Sub

    Private Sub portValue_DataReceived(sender As Object, e As SerialDataReceivedEventArgs) Handles serialPortValue.DataReceived

    End Sub

    Private Sub portValue_ErrorReceived(sender As Object, e As SerialErrorReceivedEventArgs) Handles serialPortValue.ErrorReceived

    End Sub

    Private Sub portValue_PinChanged(sender As Object, e As SerialPinChangedEventArgs) Handles serialPortValue.PinChanged

    End Sub

    Private Sub portValue_Disposed(sender As Object, e As EventArgs) Handles serialPortValue.Disposed

    End Sub

    ''' <summary>
    ''' Each tick reads at most 4096 waiting bytes and trims the buffer to the count read, so
    ''' listeners see the exact length. It then enqueues the chunk under the lock. Errors, such as
    ''' reading a closed port, are logged, and the next tick tries again.
    ''' </summary>
    Private Sub th_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles serialPortReadTimer.Elapsed
        Try
            With serialPortValue
                Dim buf(4095) As Byte
                Dim rl As Integer = .Read(buf, 0, Math.Min(.BytesToRead, buf.Length))
                If rl > 0 Then
                    Array.Resize(buf, rl)
                    SyncLock SerialPortDataQueue
                        SerialPortDataQueue.Enqueue(buf)
                    End SyncLock
                    If _isWriteLog Then
                        ClassMyLog.WriteEntry(String.Format("收到{0}的{1}", _serialPortName, BitConverter.ToString(buf)))
                    End If
                End If

            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, String.Format("th_Elapsed,{0},{1}", _serialPortName, ex.StackTrace))
        End Try
    End Sub

    ''' <summary>
    ''' Runs forever. Each chunk is dequeued under the lock, but the event is raised outside it, so
    ''' slow handlers do not hold up the timer. An exception from a handler is logged and the loop
    ''' goes on; an empty queue costs a 10 ms sleep.
    ''' </summary>
    Public Sub BatchPortReceived()
        Try
            While (True)
                Dim d As Byte() = Nothing
                SyncLock SerialPortDataQueue
                    If SerialPortDataQueue.Count > 0 Then d = SerialPortDataQueue.Dequeue
                End SyncLock
                If d IsNot Nothing Then
                    Try
                        RaiseEvent RecSerialPortPacket(Me, New TcpClientConnState, d, d, "")
                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, String.Format("BatchPortReceived,{0},{1}", _serialPortName, ex.StackTrace))
                    End Try

                Else
                    System.Threading.Thread.Sleep(10)
                End If

            End While


        Catch ex As Exception
            ClassMyLog.WriteException(ex, String.Format("BatchPortReceived,{0},{1}", _serialPortName, ex.StackTrace))
        End Try
    End Sub
End Class
