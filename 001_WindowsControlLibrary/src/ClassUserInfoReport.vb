' Describes a company record for reporting: it extends ClassUserInfo and adds the company fields
' that ICompany requires, each property bound to its interface member by an explicit Implements
' clause. The properties in the ICompany region carry initializers, so a new instance gets empty
' strings, the listed enum defaults and a belongTo of -1. The earlier properties have no
' initializers, so their strings start as Nothing and their dates at the default Date value.
Imports NetLibrary

Public Class ClassUserInfoReport
    Inherits ClassUserInfo
    Implements ICompany


    ''' <summary>
    ''' 序号(由于导出考虑)
    ''' </summary>
    ''' <remarks></remarks>
    Public Property sn As Integer Implements ICompany.sn
    ''' <summary>
    ''' USCC through phone have no initializer, so code reading them from a new instance must allow
    ''' for Nothing.
    ''' </summary>
    Public Property USCC As String Implements ICompany.USCC
    Public Property name As String Implements ICompany.name
    ''' <summary>
    ''' 服务范围[网络预约出租汽车经营服务,网络货运]
    ''' </summary>
    ''' <remarks></remarks>
    Public Property type As String Implements ICompany.type
    Public Property address As String Implements ICompany.address
    Public Property personInCharge As String Implements ICompany.personInCharge
    Public Property registeredCapital As String Implements ICompany.registeredCapital
    Public Property DateOfSetUp As String Implements ICompany.DateOfSetUp
    Public Property businessTerm As String Implements ICompany.businessTerm
    Public Property scope As String Implements ICompany.scope
    Public Property contact As String Implements ICompany.contact
    Public Property phone As String Implements ICompany.phone
    Public Property bussinessLicensePhoto As String Implements ICompany.bussinessLicensePhoto
    Public Property personInChargePhoto As String Implements ICompany.personInChargePhoto


    Public Property businessPermitPhoto As String Implements ICompany.businessPermitPhoto
    Public Property businessPermitNo As String Implements ICompany.businessPermitNo
    ''' <summary>
    ''' Both end dates are non-nullable Date values. An unset one holds the default Date rather than
    ''' Nothing, so a null check cannot show that the date is missing.
    ''' </summary>
    Public Property BLEndDate As Date Implements ICompany.BLEndDate
    Public Property BPEndDate As Date Implements ICompany.BPEndDate

    Public Property memo As String Implements ICompany.memo
    Public Property creator As String Implements ICompany.creator
    Public Property createDate As Date Implements ICompany.createDate

#Region "ICompany"
    ''' <summary>
    ''' A new record starts in the 未等待认证 certification state, and the org_type below starts as 单位.
    ''' </summary>
    Public Property cert_status As EnumCertStatus = EnumCertStatus.未等待认证 Implements ICompany.cert_status
    Public Property org_name As String = "" Implements ICompany.org_name

    Public Property org_type As EnumOrgType = EnumOrgType.单位 Implements ICompany.org_type
    Public Property en_short_name As String = "" Implements ICompany.en_short_name
    Public Property website_url As String = "" Implements ICompany.website_url
    Public Property icon_url As String = "" Implements ICompany.icon_url
    Public Property email As String = "" Implements ICompany.email
    Public Property customer_telephone As String = "" Implements ICompany.customer_telephone
    Public Property main_business As String = "" Implements ICompany.main_business
    Public Property owner_org_name As String = "" Implements ICompany.owner_org_name

    ''' <summary>
    ''' [ca证书]中的顶级信息:organizationName
    ''' </summary>
    ''' <remarks></remarks>
    Public Property org_code As String = "" Implements ICompany.org_code


    Public Property owner_user_code As String = "" Implements ICompany.owner_user_code
    Public Property owner_org_code As String = "" Implements ICompany.owner_org_code
    ''' <summary>
    ''' Starts at -1 rather than 0, unlike the integer sn above.
    ''' </summary>
    Public Property belongTo As Integer = -1 Implements ICompany.belongTo
    Public Property code As String = "" Implements ICompany.code
#End Region

End Class
