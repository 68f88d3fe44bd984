Imports System.Timers
Imports NetLibrary
''' <summary>
''' Sends a fixed heartbeat byte array over a TITCP connection each time a System.Timers.Timer
''' elapses, until the object is disposed.
''' </summary>
Public Class ClassHeartManager
  Implements IDisposable

  Protected disposed As Boolean = False

  Private isWriteLog As Boolean

  ''' <summary>
  ''' System.Timers.Timer raises Elapsed on a thread-pool thread and repeats by default, so sends
  ''' run off the caller's thread.
  ''' </summary>
  Private WithEvents myHeartTimer As New Timers.Timer
  Private sendTcp As NetLibrary.TITCP
  Private heartBytes(0) As Byte

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

  ' 第二个，也是受保护的方法，表示实际的处置操作。
  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not Me.disposed Then
      If disposing Then
        ' Only the first call does work: the timer is stopped and disposed, and both it and the
        ' byte array are set to Nothing.
        Me.myHeartTimer.Stop()
        Me.myHeartTimer.Dispose()
        Array.Resize(heartBytes, 0)
        Me.heartBytes = Nothing
        Me.myHeartTimer = Nothing
      End If

    End If
    Me.disposed = True
  End Sub


  ''' <summary>
  ''' Enabling the timer starts it at once, and the first send happens one interval (in
  ''' milliseconds) later. An interval of zero or less throws, is logged, and leaves the timer
  ''' stopped.
  ''' </summary>
  Public Sub New(clientTcp As TITCP, ch As ClassHeart, time As Integer, Optional writeLog As Boolean = False)
    Try
      Array.Resize(heartBytes, 0)
      sendTcp = clientTcp
      heartBytes = ch.ToBytes

      With Me.myHeartTimer
        .Interval = time
        .Enabled = True
      End With
      Me.isWriteLog = writeLog
    Catch ex As Exception
      CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHeartManager_New")
    End Try

  End Sub

  Public Sub New(clientTcp As TITCP, hb As Byte(), time As Integer, Optional writeLog As Boolean = False)
    Try
      Array.Resize(heartBytes, 0)
      sendTcp = clientTcp
      ' The caller's array is kept by reference, so later changes to it show up in the following
      ' sends.
      heartBytes = hb

      With Me.myHeartTimer
        .Interval = time
        .Enabled = True
      End With
      Me.isWriteLog = writeLog
    Catch ex As Exception
      CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHeartManager_New1")
    End Try
  End Sub



  Private Sub myHeartTimer_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles myHeartTimer.Elapsed
    Try
      ' A failed send is only logged, and the timer keeps firing.
      Me.sendTcp.Send(heartBytes)
      If Me.isWriteLog Then
        ' The log decodes the bytes as UTF-8, while ClassHeart.ToBytes encodes with
        ' Encoding.Default.
        CommonDll.ClassMyLog.WriteEntry("发送心跳-" & BitConverter.ToString(heartBytes) & "UTF8内容：" & System.Text.Encoding.UTF8.GetString(heartBytes))
      End If
    Catch ex As Exception
      CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "myHeartTimer_Elapsed")
    End Try

  End Sub

End Class
