' Packs the parameters of an FTP upload request into one byte array. The class holds the server
' ip, port, credentials, target directory, logical channel, a start and end time, two alarm flag
' sets and four one-byte selectors, each as a plain property. ToBytes writes them in a fixed
' order, with each string preceded by a length byte. Nothing is validated before ToBytes runs, so
' the caller must fill every property first.
Imports NetLibrary.ModuleEnum
Imports CommonDll
Imports NetLibrary
Imports CommonDll.ModulePublic

Namespace GBPlatform
Public Class ClassGBAVFtpUpload
    Private executeConditionValue As Byte
    Private strorePosition As EnumGBVideoResourceMemoryType
    Private codeStreamTypeValue As EnumGBVideoResourceCodeStreamType
    Private avResourceTypeValue As EnumGBVideoResourceType
    Private videoAlertFlagValue As New ClassGBVideoAlert
    Private positionAlertFlagValue As New ClassGBPositionAlert
    ''' <summary>
    ''' Both times default to the moment the object is created, so if neither is set the time range
    ''' spans roughly zero time.
    ''' </summary>
    Private endTimeValue As Date = Now
    Private ftpDirValue As String = ""
    Private ipValue As String = ""
    Private passValue As String = ""
    Private startTimeValue As Date = Now
    Private logicalChannelValue As EnumGBAVLogicalChannelID
    Private userNameValue As String = ""
    ''' <summary>
    ''' Declared as Integer, but ToBytes writes it through the short conversion and reserves only
    ''' two bytes for it.
    ''' </summary>
    Private portValue As Integer

    Public Property executeCondition As Byte
        Get
            Return executeConditionValue
        End Get
        Set(value As Byte)
            executeConditionValue = value
        End Set
    End Property

    Public Property storePosition As EnumGBVideoResourceMemoryType
        Get
            Return strorePosition
        End Get
        Set(value As EnumGBVideoResourceMemoryType)
            strorePosition = value
        End Set
    End Property

    Public Property codeStreamType As EnumGBVideoResourceCodeStreamType
        Get
            Return codeStreamTypeValue
        End Get
        Set(value As EnumGBVideoResourceCodeStreamType)
            codeStreamTypeValue = value
        End Set
    End Property

    Public Property avResourceType As EnumGBVideoResourceType
        Get
            Return avResourceTypeValue
        End Get
        Set(value As EnumGBVideoResourceType)
            avResourceTypeValue = value
        End Set
    End Property

    Public Property videoAlertFlag As ClassGBVideoAlert
        Get
            Return videoAlertFlagValue
        End Get
        Set(value As ClassGBVideoAlert)
            videoAlertFlagValue = value
        End Set
    End Property

    Public Property positionAlertFlag As ClassGBPositionAlert
        Get
            Return positionAlertFlagValue
        End Get
        Set(value As ClassGBPositionAlert)
            positionAlertFlagValue = value
        End Set
    End Property

    Public Property endTime As Date
        Get
            Return endTimeValue
        End Get
        Set(value As Date)
            endTimeValue = value
        End Set
    End Property

    Public Property startTime As Date
        Get
            Return startTimeValue
        End Get
        Set(value As Date)
            startTimeValue = value
        End Set
    End Property

    Public Property logicalChannel As EnumGBAVLogicalChannelID
        Get
            Return logicalChannelValue
        End Get
        Set(value As EnumGBAVLogicalChannelID)
            logicalChannelValue = value
        End Set
    End Property

    Public Property ftpDir As String
        Get
            Return ftpDirValue
        End Get
        Set(value As String)
            ftpDirValue = value
        End Set
    End Property

    Public Property pass As String
        Get
            Return passValue
        End Get
        Set(value As String)
            passValue = value
        End Set
    End Property

    Public Property userName As String
        Get
            Return userNameValue
        End Get
        Set(value As String)
            userNameValue = value
        End Set
    End Property

    Public Property port As Integer
        Get
            Return portValue
        End Get
        Set(value As Integer)
            portValue = value
        End Set
    End Property

    Public Property ip As String
        Get
            Return ipValue
        End Get
        Set(value As String)
            ipValue = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the enum's numeric value, which ToBytes writes as the very last byte of its output.
    ''' </summary>
    Public Sub SetExecuteCondition(b As EnumGBAVExecuteCondition)
        Me.executeCondition = CByte(b)
    End Sub
    ''' <summary>
    ''' Wire layout: ip length byte, ip, 2-byte port, user length byte, user, password length byte,
    ''' password, directory length byte, directory, channel byte, 6-byte start time, 6-byte end
    ''' time, 8-byte alarm word, resource type, stream type, store position and execute condition.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Dim ipData As Byte() = NetLibrary.ModuleString.ConvertStringToArray(Me.ip)
        Dim usernameData As Byte() = NetLibrary.ModuleString.ConvertStringToArray(Me.userName)
        Dim passData As Byte() = NetLibrary.ModuleString.ConvertStringToArray(Me.pass)
        Dim ftpDirData As Byte() = NetLibrary.ModuleString.ConvertStringToArray(Me.ftpDir)
        ' The fixed parts add up to 31 bytes. For example, an ip of 9 bytes, a user name of 4, a
        ' password of 6 and a directory of 5 give 31 + 24 = 55 bytes. The trailing -1 is there
        ' because VB array declarations take an upper bound, not a length.
        Dim bytes As Byte() = New Byte(0 + 1 + ipData.Length + 2 + 1 + usernameData.Length + 1 + passData.Length + 1 + ftpDirData.Length + 1 + 6 + 6 + 8 + 3 + 1 - 1) {}
        Dim index As Integer = 0
        ' CByte throws OverflowException for a string longer than 255 bytes. ToBytes has no catch,
        ' so that exception reaches the caller.
        bytes(index) = CByte(ipData.Length)
        index += 1
        Array.Copy(ipData, 0, bytes, index, ipData.Length)
        index += ipData.Length
        Dim data1 As Byte() = NetLibrary.ModulePacket.ConvertShortToArray(Me.port)
        Array.Copy(data1, 0, bytes, index, data1.Length)
        index += data1.Length
        bytes(index) = CByte(usernameData.Length)
        index += 1
        Array.Copy(usernameData, 0, bytes, index, usernameData.Length)
        index += usernameData.Length
        bytes(index) = CByte(passData.Length)
        index += 1
        Array.Copy(passData, 0, bytes, index, passData.Length)
        index += passData.Length
        bytes(index) = CByte(ftpDirData.Length)
        index += 1
        Array.Copy(ftpDirData, 0, bytes, index, ftpDirData.Length)
        index += ftpDirData.Length
        bytes(index) = CByte(Me.logicalChannel)
        index += 1
        ' The allocation assumes ConvertDateToBcd returns six bytes for each date, and every later
        ' offset depends on that length.
        data1 = NetLibrary.ModuleDate.ConvertDateToBcd(Me.startTime)
        Array.Copy(data1, 0, bytes, index, data1.Length)
        index += data1.Length
        data1 = NetLibrary.ModuleDate.ConvertDateToBcd(Me.endTime)
        Array.Copy(data1, 0, bytes, index, data1.Length)
        index += data1.Length
        ' The video alert flags fill the upper 32 bits and the position alert flags fill the lower
        ' 32. For example, values 1 and 2 give 0x0000000100000002, which is written as the 8-byte
        ' alarm field.
        Dim l As ULong = (CULng(Me.videoAlertFlag.ToInt32()) << 32) + Me.positionAlertFlag.ToInt()
        data1 = NetLibrary.ModulePacket.ConvertLongToArray(l)
        Array.Copy(data1, 0, bytes, index, data1.Length)
        index += data1.Length
        bytes(index) = CByte(Me.avResourceType)
        index += 1
        bytes(index) = CByte(Me.codeStreamType)
        index += 1
        bytes(index) = CByte(Me.storePosition)
        index += 1
        ' This is the final byte, at index bytes.Length - 1, so no increment follows.
        bytes(index) = Me.executeCondition
        Return bytes
    End Function
End Class
End Namespace
