' Stores and reads text-to-speech call records in the taxiCallTTSRecord table, tracks one voice
' call channel until its answer result is known, and pairs a tid with a target channel byte. Each
' manager operation has a connection-string overload that opens a connection, hands it to the
' IDbConnection overload and disposes it; that overload builds the SQL text and runs it through
' ModuleSql. Failures are logged and reported as -1 or Nothing instead of being thrown. The voice
' channel gathers voice chunks in CallVoiceData; setting IsSendOver to True starts a timer, and
' either IsAcked or the timer raises userCallAckEvent with the joined voice bytes.
Imports NetLibrary
Imports CommonDll
Public Class ClassTaxiCallTTSRecordManager
    Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord)
    ''' <summary>
    ''' The -1 after the Try is reached only when opening or deleting throws, since a normal return
    ''' leaves the Using block and closes the connection first.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassTaxiCallTTSRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).Delete
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiCallTTSRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).Delete
        Try
            ' The row is matched only by t.sn, so the other fields of t play no part.
            Dim sqlStr As String = "delete from taxiCallTTSRecord where sn=" & t.sn
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates to DeleteBySn, which implements the connection-based
    ''' DeleteByFlag member of the interface.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    Public Function DeleteBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).DeleteByFlag
        Try
            ' sn is an Integer, so it goes into the SQL unquoted as a number.
            Dim sqlStr As String = "delete from taxiCallTTSRecord where sn=" & sn
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassTaxiCallTTSRecord Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetClassByFlag
        Return Nothing
    End Function
    Public Function GetClassByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As ClassTaxiCallTTSRecord Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassTaxiCallTTSRecord Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetClassByFlag
        Return Nothing
    End Function
    Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As String) As ClassTaxiCallTTSRecord Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetTopClassByCallIndexCompanyId(ByVal dbStr As String, ByVal callIndex As Integer, ByVal companyID As String) As ClassTaxiCallTTSRecord
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetTopClassByCallIndexCompanyId(sqlCon, callIndex, companyID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTopClassByCallIndexCompanyId")
        End Try
        Return Nothing
    End Function
    Public Function GetTopClassByCallIndexCompanyId(ByVal sqlCon As IDbConnection, ByVal callIndex As Integer, ByVal companyID As String) As ClassTaxiCallTTSRecord
        Try
            ' Picks the newest record by callDate among rows with this boxCallIndex and companyId.
            ' Single quotes in companyId are doubled so the value stays inside its SQL string
            ' literal, e.g. O'Brien becomes O''Brien.
            Dim sqlStr As String = "select top 1 * from taxiCallTTSRecord where boxCallIndex=" & callIndex & " and companyId='" & Replace(companyID, "'", "''") & "' order by callDate desc"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "GetTopClassByCallIndexCompanyId")
                ' The loop body returns on the first row, so at most one record is read; with no
                ' matching row the loop never runs and Nothing is returned.
                Do While (r.Read)
                    Return GetClassFromReader(r)
                Loop
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTopClassByCallIndexCompanyId")
        End Try
        Return Nothing
    End Function
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassTaxiCallTTSRecord Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetClassFromReader
        Try
            ' Columns are read by name and converted by implicit assignment to the property types;
            ' a missing column or a value that cannot convert throws, which is logged and yields
            ' Nothing.
            Return New ClassTaxiCallTTSRecord With {
                .boxCallIndex = r("boxCallIndex"),
                .callDate = r("callDate"),
                .callPhone = r("callPhone"),
                .companyId = r("companyId"),
                .recordFile = r("recordFile"),
                .sn = r("sn"),
                .ttsTxt = r("ttsTxt")
            }
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassTaxiCallTTSRecord) Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetListByFlag
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As System.Collections.Generic.List(Of ClassTaxiCallTTSRecord) Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetListByFlag
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassTaxiCallTTSRecord) Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetListByFlag
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As String) As List(Of ClassTaxiCallTTSRecord) Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetListByFlag
        Return Nothing
    End Function

    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiCallTTSRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).Insert
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiCallTTSRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).Insert
        Try
            With t
                ' sn is left out of the column list and of the values. Text fields are trimmed and
                ' their single quotes doubled, callDate is turned into text by concatenation and
                ' quoted, and boxCallIndex is written as a bare number. The result is whatever
                ' ModuleSql.SqlExecuteNonQuery returns for this statement.
                Dim sqlStr As String = "INSERT INTO taxiCallTTSRecord " & " (callPhone, callDate, companyId, ttsTxt, recordFile, boxCallIndex) " & " VALUES(" & "'" & Replace(Trim(.callPhone), "'", "''") & "'," & "'" & .callDate & "' ," & "'" & Replace(Trim(.companyId), "'", "''") & "' ," & "'" & Replace(Trim(.ttsTxt), "'", "''") & "' ," & "'" & Replace(Trim(.recordFile), "'", "''") & "' ," & .boxCallIndex & ")"
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassTaxiCallTTSRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).Update
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiCallTTSRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).Update
        Try
            With t
                ' Every stored field except sn is overwritten with the values of t, trimmed and
                ' quote-doubled as in Insert; the row is chosen by t.sn.
                Dim sqlStr As String = "UPDATE    taxiCallTTSRecord  SET " & " callPhone ='" & Replace(Trim(.callPhone), "'", "''") & "', " & "callDate ='" & .callDate & "', " & "companyId ='" & Replace(Trim(.companyId), "'", "''") & "', " & "ttsTxt ='" & Replace(Trim(.ttsTxt), "'", "''") & "', " & "recordFile ='" & Replace(Trim(.recordFile), "'", "''") & "'," & "boxCallIndex=" & .boxCallIndex & " where sn=" & t.sn

                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ Update")
        End Try
        Return -1
    End Function

