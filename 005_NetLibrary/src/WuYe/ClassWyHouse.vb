Imports CommonDll
Imports Newtonsoft.Json

Namespace WuYe

    ''' <summary>
    ''' Holds one house record: its address, use, type, ownership, area, owner contact,
    ''' administrative areas and lifecycle stamps. Each property carries a DescAttribute with a
    ''' label and a second string that gives units, allowed flag values or enum codes.
    ''' </summary>
    Public Class ClassWyHouse
        <DescAttribute("社区地址编码", "")>
        Public Property SQ_DZBM As String = ""

        <DescAttribute("社区地址名称", "")>
        Public Property SQ_DZMC As String = ""
        ''' <summary>
        ''' The date properties here and below default to the time the object is built, so a record
        ''' never has an empty date even when nothing has been set.
        ''' </summary>
        <DescAttribute("删除时间", "")>
        Public Property SCSJ As Date = Now
        <DescAttribute("删除标识", "Y/N")>
        Public Property SCBS As String = ""
        <DescAttribute("备注", "")>
        Public Property tag As String = ""

        ''' <summary>
        ''' Both XML and JSON serialization skip this list, so only the members string travels. When
        ''' that string is read back, its setter rebuilds the list. Assigning memberList directly
        ''' does not update members.
        ''' </summary>
        <Xml.Serialization.XmlIgnore>
        <JsonIgnore>
        Public Property memberList As New List(Of KvObject)
        Private membersValue As String = ""
        ''' <summary>
        ''' The setter stores the raw text first, then rebuilds memberList from it. Null or empty
        ''' text leaves an empty list. A JSON parse exception is logged and also leaves the list
        ''' empty, while the raw string is still kept.
        ''' </summary>
        <DescAttribute("成员列表", "")>
        Public Property members As String
            Get
                Return membersValue
            End Get
            Set(value As String)
                membersValue = value
                memberList = New List(Of KvObject)
                If Not String.IsNullOrEmpty(value) Then
                    Try
                        memberList = ClassJSONHelper.JsDeserializeShared(Of List(Of KvObject))(value)
                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, "classChannelInfo_ userDefine")
                    End Try
                End If
            End Set
        End Property
        <DescAttribute("人口编码", "")>
        Public Property RKBM As String = ""

        <DescAttribute("社区地址编码", "")>
        Public Property XQ_DZBM As String = ""
        <DescAttribute("所属市局", "")>
        Public Property SSSJ As String = ""

        <DescAttribute("所属分县局", "")>
        Public Property SSFXJ As String = ""

        <DescAttribute("所属派出所", "")>
        Public Property SSPCS As String = ""

        <DescAttribute("所属责任区", "")>
        Public Property SSZRQ As String = ""

        <DescAttribute("标识", "")>
        Public Property id As Integer = -1
        <DescAttribute("主键*", "")>
        Public Property YWLSH As String = ""

        <DescAttribute("地址编码*", "")>
        Public Property DZBM As String = ""

        ''' <summary>
        ''' The DescAttribute text records the numeric code of each usage-form value. The defaults
        ''' here and in the next three properties are self-use, residential, apartment building and
        ''' private property.
        ''' </summary>
        <DescAttribute("地址名称*", "")>
        Public Property DZMC As String = ""
        <DescAttribute("使用形式", " 自用 = 1
        出租 = 2
        闲置 = 3")>
        Public Property SYXS As ENumBuildingSYXS = ENumBuildingSYXS.自用
        <DescAttribute("房屋用途", "住宅 = 10
        工业_交通_仓储 = 20
        商业_金融_信息 = 30
        教育_医疗_卫生_科研 = 40
        文化_娱乐_体育 = 50
        办公 = 60
        军事 = 70
        其他 = 90")>
        Public Property FWYTDM As EnumBuildingFWYT = EnumBuildingFWYT.住宅

        <DescAttribute("房屋类别", "单元楼_公寓楼 = 10
        筒子楼 = 20
        别墅 = 30
        自建楼 = 40
        平房 = 50
        四合院 = 60
        其他 = 90")>
        Public Property FWLBDM As EnumBuildingFWLB = EnumBuildingFWLB.单元楼_公寓楼
        <DescAttribute("房屋性质", " 国有房产 = 10
        集体所有房产 = 20
        私有房产 = 30
        联营企业房产 = 40
        股份制企业房产 = 50
        港_澳_台胞房产 = 60
        涉外房产 = 70
        其他 = 90")>
        Public Property FWCQXZZLDM As EnumBuildingFWXZ = EnumBuildingFWXZ.私有房产

        ''' <summary>
        ''' The area is held as a Decimal in square metres and starts at 0.
        ''' </summary>
        <DescAttribute("房屋面积", "平方米")>
        Public Property FWMJ_MJPFM As Decimal = 0D
        <DescAttribute("房主公民身份号码*", "")>
        Public Property FZ_GMSFHM As String = ""

        <DescAttribute("房主姓名*", "")>
        Public Property FZ_XM As String = ""

        <DescAttribute("房主联系电话*", "")>
        Public Property FZ_LXDH As String = ""
        <DescAttribute("房屋所属单位名称*", "")>
        Public Property FWSSDW_DWMC As String = ""

        <DescAttribute("登记人姓名", "")>
        Public Property DJR_XM As String = ""
        <DescAttribute("登记时间", "")>
        Public Property DJSJ As DateTime = Now
        <DescAttribute("更新时间*", "")>
        Public Property GXSJ As DateTime = Now

        <DescAttribute("社区ID", "")>
        Public Property sqId As Integer = -1

        <DescAttribute("注销时间", "")>
        Public Property ZXSJ As DateTime = Now
        ''' <summary>
        ''' The cancellation flag starts as "N" even though ZXSJ already has a timestamp, so the
        ''' flag, not the date, tells whether a record is cancelled.
        ''' </summary>
        <DescAttribute("注销时间标志", "Y/N")>
        Public Property ZXSJBZ As String = "N"
        <DescAttribute("注销原因", "")>
        Public Property ZXYY As String = ""
        <DescAttribute("数据来源", "默认29")>
        Public Property SJLY As String = ""
        <DescAttribute("创建人", "")>
        Public Property creator As Integer = -1

        <DescAttribute("创建时间", "")>
        Public Property createDate As Date = Now


    End Class
End Namespace
