''' <summary>
''' Holds one taxi voice call: the caller, source device, the acknowledging terminal, vehicle,
''' driver and address, and the command result. createDate and callDate default to the moment the
''' object is created.
''' </summary>
Public Class ClassTaxiVoiceCallRecord
    '注：出租车电召系统与停车场需求需要保持一致
    Public Property callSrc As EnumAccessDeviceType
    Public Property sendSms As String
    Public Property sn As Integer
    Public Property callPhone As String
    Public Property ackTid As String
    Public Property ackVno As String
    Public Property ackDriverPhone As String

    Public Property ackAddr As String

    Public Property companyName As String

    Public Property result As Voice.EnumVoiceCmdResult

#Region "继承"

    Public Property oprState As EnumDatabaseOprState
    ''' <summary>
    ''' UShort, so callId ranges from 0 to 65535.
    ''' </summary>
    Public Property callId As UShort

    Public Property companyID As String
    Public Property createDate As DateTime = Now
    Public Property AckDate As DateTime

    Public Property callDate As DateTime = Now

    Public Property callResult As Boolean

    Public Property callChannel As Byte

    Public Property callData As Byte()


#End Region

End Class
