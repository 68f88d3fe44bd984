' Parses platform alarm messages from raw bytes. The base class reads an 11-byte header (source
' byte, 2-byte alarm type, 8-byte UTC time), then a 4-byte length and that many content bytes. The
' derived request class reads the same header but follows it with fixed-width supervision fields
' instead of length-prefixed content. Both FromBytes methods assign properties as they go, log on
' any exception and return False, so a failed parse can leave a partly filled object.
Imports NetLibrary.ModuleEnum
Imports CommonDll
Imports NetLibrary
Imports CommonDll.ModulePublic
Imports NetLibrary.ModulePacket

Namespace GBPlatform
Public Class ClassGBPlatformAlermMsgBasic
    Private warnSrcValue As EnumGBUpPlatformWarnMsgADPTInfoWarnSrc
    Private warnTypeValue As EnumGBAlarm
    Private alermDateValue As Date
    Private warnContentValue As String

    ''' <summary>
    ''' Offsets: source at 0, type at 1, time at 3, content length at 11 and content from 15. A body
    ''' of 15 + N bytes therefore carries N content bytes.
    ''' </summary>
    Public Function FromBytes(data As Byte()) As Boolean
        Try
            Dim st As Integer = 0
            Me.WarnSrc = data(st)
            st += 1
            Me.WarnType = GetShortFromByteArray(data, st)
            st += 2
            Me.AlertDate = GetDateFromUtc(GetLongFromByte(data, st))
            st += 8
            ' Under VB's default checked conversions, a negative Int32 here makes CType throw,
            ' which ends in the catch and returns False.
            Dim len As UInt32 = CType(GetInt32FromByteArray(data, st), UInt32)
            st += 4
            ' Comparing as Long lets a large unsigned length be checked against the remaining
            ' bytes without wrapping around. A length of 0 passes this check.
            If CLng(len) > CLng(data.Length - st) Then
                Throw New ArgumentOutOfRangeException("len")
            End If
            ' len is UInt32 and 1 is an Integer, so the bound is computed as Long. A len of 0
            ' gives bound -1, which is an empty array.
            Dim content(len - 1) As Byte
            Array.Copy(data, st, content, 0, content.Length)
            Me.WarnContent = GetStringFromByteArray(content)
            Return True
        Catch ex As Exception
            ' The logged text includes the whole input as a hex string, for example "01-00-02".
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGBPlatformAlermMsgBasic_FromBytes" & BitConverter.ToString(data))
        End Try
        Return False
    End Function

    Public Property WarnSrc As EnumGBUpPlatformWarnMsgADPTInfoWarnSrc
        Get
            Return warnSrcValue
        End Get
        Set(value As EnumGBUpPlatformWarnMsgADPTInfoWarnSrc)
            warnSrcValue = value
        End Set
    End Property

    Public Property WarnType As EnumGBAlarm
        Get
            Return warnTypeValue
        End Get
        Set(value As EnumGBAlarm)
            warnTypeValue = value
        End Set
    End Property

    Public Property AlertDate As Date
        Get
            Return alermDateValue
        End Get
        Set(value As Date)
            alermDateValue = value
        End Set
    End Property

    Public Property WarnContent As String
        Get
            Return warnContentValue
        End Get
        Set(value As String)
            warnContentValue = value
        End Set
    End Property
End Class
''' <summary>
''' Extends the base alarm with supervision details. Its FromBytes has the same signature as the
''' base method, so it hides rather than overrides it. Which layout is parsed therefore depends on
''' the declared type of the reference used.
''' </summary>
Public Class ClassGBPlatformAlermMsgREQ
    Inherits ClassGBPlatformAlermMsgBasic
    Private supervisionIDValue As UInt32
    Private supervisionEndTimeValue As Date
    Private supervisionLevelValue As EnumGBPlatformSuperVisionLevel
    Private supervisorValue As String
    Private supervisorTelValue As String
    Private supervisoreMAILValue As String
    Private vnoValue As String

    ''' <summary>
    ''' Layout: the same 11-byte header as the base, then SupervisionID at 11, end time at 15, level
    ''' at 23, supervisor (16 bytes) at 24, telephone (20 bytes) at 40 and email (32 bytes) at 60. A
    ''' complete body is 92 bytes.
    ''' </summary>
    Public Function FromBytes(data As Byte()) As Boolean
        Try
            Dim st As Integer = 0
            Me.WarnSrc = data(st)
            st += 1
            Me.WarnType = GetShortFromByteArray(data, st)
            st += 2
            Me.AlertDate = GetDateFromUtc(GetLongFromByte(data, st))
            st += 8
            Me.SupervisionID = CType(GetInt32FromByteArray(data, st), UInt32)
            st += 4
            Me.SupervisionEndTime = GetDateFromUtc(GetLongFromByte(data, st))
            st += 8
            Me.supervisionLevel = data(st)
            st += 1
            ' These fields are fixed width; in this overload the length argument comes before the
            ' offset.
            Me.supervisor = GetStringFromByteArray(data, 16, st)
            st += 16
            Me.supervisorTel = GetStringFromByteArray(data, 20, st)
            st += 20
            Me.supervisorEmail = GetStringFromByteArray(data, 32, st)
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Warn_Msg_Urge_Tod_Req")
        End Try
        Return False
    End Function

    Public Property SupervisionID As UInt32
        Get
            Return supervisionIDValue
        End Get
        Set(value As UInt32)
            supervisionIDValue = value
        End Set
    End Property

    Public Property SupervisionEndTime As Date
        Get
            Return supervisionEndTimeValue
        End Get
        Set(value As Date)
            supervisionEndTimeValue = value
        End Set
    End Property

    Public Property supervisionLevel As EnumGBPlatformSuperVisionLevel
        Get
            Return supervisionLevelValue
        End Get
        Set(value As EnumGBPlatformSuperVisionLevel)
            supervisionLevelValue = value
        End Set
    End Property

    Public Property supervisor As String
        Get
            Return supervisorValue
        End Get
        Set(value As String)
            supervisorValue = value
        End Set
    End Property

    Public Property supervisorTel As String
        Get
            Return supervisorTelValue
        End Get
        Set(value As String)
            supervisorTelValue = value
        End Set
    End Property

    Public Property supervisorEmail As String
        Get
            Return supervisoreMAILValue
        End Get
        Set(value As String)
            supervisoreMAILValue = value
        End Set
    End Property

    Public Property Vno As String
        Get
            Return vnoValue
        End Get
        Set(value As String)
            vnoValue = value
        End Set
    End Property
End Class
End Namespace
