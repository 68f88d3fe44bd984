' Decides, per tid, whether an incoming speed reading should be written, so that runs of
' zero-speed readings are thinned out while non-zero readings always pass. IsNeedWrite keeps one
' ClassWriteZero per tid in a shared table and uses its counter to let one zero reading through in
' every ZeroNum + 1. IsNeedBatch reads the same records to allow a batch for a tid at most about
' once every 30 seconds. Because IsNeedBatch never adds records, a tid gets batch throttling only
' after IsNeedWrite has seen it.
Imports CommonDll
Imports System.Text

Public Class ClassWriteZeroManager
    ''' <summary>
    ''' Default skip count, replaced by the value passed to the constructor.
    ''' </summary>
    Private zeroNumValue As Integer = 5
    ''' <summary>
    ''' Keyed by tid. The synchronized wrapper covers single calls, but read-then-modify sequences
    ''' still lock SyncRoot.
    ''' </summary>
    Private wrZeroList As Hashtable = Hashtable.Synchronized(New Hashtable) '电子秤速度为零 list

    Public Sub New(ByVal zn As Integer)
        ZeroNum = zn
    End Sub

    Public Property ZeroNum() As Integer
        Get
            Return zeroNumValue
        End Get
        Set(ByVal value As Integer)
            zeroNumValue = value
        End Set
    End Property

    Public Function GetWriteZeroListCount() As Integer
        Return wrZeroList.Count
    End Function

    ''' <summary>
    ''' Returns True for an unknown tid, or when more than 30 seconds have passed since the record's
    ''' batchDate. In that case it also moves batchDate to now, so the next 30-second window starts
    ''' from this call.
    ''' </summary>
    Public Function IsNeedBatch(ByVal tid As String) As Boolean
        Dim wz As ClassWriteZero = wrZeroList(tid)
        If wz Is Nothing Then
            Return True
        Else
            If DateDiff(DateInterval.Second, wz.batchDate, Now) > 30 Then '超过30秒
                wz.batchDate = Now
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Worked example with ZeroNum = 5: the first reading creates the record and writes. The next
    ''' zero writes and resets the counter to 0. The five zeros after that raise it 1..5 and are
    ''' dropped. The zero after that writes again, so one write in every six zeros. Any non-zero
    ''' reading writes.
    ''' </summary>
    Public Function IsNeedWrite(ByVal tid As String, ByVal recSpeed As Integer) As Boolean
        Try
            ' ZeroNum of zero or less turns throttling off: every reading is written and no
            ' records are kept.
            If ZeroNum > 0 Then
                SyncLock wrZeroList.SyncRoot
                    Dim wz As ClassWriteZero = wrZeroList(tid)
                    If wz IsNot Nothing Then '存在记录
                        With wz
                            '处理
                            If recSpeed = 0 Then
                                .LastSpeedIsZero = True
                                If .WriteZeroDataCount < ZeroNum Then '未写够
                                    .WriteZeroDataCount += 1
                                    Return False
                                Else
                                    ' The reset does not return here; control falls through to the
                                    ' Return True after the lock, so this zero reading is written.
                                    .WriteZeroDataCount = 0
                                End If
                            Else
                                .LastSpeedIsZero = False
                                ' Counter is set to the limit so the first zero after movement is
                                ' written at once.
                                .WriteZeroDataCount = ZeroNum
                            End If
                        End With
                    Else '没有记录
                        wz = New ClassWriteZero
                        wz.Tid = tid
                        '处理
                        If recSpeed = 0 Then
                            wz.LastSpeedIsZero = True
                            ' Both branches start the counter at the limit, so a new tid's next
                            ' zero reading is also written.
                            wz.WriteZeroDataCount = ZeroNum
                        Else
                            wz.LastSpeedIsZero = False
                            wz.WriteZeroDataCount = ZeroNum
                        End If
                        wrZeroList.Add(tid, wz)
                        Return True
                    End If
                End SyncLock
            End If
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsNeedWrite")
        End Try
        ' Any failure is logged and the reading is not written.
        Return False
    End Function

    ''' <summary>
    ''' Lists one line per tracked tid. It returns an empty string if the enumeration throws.
    ''' </summary>
    Public Overrides Function ToString() As String
        Try
            Dim strBuilder As New StringBuilder
            SyncLock wrZeroList.SyncRoot
                For Each wz As ClassWriteZero In wrZeroList.Values
                    strBuilder.Append(String.Format("{0}{1}", wz.ToString, ControlChars.NewLine))
                Next
            End SyncLock
            Return strBuilder.ToString
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function


End Class

Public Class ClassWriteZero
    Public Sub New()
        ' Backdating by 120 seconds makes the first IsNeedBatch on a fresh record exceed the
        ' 30-second gap and return True.
        batchDate = DateAdd(DateInterval.Second, -120, Now)
        Tid = ""
    End Sub

    Private tIdData As String
    Property Tid() As String
        Get
            Return tIdData
        End Get
        Set(ByVal value As String)
            tIdData = value
        End Set
    End Property

    Private writeZeroDataCountData As Integer
    Property WriteZeroDataCount() As Integer
        Get
            Return writeZeroDataCountData
        End Get
        Set(ByVal value As Integer)
            writeZeroDataCountData = value
        End Set
    End Property

    Private lastSpeedIsZeroData As Boolean
    Property LastSpeedIsZero() As Boolean
        Get
            Return lastSpeedIsZeroData
        End Get
        Set(ByVal value As Boolean)
            lastSpeedIsZeroData = value
        End Set
    End Property

    Private batchDateValue As DateTime
    Public Property batchDate() As DateTime
        Get
            Return batchDateValue
        End Get
        Set(ByVal value As DateTime)
            batchDateValue = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return String.Format("wz:{0}-{1}-{2};", Tid, WriteZeroDataCount, LastSpeedIsZero)
    End Function
End Class
