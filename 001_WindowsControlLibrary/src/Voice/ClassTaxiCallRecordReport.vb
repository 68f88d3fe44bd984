Imports System.Collections.Generic

Namespace Voice
''' <summary>
''' Call and failed-call counts for one callSrc.
''' </summary>
Public Class ClassTaxiCallCountReport
	''' <summary>
	''' Nothing in New assigns callSrc, so it stays at the enum's zero value until a caller sets it.
	''' ClassTaxiCallRecordReportTotal is different: its constructor sets 未知.
	''' </summary>
	Public Property callSrc() As EnumAccessDeviceType
		Get
			Return Me.callSrcValue
		End Get
		Set(ByVal Value As EnumAccessDeviceType)
			Me.callSrcValue = Value
		End Set
	End Property

	''' <summary>
	''' Nothing here ties callFailCount to callCount; callers set both counts independently.
	''' </summary>
	Public Property callCount() As Integer
		Get
			Return Me.callCountValue
		End Get
		Set(ByVal Value As Integer)
			Me.callCountValue = Value
		End Set
	End Property

	Public Property callFailCount() As Integer
		Get
			Return Me.callFailCountValue
		End Get
		Set(ByVal Value As Integer)
			Me.callFailCountValue = Value
		End Set
	End Property

	Public Sub New()

	End Sub
	Private callSrcValue As EnumAccessDeviceType
	Private callCountValue As Integer
	Private callFailCountValue As Integer
End Class

''' <summary>
''' Counts for one callDate: details holds one entry per source alongside totalReport. Both start
''' non-null.
''' </summary>
Public Class ClassTaxiCallCountReportTotal
	Public Sub New()

	End Sub
	Public Property callDate() As Date
		Get
			Return Me.callDateValue
		End Get
		Set(ByVal Value As Date)
			Me.callDateValue = Value
		End Set
	End Property

	''' <summary>
	''' The setter accepts any list, including Nothing, and replaces the list created at
	''' construction.
	''' </summary>
	Public Property details() As List(Of ClassTaxiCallCountReport)
		Get
			Return Me.detailsValue
		End Get
		Set(ByVal Value As List(Of ClassTaxiCallCountReport))
			Me.detailsValue = Value
		End Set
	End Property

	Public Property totalReport() As ClassTaxiCallCountReport
		Get
			Return Me.totalReportValue
		End Get
		Set(ByVal Value As ClassTaxiCallCountReport)
			Me.totalReportValue = Value
		End Set
	End Property

	Public Property tag() As String
		Get
			Return Me.tagValue
		End Get
		Set(ByVal Value As String)
			Me.tagValue = Value
		End Set
	End Property

	''' <summary>
	''' The default is the construction moment, including the time of day, not midnight of that
	''' date.
	''' </summary>
	Private callDateValue As Date = Now

	Private detailsValue As New List(Of ClassTaxiCallCountReport)

	''' <summary>
	''' The totals object is separate from the details entries and is not computed from them;
	''' callers fill it in themselves.
	''' </summary>
	Private totalReportValue As New ClassTaxiCallCountReport

	Private tagValue As String

End Class

