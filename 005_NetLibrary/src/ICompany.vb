''' <summary>
''' The column types in the trailing comments set the maximum lengths, e.g. USCC up to 20 characters
''' and name up to 100.
''' </summary>
Public Interface ICompany
    Property sn As Integer 'int 主键
    Property USCC As String 'varchar(20) 统一社会信用代码
    Property name As String 'varchar(100) 企业名称
    Property type As String 'varchar(50) 企业类型
    Property address As String 'varchar(200) 单位地址
    Property personInCharge As String 'varchar(50) 法人/经营者
    Property registeredCapital As String
    ''' <summary>
    ''' DateOfSetUp and businessTerm are strings, while the two end dates below are Date values.
    ''' </summary>
    Property DateOfSetUp As String 'varchar(20)
    Property businessTerm As String 'varchar(20)
    Property scope As String 'varchar(100) 经营范围
    Property contact As String 'varchar(50) 联系人
    Property phone As String 'varchar(50) 联系电话
    Property bussinessLicensePhoto As String 'varchar(200) 营业执照
    Property personInChargePhoto As String 'varchar(200) 法人身份证照片
    Property businessPermitPhoto As String 'varchar(200) 经营许可证照片
    Property businessPermitNo As String 'varchar(50) 经营许可证编号
    ''' <summary>
    ''' Date is a value type, so an unset end date holds Date.MinValue rather than Nothing.
    ''' </summary>
    Property BLEndDate As Date 'datetime 营业执照有效期截止日期
    Property BPEndDate As Date 'datetime 经营许可证有效期截止日期
    Property memo As String 'varchar(50) 备注
    Property creator As String 'varchar(50) 创建人
    Property createDate As Date
    Property cert_status As EnumCertStatus '已签约/已领证,//2636已查封(停业)
    'new add
    Property org_name As String ':: varchar(100)	Y	组织名称
    Property org_type As EnumOrgType '. int	Y	组织类型
    Property en_short_name As String ':: varchar(20)	Y	组织英文名简称
    Property website_url As String ':: varchar(100)	Y	组织网址
    Property icon_url As String ':: varchar(100)	Y	组织图标URL
    Property email As String ':: varchar(50)	Y	邮件地址
    Property customer_telephone As String ':: varchar(20)	Y	服务电话
    Property main_business As String ':: varchar(300)	Y	主营业务
    Property owner_org_name As String ':: varchar(100)	Y	所属组织名称
    Property code As String
    '2021
    Property org_code As String ':: varchar(50)
    Property owner_user_code As String ':: varchar(50)
    Property owner_org_code As String ':: varchar(50)
    'adds
    Property belongTo As Integer ':: 1,1指尖平台；2,	中通ETC联网平台；}

End Interface
