' Waits for a driver's acknowledgement of a taxi call to arrive through a database change monitor,
' and defines the data classes that carry acknowledgements and report groups. GetResult records
' the call id and phone number it expects, then blocks on an AutoResetEvent. On another thread,
' the monitor's change event scans each delivered row; a row matching both values is stored and
' wakes the waiting caller. The fields _callId, _callPhone, hasRecDataResult and taxiDriverAckInfo
' are shared by both sides, so a second concurrent GetResult would overwrite the first call's
' target.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading

Imports CommonDll.ClassMyLog

Public Class ClassTaxiDriverAckTmpInterfaceManager
    Private WithEvents taxiDriverAckinfoTmpMonitor As ClassMonitorDriverAckInfoTmpChange

    Private hasRecDataResult As Boolean = False
    ''' <summary>
    ''' Starts unsignalled; Set in the change handler releases one WaitOne in GetResult.
    ''' </summary>
    Private sp As New AutoResetEvent(False)

    Private taxiDriverAckInfo As New ClassTaxiDriverAckInfo

    Private taxiDriverAckInfoManager As New ClassTaxiDriverAckInfoManager

    Private recStrValue As String
    Public Property recStr As String
        Get
            Return recStrValue
        End Get
        Set(value As String)
            recStrValue = value
        End Set
    End Property
    Public Sub New(ByVal sqlCon As IDbConnection, dbStr As String, ByVal isWriteLog As Boolean)
        ' CType throws if the connection given is not a SqlConnection; the monitor raises
        ' taxiDriverAckinfoChangeEvent, handled below.
        taxiDriverAckinfoTmpMonitor = New ClassMonitorDriverAckInfoTmpChange(CType(sqlCon, SqlConnection), dbStr, isWriteLog)
        _dbStr = dbStr
        Me.recStr = ""
    End Sub

    Private _callId As Integer
    Private _callPhone As String
    Private _dbStr As String

    Public Function GetResult(ByVal callID As Integer, callPhone As String) As ClassTaxiDriverAckInfo

        Try
            ' State is cleared before the new target is stored, so a result from an earlier call
            ' is not returned as this one's.
            hasRecDataResult = False
            taxiDriverAckInfo = New ClassTaxiDriverAckInfo
            sp.Reset()
            _callId = callID
            _callPhone = callPhone
            ' Waits at most 56000 ms; the Boolean from WaitOne is ignored and the outcome is read
            ' from hasRecDataResult instead. A match arriving between Reset and WaitOne leaves the
            ' event signalled, so the wait returns at once.
            sp.WaitOne(56000)
            If hasRecDataResult Then
                taxiDriverAckInfo.success = True

                Return taxiDriverAckInfo
            Else
                taxiDriverAckInfo.success = False
                Return taxiDriverAckInfo
            End If

        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical,
                           "ClassTaxiDriverAckInfo_ GetResult")
        End Try

        ' Reached only after an exception has been logged, so callers can get Nothing rather than
        ' an object with success False.
        Return Nothing

    End Function

    Private Sub taxiDriverAckinfoTmpMonitor_taxiDriverAckinfoChangeEvent(sender As Object, e As SqlNotificationEventArgs, taxiCallAckSmsList As List(Of ClassTaxiDriverAckInfo)) Handles taxiDriverAckinfoTmpMonitor.taxiDriverAckinfoChangeEvent
        Try
            Dim tmpTaxiDriverAckInfo As ClassTaxiDriverAckInfo

            ' Trace text is appended on every notification and cleared only in the constructor, so
            ' recStr grows across calls.
            Me.recStr += String.Format("执行taxiDriverAckinfoChangeEvent,{0}", Now)

            For Each tmpTaxiDriverAckInfo In taxiCallAckSmsList
                Me.recStr += String.Format("判断callid:{0},callPhoneNum:{1},_callPhone:{2}", tmpTaxiDriverAckInfo.callId, tmpTaxiDriverAckInfo.callPhoneNum, _callPhone)

                ' The row's callId is UInt16 and is widened to compare with the Integer target;
                ' for example, a target of 70000 can never match. Both call id and phone number
                ' must be equal.
                If tmpTaxiDriverAckInfo.callId = _callId And tmpTaxiDriverAckInfo.callPhoneNum = _callPhone Then
                    taxiDriverAckInfo = tmpTaxiDriverAckInfo
                    hasRecDataResult = True
                    sp.Set()
                End If
            Next


        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical,
                           "taxiDriverAckinfoTmpMonitor_taxiDriverAckinfoChangeEvent")
        End Try
    End Sub

End Class

Public Class ClassTaxiDriverAckInfoReport
    Public Sub New()

    End Sub

    Public Property vno As String = ""

    ''' <summary>
    ''' tradeReviewing and allStatus start as Nothing, while notPay, tradeReviewed and payed start
    ''' as empty groups.
    ''' </summary>
    Public Property tradeReviewing As ClassTaxiDriverAckInfoReportSub
    Public Property notPay As ClassTaxiDriverAckInfoReportSub = New ClassTaxiDriverAckInfoReportSub
    Public Property tradeReviewed As ClassTaxiDriverAckInfoReportSub = New ClassTaxiDriverAckInfoReportSub
    Public Property payed As ClassTaxiDriverAckInfoReportSub = New ClassTaxiDriverAckInfoReportSub
    Public Property allStatus As ClassTaxiDriverAckInfoReportSub

End Class
Public Class ClassTaxiDriverAckInfoReportSub
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Created empty, so callers can add acknowledgements without a null check.
    ''' </summary>
    Public Property ackInfoList As List(Of ClassTaxiDriverAckInfo) = New List(Of ClassTaxiDriverAckInfo)

    Public Property totalFei As Decimal
End Class
Public Class ClassTaxiDriverAckInfo


    Public Sub New()

    End Sub

    Public Property feiDbSn As Integer
    Public Property driverPayStatus As EnumPayStatus
    Public Property fei As Decimal
    Public Property passengerPayStatus As EnumPayStatus
    Public Property success As Boolean
    Public Property ackLat As Double
    Public Property ackLng As Double
    Public Property callSrc As EnumAccessDeviceType
    Public Property callPhoneNum As String = ""
    Public Property oprState As EnumDatabaseOprState
    Public Property sn As Integer


    Public Property ackTid As String = ""
    Public Property ackVno As String = ""
    Public Property ackDriverPhone As String = ""
    Public Property callId As UInt16
    Public Property companyID As String = ""
    Public Property createDate As DateTime = Now
    Public Overrides Function ToString() As String
        ' The text leaves out fei, feiDbSn, both pay statuses and the two addresses.
        Return (String.Format(".ackDriverPhone:{0}, ackLat:{1}, ackLng:{2}, ackTid:{3}, ackVno:{4}, callId:{5}, callPhoneNum:{6}, callSrc:{7}, companyID:{8}, createDate:{9}, oprState:{10}, sn:{11}, success:{12}", ackDriverPhone, ackLat, ackLng, ackTid, ackVno, callId, callPhoneNum, callSrc, companyID, createDate, oprState, sn, success))
    End Function

    Public Property depAddr As String = ""
    Public Property destAddr As String = ""

End Class