''' <summary>
''' Holds the individual call records for one callSrc along with success and fail tallies. The
''' tallies are stored values and are not derived from recordList.
''' </summary>
Public Class ClassTaxiCallRecordReportTotal
	Public Property callSrc() As EnumAccessDeviceType
		Get
			Return Me.callSrcValue
		End Get
		Set(ByVal Value As EnumAccessDeviceType)
			Me.callSrcValue = Value
		End Set
	End Property

	Public Property recordList() As List(Of ClassTaxiCallRecordReport)
		Get
			Return Me.recordListValue
		End Get
		Set(ByVal Value As List(Of ClassTaxiCallRecordReport))
			Me.recordListValue = Value
		End Set
	End Property

	Public Property successCount() As Integer
		Get
			Return Me.successCountValue
		End Get
		Set(ByVal Value As Integer)
			Me.successCountValue = Value
		End Set
	End Property

	Public Property failCount() As Integer
		Get
			Return Me.failCountValue
		End Get
		Set(ByVal Value As Integer)
			Me.failCountValue = Value
		End Set
	End Property

	Public Sub New()
		' Starts as 未知 until a caller assigns a source.
		Me.callSrc = EnumAccessDeviceType.未知
	End Sub
	Private callSrcValue As EnumAccessDeviceType

	''' <summary>
	''' Starts empty, so callers can Add records without first checking for Nothing.
	''' </summary>
	Private recordListValue As New List(Of ClassTaxiCallRecordReport)

	Private successCountValue As Integer

	Private failCountValue As Integer

End Class

''' <summary>
''' Holds one call as a flat record. It is filled from either message type through the From methods,
''' and each of them overwrites all five fields.
''' </summary>
Public Class ClassTaxiCallRecordReport
	Public Property callPhone() As String
		Get
			Return Me.callPhoneValue
		End Get
		Set(ByVal Value As String)
			Me.callPhoneValue = Value
		End Set
	End Property

	Public Property callContent() As String
		Get
			Return Me.callContentValue
		End Get
		Set(ByVal Value As String)
			Me.callContentValue = Value
		End Set
	End Property

	Public Property callSrc() As EnumAccessDeviceType
		Get
			Return Me.callSrcValue
		End Get
		Set(ByVal Value As EnumAccessDeviceType)
			Me.callSrcValue = Value
		End Set
	End Property

	Public Property callDate() As Date
		Get
			Return Me.callDateValue
		End Get
		Set(ByVal Value As Date)
			Me.callDateValue = Value
		End Set
	End Property

	Public Property isAcked() As EnumTaxiCallAckResult
		Get
			Return Me.isAckedValue
		End Get
		Set(ByVal Value As EnumTaxiCallAckResult)
			Me.isAckedValue = Value
		End Set
	End Property

	''' <summary>
	''' Every field gets a default so ToString never prints a missing value. isAcked starts as
	''' 未知_失败.
	''' </summary>
	Public Sub New()
		Me.callContent = ""
		Me.callDate = Now
		Me.callPhone = ""
		Me.callSrc = EnumAccessDeviceType.未知
		Me.isAcked = EnumTaxiCallAckResult.未知_失败
	End Sub
	Public Overrides Function ToString() As String
		' Enum values format as their member names, and callDate uses the current culture's
		' default date format. A fresh instance prints something like "callContent:,
		' callDate:<now>, callPhone:, callSrc:未知, isAcked:未知_失败".
		Return String.Format("callContent:{0}, callDate:{1}, callPhone:{2}, callSrc:{3}, isAcked:{4}", Me.callContent, Me.callDate, Me.callPhone, Me.callSrc, Me.isAcked)
	End Function

	Public Sub FromTaxiVoiceCallMsg(ByVal tcmTmp As ClassTaxiVoiceCallMsg)
		' callContent is cleared so a reused instance keeps no text from an earlier call.
		Me.callContent = ""
		' Unlike FromTaxiCallMsg, isAcked is copied unchanged below because there is no callID to
		' map.
		Me.callDate = tcmTmp.callDate
		Me.callPhone = tcmTmp.callPhone
		Me.callSrc = tcmTmp.callSrc
		Me.isAcked = tcmTmp.isAcked
	End Sub

	Public Sub FromTaxiCallMsg(ByVal tcmTmp As ClassTaxiCallMsg)
		' callContent is built from depAddr and destAddr using this format.
		Me.callContent = String.Format("从{0}到{1}", tcmTmp.depAddr, tcmTmp.destAddr)
		Me.callDate = tcmTmp.callDate
		Me.callPhone = tcmTmp.callPhone
		Me.callSrc = tcmTmp.callSrc
		' callID values -2 and -1 map to fixed results and override the message's own isAcked. Any
		' other callID keeps tcmTmp.isAcked.
		Select Case tcmTmp.callID
			Case -2
				Me.isAcked = EnumTaxiCallAckResult.当地无服务
			Case -1
				Me.isAcked = EnumTaxiCallAckResult.系统服务失败
			Case Else
				' Any callID other than -2 or -1, such as 0 or 17, takes the message's own ack
				' result.
				Me.isAcked = tcmTmp.isAcked
		End Select
	End Sub

	Private callPhoneValue As String

	Private callContentValue As String

	Private callSrcValue As EnumAccessDeviceType

	''' <summary>
	''' The field initializer runs first, and then New overwrites it with Now again, so both values
	''' come from construction time.
	''' </summary>
	Private callDateValue As Date = Now

	Private isAckedValue As EnumTaxiCallAckResult
End Class
End Namespace
