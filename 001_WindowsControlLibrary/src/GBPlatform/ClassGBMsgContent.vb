' Carries one message's header fields (ID, split and encryption flags, length, sub-packet total
' and serial, SIM card, serial number) together with its body bytes and an untyped Tag. Every
' member is a plain stored value with no checks, so values are only as consistent as the caller
' sets them. ToString is the only logic in the class.
Imports NetLibrary

Namespace GBPlatform
Public Class ClassGBMsgContent

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Holds any object the caller attaches. The class itself never reads it.
    ''' </summary>
    Public Property Tag As Object
        Get
            Return Me.TagValue
        End Get
        Set(ByVal value As Object)
            Me.TagValue = value
        End Set
    End Property
    Private TagValue As Object

    Public Property TITCP() As TITCP
        Get
            Return Me.itcpValue
        End Get
        Set(ByVal value As TITCP)
            Me.itcpValue = value
        End Set
    End Property
    ''' <summary>
    ''' Each instance gets its own TITCP, created with the class name as its argument.
    ''' </summary>
    Private itcpValue As New TITCP("ClassGBMsgContent")

    Public Property MsgID() As EnumGBMsgDefine
        Get
            Return Me.msgIdValue
        End Get
        Set(ByVal value As EnumGBMsgDefine)
            Me.msgIdValue = value
        End Set
    End Property
    Private msgIdValue As EnumGBMsgDefine

    Public Property IsSplit() As EnumGBIsPacketSplit
        Get
            Return Me.isSplitValue
        End Get
        Set(ByVal value As EnumGBIsPacketSplit)
            Me.isSplitValue = value
        End Set
    End Property
    Private isSplitValue As EnumGBIsPacketSplit

    Public Property EnCrypt() As EnumGBIsEncrypt
        Get
            Return Me.encryptValue
        End Get
        Set(ByVal value As EnumGBIsEncrypt)
            Me.encryptValue = value
        End Set
    End Property
    Private encryptValue As EnumGBIsEncrypt

    ''' <summary>
    ''' Set on its own. Nothing here keeps it equal to Msgbody.Length.
    ''' </summary>
    Public Property MsgLen() As UShort
        Get
            Return Me.msgLenValue
        End Get
        Set(ByVal value As UShort)
            Me.msgLenValue = value
        End Set
    End Property
    Private msgLenValue As UShort

    ''' <summary>
    ''' The two sub-packet fields are not checked against IsSplit or against each other.
    ''' </summary>
    Public Property SubPacketTotal() As UShort
        Get
            Return Me.subPacketTotalValue
        End Get
        Set(ByVal value As UShort)
            Me.subPacketTotalValue = value
        End Set
    End Property
    Private subPacketTotalValue As UShort
    Public Property SubPacketSerialNo() As UShort
        Get
            Return Me.subPacketSerialNoValue
        End Get
        Set(ByVal value As UShort)
            Me.subPacketSerialNoValue = value
        End Set
    End Property
    Private subPacketSerialNoValue As UShort

    ''' <summary>
    ''' Not included in ToString.
    ''' </summary>
    Public Property ver() As Integer
        Get
            Return Me.verValue
        End Get
        Set(ByVal value As Integer)
            Me.verValue = value
        End Set
    End Property
    Private verValue As Integer

    ''' <summary>
    ''' SIM卡号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SimCard As String
        Get
            Return simCardValue
        End Get
        Set(value As String)
            simCardValue = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as given, with no length or format check.
    ''' </summary>
    Private simCardValue As String

    ''' <summary>
    ''' 消息流水号
    ''' 按发送顺序从 0 开始循环累加
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SerialNo As UShort
        Get
            Return serialNoValue
        End Get
        Set(value As UShort)
            serialNoValue = value
        End Set
    End Property
    Private serialNoValue As UShort

    ''' <summary>
    ''' 消息体
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Msgbody As Byte()
        Get
            Return msgBodyValue
        End Get
        Set(value As Byte())
            msgBodyValue = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to Nothing until a body is assigned.
    ''' </summary>
    Private msgBodyValue() As Byte

    ''' <summary>
    ''' 是否最后一个分包
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property isLongMsgOver() As Boolean
        Get
            Return isLongMsgOverValue
        End Get
        Set(value As Boolean)
            isLongMsgOverValue = value
        End Set
    End Property
    Private isLongMsgOverValue As Boolean


    ''' <summary>
    ''' BitConverter.ToString throws ArgumentNullException while Msgbody is Nothing, so assign a
    ''' body first. Body bytes print as hyphen-joined hex pairs, for example {1, 171} becomes
    ''' "01-AB". Tag, TITCP, ver and isLongMsgOver are left out of the output.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format(".EnCrypt:{0}, .IsSplit:{1}, .Msgbody:{2}, .MsgID:{3}, .MsgLen:{4}, .SerialNo:{5}, .SimCard:{6}, .SubPacketSerialNo:{7}, .SubPacketTotal:{8}", Me.EnCrypt, Me.IsSplit, BitConverter.ToString(Me.Msgbody), Me.MsgID, Me.MsgLen, Me.SerialNo, Me.SimCard, Me.SubPacketSerialNo, Me.SubPacketTotal)
    End Function

End Class
End Namespace
