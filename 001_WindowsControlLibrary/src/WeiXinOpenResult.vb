' Serializable record holding an openID, a packet type, a result code and two untyped payloads.
' Its defaults give a fresh instance no Nothing fields except WsHead, an enum.
Imports System

<Serializable()> _
Public Class WeixinOpenResult
    Private openIDValue As String = ""
    Public Property openID() As String
        Get
            Return openIDValue
        End Get
        Set(value As String)
            openIDValue = value
        End Set
    End Property
    ''' <summary>
    ''' Left at the enum's zero value until assigned.
    ''' </summary>
    Private wsHeadValue As EnumWsPacketType
    Public Property WsHead() As EnumWsPacketType
        Get
            Return wsHeadValue
        End Get
        Set(value As EnumWsPacketType)
            wsHeadValue = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at the 服务失败 member, so a result whose ErrorCode is never assigned keeps reporting
    ''' that value.
    ''' </summary>
    Private errorCodeValue As EnumWsResult = EnumWsResult.服务失败
    Public Property ErrorCode() As EnumWsResult
        Get
            Return errorCodeValue
        End Get
        Set(value As EnumWsResult)
            errorCodeValue = value
        End Set
    End Property

    ''' <summary>
    ''' GResult and tag start as empty strings rather than Nothing, so reading them on a fresh
    ''' instance never gives Nothing.
    ''' </summary>
    Private resultValue As Object = ""
    Public Property GResult() As Object
        Get
            Return resultValue
        End Get
        Set(value As Object)
            resultValue = value
        End Set
    End Property

    Private tagValue As Object = ""
    Public Property tag() As Object
        Get
            Return tagValue
        End Get
        Set(value As Object)
            tagValue = value
        End Set
    End Property

End Class
