' Tracks sent commands awaiting acknowledgement, each a ClassCrcByte stored in a synchronized
' Hashtable under its serial number. GetSerialNo hands out rolling serial numbers, and Add stores
' an entry and sends the bytes over its TITCP connection. Resend and Remove act on an entry by
' number, and Remove disposes it with the reason "crcok". A timer calls the parameterless
' RemoveDisConnect, which purges entries with no connection, stopped entries and entries over
' three minutes old; the socket overload purges one connection's entries.
Imports NetLibrary
Imports CommonDll.ClassMyLog
Namespace GBPlatform
    Public Class ClassCrcSendByte
        Private WithEvents myTimerValue As New Timers.Timer
        Private serialNo As Integer = 0
        ''' <summary>
        ''' Keys are Integer serial numbers and values are ClassCrcByte. The synchronized wrapper
        ''' guards single calls, but enumeration still needs SyncRoot, which the RemoveDisConnect
        ''' methods take.
        ''' </summary>
        Private crcListHash As Hashtable = Hashtable.Synchronized(New Hashtable)
        Private syncObj As Object = New Object
        Private overTime As Integer
        Private lockObj As New Object
        ''' <summary>
        ''' interval is the sweep period in milliseconds and is also passed to every ClassCrcByte as
        ''' its overTime.
        ''' </summary>
        Public Sub New(ByVal interval As Integer)
            overTime = interval
            With myTimerValue
                .Interval = interval
                .Enabled = True
                .Start()
            End With

        End Sub
        Public Function GetCrcListCount() As Integer
            Return crcListHash.Count
        End Function
        ''' <summary>
        ''' 这是专门为设置中心等，而写的
        ''' </summary>
        Public Function GetSerialNo(ByVal cmd() As Byte, ByVal TITCP As NetLibrary.TITCP) As UInt16
            Try
                SyncLock lockObj
                    ' The number wraps after 65530 back to 1, so after 65530 the next call returns
                    ' 1, never 0, and numbers are reused after a full cycle. The lock makes the
                    ' increment and the wrap one step for concurrent callers.
                    System.Threading.Interlocked.Add(serialNo, 1)
                    If serialNo > 65530 Then
                        serialNo = 1
                    End If
                    ' With a connection, the number is reserved by a new entry created with the
                    ' flag False, unless an entry already holds it, in which case that entry is
                    ' left in place. Without a connection, the number is returned and nothing is
                    ' stored.
                    If TITCP IsNot Nothing Then
                        Dim a As ClassCrcByte = CType(crcListHash.Item(serialNo), ClassCrcByte)
                        If a Is Nothing Then
                            a = New ClassCrcByte(serialNo, cmd, TITCP, False, overTime)
                            crcListHash.Add(serialNo, a)
                            Return serialNo

                        Else
                            crcListHash.Item(serialNo) = a
                            Return serialNo

                        End If
                    Else
                        Return serialNo
                    End If
                End SyncLock
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "CRCADDBytes1")
            End Try
            ' Reached only after an exception, returning whatever serialNo holds at that point.
            Return serialNo

        End Function
        Public Sub Add(ByVal cmd() As Byte, ByVal TITCP As NetLibrary.TITCP, ByVal oriCmd As EnumGBMsgDefine, ByVal sno As Integer)
            Try
                ' Created with the flag True, unlike the entries GetSerialNo creates, and replaces
                ' any entry already stored under sno.
                Dim a As New ClassCrcByte(sno, cmd, TITCP, True, overTime)
                If crcListHash.ContainsKey(sno) = False Then
                    crcListHash.Add(sno, a)
                Else
                    crcListHash(sno) = a
                End If
                ' The entry is stored before the send, so a Send that throws still leaves it in
                ' the table for Resend or the timer sweep.
                TITCP.Send(cmd)
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "CRCADDbytes12")
            End Try
        End Sub
        Public Sub Remove(ByVal sno As Integer)
            Try

                Dim classCrcValue As ClassCrcByte
                ' Item returns Nothing for a missing key, so removing an unknown or already
                ' removed number does nothing.
                classCrcValue = CType(crcListHash.Item(sno), ClassCrcByte)
                If classCrcValue IsNot Nothing Then

                    crcListHash.Remove(sno)
                    classCrcValue.Disposes("crcok")
                End If
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "CRCRemove")
            End Try
        End Sub
        Public Sub Resend(ByVal sno As Integer)
            Try
                Dim classCrcValue As ClassCrcByte
                classCrcValue = CType(crcListHash.Item(sno), ClassCrcByte)
                If classCrcValue IsNot Nothing Then

                    classCrcValue.ReSend()
                End If
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "CRCResend")
            End Try
        End Sub

        Public Function UnFormatCmdStr(ByVal cmd As String) As String
            If cmd Is Nothing Then
                Return String.Empty
            Else
                ' Example: "a~b^c" becomes "a,b;c".
                cmd = cmd.Replace("~", ",")
                cmd = cmd.Replace("^", ";")
                Return cmd
            End If
        End Function

        Public Sub RemoveDisConnect(ByVal socket As Integer)
            Try

                Dim a As New List(Of Integer)
                ' Matches are only collected while SyncRoot is held, because removing from the
                ' table while enumerating Values would invalidate the enumerator. Disposal and
                ' removal happen after the lock is released.
                SyncLock crcListHash.SyncRoot
                    For Each cv As ClassCrcByte In crcListHash.Values
                        ' Entries without a connection are purged along with those on the given
                        ' socket handle.
                        If cv.TITCP Is Nothing Then
                            a.Add(cv.Sno)
                        ElseIf cv.TITCP.socketHandle = socket Then
                            a.Add(cv.Sno)
                        End If

                    Next
                End SyncLock
                For Each s As Integer In a

                    Dim cs As ClassCrcByte = crcListHash.Item(s)
                    If cs IsNot Nothing Then
                        cs.Dispose()
                    End If
                    crcListHash.Remove(s)
                Next
            Catch ex As Exception

                WriteException(ex, TraceEventType.Critical, "CRCRemoveDisConnect_sendBYte2")
            End Try

        End Sub
        Public Sub RemoveDisConnect()
            Try
                Dim a As New List(Of Integer)
                SyncLock crcListHash.SyncRoot
                    For Each cv As ClassCrcByte In crcListHash.Values
                        ' The three tests are independent, so one entry can be listed up to three
                        ' times. Later passes find Nothing, and Remove on a missing key does
                        ' nothing.
                        If cv.TITCP Is Nothing OrElse cv.TITCP.Client Is Nothing Then
                            a.Add(cv.Sno)
                        End If
                        If cv.IsStopped = True Then
                            a.Add(cv.Sno)
                        End If
                        ' An entry whose createDate is more than three minutes before now, by
                        ' DateDiff in minutes, is purged even if it is still waiting.
                        If DateDiff(DateInterval.Minute, cv.createDate, Now) > 3 Then
                            a.Add(cv.Sno)
                        End If

                    Next
                End SyncLock
                For Each s As Integer In a

                    Dim cs As ClassCrcByte = crcListHash.Item(s)
                    If cs IsNot Nothing Then
                        cs.Dispose()
                    End If
                    crcListHash.Remove(s)
                Next
            Catch ex As Exception

                WriteException(ex, TraceEventType.Critical, "CRCRemoveDisConnect_Sendbyte1")
            End Try
        End Sub
        Public Function GetCrcValue(ByVal cmd As String) As Integer
            Try
                Dim myValue As Integer = 0
                ' XOR of all UTF-16 code units: "AB" gives 65 Xor 66 = 3, and an empty string
                ' gives 0. A Nothing cmd throws, is logged and also yields 0.
                For Each b As Char In cmd
                    myValue = myValue Xor AscW(b)
                Next
                Return myValue
            Catch ex As Exception

                WriteException(ex, TraceEventType.Critical, "GetCrcValue")
            End Try
            Return 0
        End Function
        Private Sub myTimerValue_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles myTimerValue.Elapsed
            ' Elapsed runs on a thread-pool thread, so this sweep can run at the same time as Add,
            ' Remove and GetSerialNo calls.
            RemoveDisConnect()
        End Sub

    End Class
End Namespace
