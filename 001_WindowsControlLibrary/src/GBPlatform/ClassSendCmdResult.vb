' Holds the outcome of a sent command: a tag, the ACK result, the vehicle number, the terminal ID
' and which message was sent. The class only stores these values, which callers fill and read.
Namespace GBPlatform
Public Class ClassSendCmdResult
    Private tagValue As String
    Private resultValue As EnumACKResult
    Private vehicleNoValue As String
    Private terminalIDValue As String
    Private sendCmdValue As EnumGBMsgDefine
    ''' <summary>
    ''' Defaults are the failure result, the CAN总线数据上传 message and empty strings. An unfilled result
    ''' therefore reads as a failure, and its string fields start as empty rather than Nothing.
    ''' </summary>
    Public Sub New()
        result = EnumACKResult.失败
        sendCmd = EnumGBMsgDefine.CAN总线数据上传
        tag = ""
        terminalID = ""
        vehicleNo = ""
    End Sub
    Property tag() As String
        Get
            Return tagValue
        End Get
        Set(ByVal Value As String)
            tagValue = Value
        End Set
    End Property

    Property result() As EnumACKResult
        Get
            Return resultValue
        End Get
        Set(ByVal Value As EnumACKResult)
            resultValue = Value
        End Set
    End Property
    Property vehicleNo() As String
        Get
            Return vehicleNoValue
        End Get
        Set(ByVal Value As String)
            vehicleNoValue = Value
        End Set
    End Property
    Property terminalID() As String
        Get
            Return terminalIDValue
        End Get
        Set(ByVal Value As String)
            terminalIDValue = Value
        End Set
    End Property
    Property sendCmd() As EnumGBMsgDefine
        Get
            Return sendCmdValue
        End Get
        Set(ByVal Value As EnumGBMsgDefine)
            sendCmdValue = Value
        End Set
    End Property
End Class
End Namespace
