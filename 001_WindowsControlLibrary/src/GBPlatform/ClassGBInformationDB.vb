Namespace GBPlatform
''' <summary>
''' A fixed two-byte record holding an information type byte and a flag byte.
''' </summary>
Public Class ClassGBInformationDB
    Private informationTypeValue As Byte							'信息类型

    Public Enum InformationDBFlag
        取消 = &H0
        点播 = &H1
    End Enum
    Private flagValue As InformationDBFlag						'标识
    ''' <summary>
    ''' Reads exactly indices 0 and 1 and ignores any further bytes. Fewer than two bytes is caught
    ''' and returns False. Any byte value is accepted as the flag, including ones the enum does not
    ''' name.
    ''' </summary>
    Public Function FromBytes(ByVal body As Byte()) As Boolean
        Try
            InformationType = body(0)
            Flag = body(1)
            Return True
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassInformationDB_FromBytes")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' 转换为byte[]
    ''' 2字节
    ''' </summary>
    ''' <returns></returns>
    Public Function ToBytes() As Byte()
        Try
            ' For example, InformationType 3 with 点播 gives {3, 1}.
            Return New Byte(1) {InformationType, CByte(Flag)}
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassInformationDB_ToBytes")
        End Try
        Return Nothing
    End Function
    Public Property InformationType As Byte
        Get
            Return informationTypeValue
        End Get
        Set(value As Byte)
            informationTypeValue = value
        End Set
    End Property

    Public Property Flag As InformationDBFlag
        Get
            Return flagValue
        End Get
        Set(value As InformationDBFlag)
            flagValue = value
        End Set
    End Property
End Class
End Namespace