End Class

''' <summary>
''' Holds one taxiCallTTSRecord row; the property names match the column names that
''' GetClassFromReader reads.
''' </summary>
Public Class ClassTaxiCallTTSRecord

    Public Sub New()
        ' New records default to the current time and empty strings, so Insert and Update get text
        ' rather than Nothing when a caller sets only some fields.
        callDate = Now
        callPhone = ""
        companyId = ""
        recordFile = ""
        ttsTxt = ""
    End Sub

    Public Property boxCallIndex As Integer
    Public Property sn As Integer
    Public Property recordFile As String
    Public Property ttsTxt As String
    Public Property companyId As String
    Public Property callDate As Date
    Public Property callPhone As String
End Class
<Serializable>
Public Class ClassTaxiCallVoiceChannel
    Implements IDisposable

    ''' <summary>
    ''' Receives the sender, the call details, the answer result and the voice chunks joined by
    ''' GetVoiceEntireData.
    ''' </summary>
    Public Delegate Sub userCallAckEventEventHandler(ByVal o As Object, ByVal callDate As Date, ByVal callIndex As UInt16, ByVal callPhoneNum As String, ByVal callSrc As EnumAccessDeviceType, ByVal userID As String, ByVal acked As Voice.EnumTaxiCallAckResult, ByVal voiceData As Byte())
    Private _userID As String = ""
    Public Sub New(userID As String)
        Me.callDate = Now
        Me._userID = userID
        Me.AckDate = Now
        Me.AckTid = ""
        Me.AckVno = ""
        Me.callDate = Now
        ' Assigning Nothing gives the value type defaults: CallIndex and Channel become 0 and the
        ' two flags become False. Setting IsSendOver here to False stores the value without
        ' starting the timer.
        Me.CallIndex = Nothing
        Me.CallMsg = ""
        Me.callPhoneNum = ""
        Me.CallSrc = EnumAccessDeviceType.未知
        Me.CallVoiceData = New List(Of Byte())
        Me.Channel = Nothing
        Me.IsAcked = False
        Me.isBeginSend = Nothing
        Me.IsSendOver = Nothing
        ' -1 is the starting value of pressKey.
        Me.pressKey = -1
    End Sub
    Public Overrides Function ToString() As String
        ' pressKey and the voice chunks are not included in the text.
        Return String.Format("AckDate:{0}, AckTid:{1}, AckVno:{2}, callDate:{3}, CallIndex:{4}, CallMsg:{5}, callPhoneNum:{6}, CallSrc:{7}, Channel:{8}, IsAcked:{9}, isBeginSend:{10}, IsSendOver:{11}, _userID:{12}", AckDate, AckTid, AckVno, callDate, CallIndex, CallMsg, callPhoneNum, CallSrc, Channel, IsAcked, isBeginSend, IsSendOver, _userID)
    End Function
    Public Property callDate As Date = Nothing
    Public Property CallSrc As EnumAccessDeviceType
    Public Property pressKey As Integer
    Public Property Channel As Byte
    Public Property CallIndex As UInt16
    Public Property callPhoneNum As String
    Public Property CallMsg As String
    Public Property CallVoiceData As List(Of Byte()) = New List(Of Byte())
    ''' <summary>
    ''' Joins the chunks in list order into one array, growing the buffer by each chunk and copying
    ''' it at the running offset. Example: chunks of 3 and 2 bytes give a 5-byte array, with the
    ''' second chunk copied at offset 3. An empty list gives a zero-length array. Dispose sets
    ''' CallVoiceData to Nothing, so this is for use before disposal.
    ''' </summary>
    Public Function GetVoiceEntireData() As Byte()
        Dim buff As Byte() = Nothing
        buff = New Byte() {}
        Dim srcIndex As Integer = 0
        For Each oneData As Byte() In CallVoiceData
            Array.Resize(buff, buff.Length + oneData.Length) '设置目标长度
            Array.Copy(oneData, 0, buff, srcIndex, oneData.Length) '实现数组之间的复制 
            srcIndex += oneData.Length
        Next
        Return buff
    End Function

    Public Property isBeginSend As Boolean

    Private isSendOverValue As Boolean

    Public Property IsSendOver As Boolean
        Get
            Return Me.isSendOverValue
        End Get
        Set(value As Boolean)
            Me.isSendOverValue = value
            ' Only a True value starts the timeout; setting False stores the flag and does nothing
            ' else.
            If value Then
                Try
                    Select Case CallSrc
                        Case EnumAccessDeviceType.APP_安卓, EnumAccessDeviceType.APP_IOS, EnumAccessDeviceType.电话拼车
                            ' App and phone carpool calls wait in proportion to the number of
                            ' voice chunks: with 4 chunks, ((4*3)+5)*1000*2 = 34000 ms. Every
                            ' other source waits a fixed 80000 ms.
                            Me.overTimeTimer.Interval = ((Me.CallVoiceData.Count * 3) + 5) * 1000 * 2
                        Case Else
                            Me.overTimeTimer.Interval = 10000 * 8
                    End Select
                    ' Start begins the countdown, and the Elapsed handler later reports the
                    ' result.
                    Me.overTimeTimer.Start()
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallVoiceChannel_IsSendOver:" & ex.StackTrace)
                End Try
            End If
        End Set
    End Property

    '超时计时器
    Private WithEvents overTimeTimer As New Timers.Timer
    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a thread-pool thread, which is why IsAcked is read
    ''' through its lock.
    ''' </summary>
    Private Sub overTimeTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles overTimeTimer.Elapsed
        Try
            ' If no acknowledgement has been recorded when the wait ends, the call is reported as
            ' timed out with no answer.
            If Me.IsAcked = False Then '超时，默认无应答
                RaiseEvent userCallAckEvent(sender, Me.callDate, Me.CallIndex, Me.callPhoneNum, Me.CallSrc, Me._userID, Voice.EnumTaxiCallAckResult.超时无应答, GetVoiceEntireData())
            Else  '执行到此，说明在规定时间内达到需要的应答
                RaiseEvent userCallAckEvent(sender, Me.callDate, Me.CallIndex, Me.callPhoneNum, Me.CallSrc, Me._userID, Voice.EnumTaxiCallAckResult.已应答_成功确认, GetVoiceEntireData())
            End If
            ' System.Timers.Timer repeats by default, so stopping it here keeps the result from
            ' being reported again on later intervals.
            overTimeTimer.Stop()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "overTimeTimer_Elapsed")
        End Try
    End Sub

    Public Event userCallAckEvent As userCallAckEventEventHandler

    ''' <summary>
    ''' Guards only the isAckedValue field between the timer thread and callers; the event below is
    ''' raised outside the lock.
    ''' </summary>
    Private syncLockIsAcked As New Object
    Private isAckedValue As Boolean
    Public Property IsAcked As Boolean
        Get
            SyncLock syncLockIsAcked
                Return Me.isAckedValue
            End SyncLock
        End Get
        Set(value As Boolean)
            SyncLock syncLockIsAcked
                Me.isAckedValue = value
            End SyncLock
            Try
                ' Each set raises the event with the success result, whatever value was assigned.
                RaiseEvent userCallAckEvent(Me, Me.callDate, Me.CallIndex, Me.callPhoneNum, Me.CallSrc, Me._userID, Voice.EnumTaxiCallAckResult.已应答_成功确认, GetVoiceEntireData())
                ' Stopping the timer after reporting keeps the Elapsed handler from raising a
                ' second result for the same call.
                overTimeTimer.Stop()
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallVoiceChannel_IsAcked" & ex.StackTrace)
            End Try
        End Set
    End Property
    Public Property AckVno As String
    Public Property AckTid As String

    Public Property AckDate As Date = Nothing
    ''' <summary>
    ''' Set at the end of every Dispose(Boolean) call, so a repeated call skips the cleanup.
    ''' </summary>
    Private disposedValue As Boolean ' 要检测冗余的调用

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            Me.CallVoiceData = Nothing
            ' The timer is stopped before it is disposed so that no further Elapsed event starts
            ' during cleanup; the Nothing check lets cleanup run even if the timer is already
            ' gone.
            If Me.overTimeTimer IsNot Nothing Then
                Me.overTimeTimer.Stop()
                Me.overTimeTimer.Dispose()
            End If
            Me.overTimeTimer = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' Visual Basic 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 请勿更改此代码。将清理代码放入上面的 Dispose(disposing As Boolean) 中。
        Dispose(True)
        ' Dispose(True) has already released the timer and voice data, so the finalizer does not
        ' need to run for this object.
        GC.SuppressFinalize(Me)
    End Sub
End Class

''' <summary>
''' Pairs a tid string with a target channel byte; the constructor only copies both values into the
''' properties.
''' </summary>
Public Class ClassTaxiChairman

    Public Sub New(ByVal tid As String, ByVal targetChannel As Byte)
        Me.tid = tid
        Me.TargetChannel = targetChannel
    End Sub

    Public Property TargetChannel As Byte
    Public Property tid As String
End Class
