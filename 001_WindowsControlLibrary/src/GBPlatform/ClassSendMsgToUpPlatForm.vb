' Builds and sends messages over a TITCP connection for the center Id and key given at
' construction. BatchSendMsg creates the header, escapes header and body into one packet, sends it
' and advances the caller's serial number.
Option Strict On
Namespace GBPlatform
Public Class ClassSendMsgToUpPlatForm
    ''' <summary>
    ''' 目标平台（下级平台）国标中心Id
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CenterID As UInt32
        Set(ByVal value As UInt32)
            centerIdValue = value
        End Set
        Get
            Return centerIdValue
        End Get
    End Property
    Private centerIdValue As UInt32
    ''' <summary>
    ''' 加密密码
    ''' </summary>
    ''' <remarks></remarks>
    Public Property EncryptKey As UInt32
        Set(ByVal value As UInt32)
            encryptKeyValue = value
        End Set
        Get
            Return encryptKeyValue
        End Get
    End Property
    Private encryptKeyValue As UInt32
    Public Sub New(ByVal connectID As UInt32, ByVal eKey As UInt32)
        CenterID = connectID
        EncryptKey = eKey
    End Sub
    ''' <summary>
    ''' 发送消息
    ''' </summary>
    ''' <param name="msgId"></param>
    ''' <param name="msgBody"></param>
    ''' <param name="sendSerialNo"></param>
    ''' <remarks></remarks>
    Public Sub BatchSendMsg(ByVal msgId As GBUpPlatFormDataType, ByVal msgBody As Byte(), _
                            ByVal itcp As NetLibrary.TITCP, ByRef sendSerialNo As UInt32)
        Try
            ' The header is marked 无加密, yet EncryptKey is still passed in. The body length is
            ' taken from msgBody.Length.
            Dim headArray() As Byte = ModuleUpPlatform.BatchMsgHeadCombinUpPlatForm( _
                               msgId, sendSerialNo, CenterID, EnumGBIsEncrypt.无加密, EncryptKey, 0, 0, msgBody.Length)
            Dim sendArr() As Byte = ModuleUpPlatform.GetEscapeBasicPacketUpPlatform(headArray, msgBody)
            itcp.Send(sendArr)
            ' sendSerialNo is ByRef, so the caller's counter moves only after Send returns. It
            ' counts 65535 → 65536, then 65536 → 0.
            If sendSerialNo < 65536 Then
                sendSerialNo += 1UI
            Else
                sendSerialNo = 0
            End If
        Catch ex As Exception
            ' Exceptions, including a Nothing msgBody or itcp, are logged as Critical and
            ' swallowed, so the caller is not told.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchSendMsg")
        End Try
    End Sub
End Class
End Namespace
