' Holds one extra position-info item laid out as a one-byte ID, a one-byte length and a body, and
' turns it back into bytes in that same order. The parameterised constructor packs an integer into
' the body: four bytes when len is 4, otherwise two bytes. ToBytes writes ExtInfoLength as it was
' stored and does not recompute it from the body.
Option Strict On

Imports NetLibrary

Namespace GBPlatform
Public Class ClassExtPositionInfoMsg

    Public Sub New()

    End Sub
    Public Sub New(ByVal msgId As EnumGBExtInfoIDEnum, ByVal len As Integer, ByVal msg As Integer)
        ExtInfoID = msgId
        ' CByte throws OverflowException when len is negative or above 255.
        ExtInfoLength = CByte(len)

        Dim body(len - 1) As Byte
        ' Any len other than 4 takes the two-byte path. There, CUShort throws when msg is outside
        ' 0..65535.
        If len = 4 Then
            body = CommonDll.ModulePublic.ConvertInt32ToArray(msg)
        Else
            body = ConvertShortToArray(CUShort(msg))
        End If
        ExtInfoBody = body
    End Sub

    ''' <summary>
    ''' 信息类型
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ExtInfoID As EnumGBExtInfoIDEnum

    ''' <summary>
    ''' 信息长度 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ExtInfoLength As Byte

    ''' <summary>
    ''' 自定义 信息内容
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ExtInfoBody As Byte()
        Get
            Return ExtInfoBodyValue
        End Get
        Set(ByVal Value As Byte())
            ExtInfoBodyValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Starts as an empty array, so ToBytes on an instance built with the parameterless constructor
    ''' returns just the two header bytes.
    ''' </summary>
    Private ExtInfoBodyValue() As Byte = {}

    Public Function ToBytes() As Byte()
        ' The size is 2 header bytes plus the body. A 4-byte body gives a 6-byte array.
        Dim temp(1 + 1 + ExtInfoBody.Length - 1) As Byte
        Dim index As Integer
        temp(index) = CByte(ExtInfoID)
        index += 1
        temp(index) = ExtInfoLength
        index += 1
        Array.Copy(ExtInfoBody, 0, temp, index, ExtInfoBody.Length)
        Return temp
    End Function
End Class
End Namespace
