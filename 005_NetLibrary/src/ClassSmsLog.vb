''' <summary>
''' Holds one SMS log record as simple properties, each backed by a private field with no
''' validation. The constructor fills every field, so a new record has empty strings, the CS client
''' user type, sn of -1 and the current local time. The property names match the smsLog columns that
''' ClassSmsLogManager.Insert writes, plus sn.
''' </summary>
Public Class ClassSmsLog
    Private snValue As Integer
    Private tagValue As String
    Private otherValue As String
    Private sendSiteValue As String
    Private sendContentValue As String
    Private userTypeValue As ModuleEnum.EnumAccessDeviceType
    Private userNameValue As String
    Private rcvPhoneValue As String
    Private createDateValue As Date

    ''' <summary>
    ''' Defaults matter to callers of Insert: every text column it writes starts as an empty string
    ''' rather than Nothing.
    ''' </summary>
    Public Sub New()
        userName = ""
        rcvPhone = ""
        ' Insert writes its own Date.Now to the createDate column and ignores this value. A
        ' record's createDate therefore matters only after it is read back.
        createDate = Now
        other = ""
        sendContent = ""
        sendSite = ""
        tag = ""
        userType = ModuleEnum.EnumAccessDeviceType.CS客户端
        sn = -1
    End Sub

    ''' <summary>
    ''' sn is absent from Insert's column list, so whatever value it holds is not written by Insert.
    ''' </summary>
    Public Property sn() As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property

    Public Property tag() As String
        Get
            Return tagValue
        End Get
        Set(ByVal value As String)
            tagValue = value
        End Set
    End Property

    Public Property other() As String
        Get
            Return otherValue
        End Get
        Set(ByVal value As String)
            otherValue = value
        End Set
    End Property

    Public Property sendSite() As String
        Get
            Return sendSiteValue
        End Get
        Set(ByVal value As String)
            sendSiteValue = value
        End Set
    End Property

    Public Property sendContent() As String
        Get
            Return sendContentValue
        End Get
        Set(ByVal value As String)
            sendContentValue = value
        End Set
    End Property

    Public Property userType() As ModuleEnum.EnumAccessDeviceType
        Get
            Return userTypeValue
        End Get
        Set(ByVal value As ModuleEnum.EnumAccessDeviceType)
            userTypeValue = value
        End Set
    End Property

    Public Property userName() As String
        Get
            Return userNameValue
        End Get
        Set(ByVal value As String)
            userNameValue = value
        End Set
    End Property

    Public Property rcvPhone() As String
        Get
            Return rcvPhoneValue
        End Get
        Set(ByVal value As String)
            rcvPhoneValue = value
        End Set
    End Property

    Public Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(ByVal value As Date)
            createDateValue = value
        End Set
    End Property
End Class
