''' <summary>
''' Holds one outgoing command with its content, serial and send time, and drives its retries with a
''' repeating timer that starts as soon as the object is built. Each tick before the fourth raises
''' NeedResendCmd. The fourth tick stops the timer, raises SendCmdFailed and disposes the command.
''' Both events carry the timer, not this object, as sender, and they fire on a thread-pool thread.
''' </summary>
Public Class ClassSendCommand
    Implements IDisposable
    Private WithEvents sendTimer As Timers.Timer
    Private cmdContentValue As Object
    Public Overrides Function ToString() As String
        ' Comma-joined text for logging. After Dispose the text fields are empty and SendTime
        ' shows DateTime's default value.
        Return SendTime & "," & Cmd & "," & CmdSn & "," & CmdContent & "," & TryCount
    End Function
    Public Property CmdContent() As Object
        Get
            Return Me.cmdContentValue
        End Get
        Set(value As Object)
            Me.cmdContentValue = value
        End Set
    End Property
    Private cmdSnValue As String
    Public Property CmdSn() As String
        Get
            Return Me.cmdSnValue
        End Get
        Set(value As String)
            Me.cmdSnValue = value
        End Set
    End Property
    Private cmdValue As String
    Public Property Cmd() As String
        Get
            Return Me.cmdValue
        End Get
        Set(value As String)
            Me.cmdValue = value
        End Set
    End Property
    Private sendTimeValue As New DateTime
    Public Property SendTime() As DateTime
        Get
            Return Me.sendTimeValue
        End Get
        Set(value As DateTime)
            Me.sendTimeValue = value
        End Set
    End Property
    Private tryCountValue As Integer
    Public ReadOnly Property TryCount() As Integer
        Get
            Return Me.tryCountValue
        End Get
    End Property
    Public Event NeedResendCmd(ByVal sender As Object, ByVal csc As ClassSendCommand)
    Public Event SendCmdFailed(ByVal sender As Object, ByVal csc As ClassSendCommand)
    Private Sub sendTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles sendTimer.Elapsed
        Try
            ' TryCount starts at 0, so with a 1000 ms interval resends are requested at about 1, 2
            ' and 3 seconds, and failure is raised at about 4 seconds.
            If TryCount < 3 Then
                RaiseEvent NeedResendCmd(sender, Me)
            Else
                sendTimer.Stop()
                RaiseEvent SendCmdFailed(sender, Me)
                ' A handler may already have disposed this command through Remove. The disposed
                ' flag then makes this call do nothing.
                Me.Dispose()
            End If
            tryCountValue += 1
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "sendTimer_Elapsed")
        End Try
    End Sub
    Sub New(ByVal t As Integer)
        sendTimer = New Timers.Timer(t)
        sendTimer.Start()
    End Sub
#Region "dispose pattern"
    ' To detect redundant calls
    Private disposedValue As Boolean ' IDisposable
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the first call does any work. The flag is set at the end in every case, so later
        ' calls return without touching the released timer.
        If Not Me.disposedValue Then
            If disposing Then
                Me.Cmd = Nothing
                Me.CmdContent = Nothing
                Me.CmdSn = Nothing
                ' Assigning Nothing to a DateTime gives its default value, and assigning it to the
                ' Integer count gives 0.
                Me.SendTime = Nothing
                Me.sendTimer.Stop()
                Me.sendTimer.Dispose()
                Me.sendTimer = Nothing
                Me.tryCountValue = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub
#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region
End Class
