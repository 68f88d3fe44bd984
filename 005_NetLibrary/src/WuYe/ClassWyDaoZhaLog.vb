' Holds one entrance or exit record as a plain data object, judging by the descriptions on its
' properties. Each value sits in a private backing field with a default, and a public property
' reads and writes it without any checks. The manager class in this namespace reads these
' properties to build its INSERT and UPDATE text. It also passes this type to CommonDll's generic
' reader helpers to turn query results into objects.
Imports CommonDll
Namespace WuYe
Public Class ClassWyDaoZhaLog
    ''' <summary>
    ''' Defaults to -1, so an object that was not read from the table carries -1. Insert leaves ID
    ''' out of its column list, while Update and Delete put it in their where clause.
    ''' </summary>
    Private IDValue As Integer = -1
    <DescAttribute("标识", "")>
    Public Property ID() As Integer
        Get
            Return IDValue
        End Get
        Set(ByVal Value As Integer)
            IDValue = Value
        End Set
    End Property
    ''' <summary>
    ''' String fields start as "" rather than Nothing, so Insert writes an empty quoted literal for
    ''' any value that was never set.
    ''' </summary>
    Private sq_dzbmValue As String = ""
    <DescAttribute("社区地址编码", "")>
    Public Property sq_dzbm() As String
        Get
            Return sq_dzbmValue
        End Get
        Set(ByVal Value As String)
            sq_dzbmValue = Value
        End Set
    End Property
    Private sq_dzmcValue As String = ""
    <DescAttribute("社区地址名称", "")>
    Public Property sq_dzmc() As String
        Get
            Return sq_dzmcValue
        End Get
        Set(ByVal Value As String)
            sq_dzmcValue = Value
        End Set
    End Property
    Private CPHValue As String = ""
    <DescAttribute("车牌号", "")>
    Public Property CPH() As String
        Get
            Return CPHValue
        End Get
        Set(ByVal Value As String)
            CPHValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Insert never writes this property; it generates a fresh value with Guid.NewGuid instead.
    ''' Update leaves the guid column untouched, so a value set here is not written by either
    ''' method.
    ''' </summary>
    Private guidValue As String = ""
    Public Property guid() As String
        Get
            Return guidValue
        End Get
        Set(ByVal Value As String)
            guidValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike guid, SQ_GUID is written by both Insert and Update.
    ''' </summary>
    Private SQ_GUIDValue As String = ""
    Public Property SQ_GUID() As String
        Get
            Return SQ_GUIDValue
        End Get
        Set(ByVal Value As String)
            SQ_GUIDValue = Value
        End Set
    End Property
    Private JCKBMValue As String = ""
    ''' <summary>
    ''' Nothing in this class enforces the fields whose description carries the 必填 marker; an empty
    ''' string is stored as is.
    ''' </summary>
    <DescAttribute("必填" & vbTab & "进出口编码", "")>
    Public Property JCKBM() As String
        Get
            Return JCKBMValue
        End Get
        Set(ByVal Value As String)
            JCKBMValue = Value
        End Set
    End Property
    Private JCKMCValue As String = ""
    <DescAttribute("必填" & vbTab & "进出口名称", "")>
    Public Property JCKMC() As String
        Get
            Return JCKMCValue
        End Get
        Set(ByVal Value As String)
            JCKMCValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Takes Now when the object is constructed, so an unassigned record still has a time. The
    ''' manager writes it through Trim, which turns the Date into the current culture's date text.
    ''' </summary>
    Private SJValue As Date = Now
    <DescAttribute("必填" & vbTab & "刷卡时间", "")>
    Public Property SJ() As Date
        Get
            Return SJValue
        End Get
        Set(ByVal Value As Date)
            SJValue = Value
        End Set
    End Property
    Private ZPXP_URLValue As String = ""
    <DescAttribute("必填" & vbTab & "抓拍照片文件名", "")>
    Public Property ZPXP_URL() As String
        Get
            Return ZPXP_URLValue
        End Get
        Set(ByVal Value As String)
            ZPXP_URLValue = Value
        End Set
    End Property
    Private XWValue As String = ""
    ''' <summary>
    ''' The description names in and out, but the setter accepts any string.
    ''' </summary>
    <DescAttribute("in" & vbTab & "进;out" & vbTab & "出", "")>
    Public Property XW() As String
        Get
            Return XWValue
        End Get
        Set(ByVal Value As String)
            XWValue = Value
        End Set
    End Property
    Private SSSJValue As String = ""
    <DescAttribute("所属市局", "")>
    Public Property SSSJ() As String
        Get
            Return SSSJValue
        End Get
        Set(ByVal Value As String)
            SSSJValue = Value
        End Set
    End Property
    Private SSFXJValue As String = ""
    <DescAttribute("所属分局", "")>
    Public Property SSFXJ() As String
        Get
            Return SSFXJValue
        End Get
        Set(ByVal Value As String)
            SSFXJValue = Value
        End Set
    End Property
    Private SSPCSValue As String = ""
    <DescAttribute("所属派出所", "")>
    Public Property SSPCS() As String
        Get
            Return SSPCSValue
        End Get
        Set(ByVal Value As String)
            SSPCSValue = Value
        End Set
    End Property
    Private SSZRQValue As String = ""
    <DescAttribute("所属责任区", "")>
    Public Property SSZRQ() As String
        Get
            Return SSZRQValue
        End Get
        Set(ByVal Value As String)
            SSZRQValue = Value
        End Set
    End Property
    Private SBBHValue As String = ""
    <DescAttribute("必填" & vbTab & "设备编号", "")>
    Public Property SBBH() As String
        Get
            Return SBBHValue
        End Get
        Set(ByVal Value As String)
            SBBHValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to "29" rather than "", so every new record carries that value unless the caller
    ''' changes it.
    ''' </summary>
    Private SJLYValue As String = "29"
    <DescAttribute("数据来源", "")>
    Public Property SJLY() As String
        Get
            Return SJLYValue
        End Get
        Set(ByVal value As String)
            SJLYValue = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to Now at construction. The manager's GetListBy(lastMinutes) filters on this column
    ''' and GetLast sorts on it descending, so this value decides what those queries return.
    ''' </summary>
    Private createDateValue As Date = Now
    <DescAttribute("创建时间", "")>
    Public Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(ByVal Value As Date)
            createDateValue = Value
        End Set
    End Property
End Class
End Namespace
