' Holds one unit's record as a set of settable properties: its community address, the jurisdiction
' chain it belongs to, its classification, licence, address and legal-representative data, and
' status flags with their times. Most properties carry a DescAttribute whose first argument is a
' description and whose second is a value hint, often a list of code=label pairs, so this metadata
' stays attached to each property. Every string property starts as a literal value rather than
' Nothing, and every Date property starts at the moment the instance is built. Two private arrays
' pair the classification labels with their codes by position.
Imports CommonDll

Namespace WuYe
Public Class ClassDwInfo
    '社区地址========================================
    <DescAttribute("社区地址编码", "")>
    Public Property SQ_DZBM As String = ""

    <DescAttribute("社区地址名称", "")>
    Public Property SQ_DZMC As String = ""

    ''' <summary>
    ''' Like every Date property in this class, this one is set to Now when the object is
    ''' constructed, so an untouched instance carries that timestamp rather than an empty date. SCBS
    ''' below starts as an empty string, which is neither of its Y/N hint values.
    ''' </summary>
    <DescAttribute("删除时间", "")>
    Public Property SCSJ As Date = Now

    <DescAttribute("删除标识", "Y/N")>
    Public Property SCBS As String = ""

    ''' <summary>
    ''' This is the only property here without a DescAttribute, so it carries no description or
    ''' value hint.
    ''' </summary>
    Public Property dwjc As String = ""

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

    <DescAttribute("创建日期", "")>
    Public Property createDate As Date = Now

    <DescAttribute("唯一标识", "")>
    Public Property guid As String = ""

    ''' <summary>
    ''' It has no initializer, so it starts at 0, as id does; creator and belongTo start at -1
    ''' instead.
    ''' </summary>
    <DescAttribute("社区ID", "")>
    Public Property sqId As Integer

    <DescAttribute("备注", "")>
    Public Property tag As String = ""

    <DescAttribute("标识", "")>
    Public Property id As Integer

    <DescAttribute("单位编码*", "")>
    Public Property ZAGLDWBM As String = ""

    ''' <summary>
    ''' The hint puts one code=label pair on each line, joined with vbCrLf, and ends with a trailing
    ''' vbCrLf. It lists the same 78 pairs in the same order as GAGL_DWFLLabel and GAGL_DWFLVal.
    ''' Nothing in this class checks the property's value against the list, and the value starts
    ''' empty.
    ''' </summary>
    <DescAttribute("公安管理单位分类*", "易制爆化学品=235" & vbCrLf &
                                 "剧毒化学品=236" & vbCrLf &
                                 "广播电台=B00" & vbCrLf &
                                 "电视台=B01" & vbCrLf &
                                 "通讯社=B02" & vbCrLf &
                                 "交通枢纽=269" & vbCrLf &
                                 "机场=C00" & vbCrLf &
                                 "港口=C01" & vbCrLf &
                                 "大型车站=C02" & vbCrLf &
                                 "国防科研=252" & vbCrLf &
                                 "电信业=253" & vbCrLf &
                                 "寄递物流业=254" & vbCrLf &
                                 "银行业金融机构=255" & vbCrLf &
                                 "能源单位=256" & vbCrLf &
                                 "大型能源动力设施=D00" & vbCrLf &
                                 "水利设施=D01" & vbCrLf &
                                 "房屋现实状态=0" & vbCrLf &
                                 "城市供电设施=D03" & vbCrLf &
                                 "城市燃气供应设施=D04" & vbCrLf &
                                 "大型物资储备单位=257" & vbCrLf &
                                 "大型商贸中心=258" & vbCrLf &
                                 "教育单位=259" & vbCrLf &
                                 "科研单位=260" & vbCrLf &
                                 "医疗单位=261" & vbCrLf &
                                 "大型文化体育场所=262" & vbCrLf &
                                 "博物馆=263" & vbCrLf &
                                 "档案馆=264" & vbCrLf &
                                 "重点文物保护单位=265" & vbCrLf &
                                 "国家重点建设工程单位=266" & vbCrLf &
                                 "校园=267" & vbCrLf &
                                 "加油站（散装汽油）=268" & vbCrLf &
                                 "互联网上网营业场所=280" & vbCrLf &
                                 "其他单位=290" & vbCrLf &
                                 "闲置=300" & vbCrLf &
                                 "保安服务公司（保安培训学校）=291" & vbCrLf &
                                 "管制刀具企业=292" & vbCrLf &
                                 "其他单位=293" & vbCrLf &
                                 "党政机关=271" & vbCrLf &
                                 "娱乐场所=J00" & vbCrLf &
                                 "休闲服务场所=H00" & vbCrLf &
                                 "金银首饰加工、置换业=217" & vbCrLf &
                                 "报废机动车回收拆解业=218" & vbCrLf &
                                 "汽车租赁业=219" & vbCrLf &
                                 "印刷业=220" & vbCrLf &
                                 "机动车修理业=221" & vbCrLf &
                                 "危爆物品企业=230" & vbCrLf &
                                 "危险化学品单位=231" & vbCrLf &
                                 "爆炸物品单位=232" & vbCrLf &
                                 "娱乐服务场所=240" & vbCrLf &
                                 "足疗场所（仅足疗）=H03" & vbCrLf &
                                 "美容美发场所=H04" & vbCrLf &
                                 "酒吧咖啡馆场所=H05" & vbCrLf &
                                 "茶楼棋牌场所=H06" & vbCrLf &
                                 "居住=100" & vbCrLf &
                                 "经营办公=200" & vbCrLf &
                                 "特种行业=210" & vbCrLf &
                                 "旅馆业=211" & vbCrLf &
                                 "典当业=212" & vbCrLf &
                                 "公章刻制业=213" & vbCrLf &
                                 "生产性废旧金属收购业=214" & vbCrLf &
                                 "开锁业=215" & vbCrLf &
                                 "旧货业=216" & vbCrLf &
                                 "寄卖业=A00" & vbCrLf &
                                 "二手车辆=A01" & vbCrLf &
                                 "二手数码=A02" & vbCrLf &
                                 "普通旧货=A03" & vbCrLf &
                                 "按摩场所（兼营按摩、足疗）=H02" & vbCrLf &
                                 "其他服务场所=H99" & vbCrLf &
                                 "歌舞娱乐场所=J01" & vbCrLf &
                                 "游艺娱乐场所=J02" & vbCrLf &
                                 "治安保卫重点单位=250" & vbCrLf &
                                 "新闻单位=251" & vbCrLf &
                                 "民用爆炸物品=233" & vbCrLf &
                                 "烟花爆竹=234" & vbCrLf &
                                 "其他治安保卫重点单位=270" & vbCrLf &
                                 "夜总会、KTV、卡拉OK厅等=J11" & vbCrLf &
                                 "迪斯科舞厅=J12" & vbCrLf &
                                 "桑拿洗浴场所（兼营桑拿、洗浴、按摩、足疗）=H01" & vbCrLf)>
    Public Property GAGL_DWFL As String = ""

    <DescAttribute("单位名称*", "")>
    Public Property DWMC As String = ""

    <DescAttribute("实际名称*", "")>
    Public Property SJMC As String = ""

    <DescAttribute("单位类型*", " 机关团体 = 100
        国家机关 = 110
        党政机关 = 120
        社会团体 = 130
        基层群众_自治组织 = 140
        事业单位 = 200
        卫生事业 = 210
        体育事业 = 220
        社会事业 = 230
        教育事业 = 240
        文化艺术业 = 250
        官博电影电视业 = 260
        科学研究业 = 270
        综合技术服务业 = 280
        企业单位 = 300
        国有 = 310
        集体 = 320
        个体 = 330
        私有 = 340
        外资 = 350
        混合所有制 = 360
        其他 = 900
        单位类型 = 0")>
    Public Property DWLXDM As EnumDWLX

    ''' <summary>
    ''' KYRQ and TYRQ01 are both initialised to Now in the same constructor pass, so a new instance
    ''' has matching opening and closing dates until one of them is assigned.
    ''' </summary>
    <DescAttribute("开业日期", "")>
    Public Property KYRQ As Date = Now

    <DescAttribute("停业日期", "")>
    Public Property TYRQ01 As Date = Now

    <DescAttribute("主营", "")>
    Public Property JYFWZY As String = ""

    <DescAttribute("兼营", "")>
    Public Property JYFWJY As String = ""

    ''' <summary>
    ''' The Y/N flags start with fixed values: this one starts as "Y", while ZDDWBS and ZXSJBZ start
    ''' as "N".
    ''' </summary>
    <DescAttribute("是否有营业执照", "Y或N")>
    Public Property SFYYYZZ As String = "Y"

    <DescAttribute("营业执照号*", "")>
    Public Property YYZZH As String = ""

    <DescAttribute("联系电话*", "")>
    Public Property LXDH As String = ""

    <DescAttribute("单位地址_地址编码*", "")>
    Public Property DWDZ_DZBM As String = ""

    <DescAttribute("单位地址_省市县区", " 高新技术产业开发区 = 370696
        烟台市 = 370600
        市辖区 = 370601
        芝罘区 = 370602
        福山区 = 370611
        牟平区 = 370612
        莱山区 = 370613
        长岛县 = 370634
        龙口市 = 370681
        莱阳市 = 370682
        莱州市 = 370683
        蓬莱市 = 370684
        招远市 = 370685
        栖霞市 = 370686
        海阳市 = 370687
        经济技术开发区 = 370699")>
    Public Property DWDZ_SSXQDM As EnumSSXQBM = EnumSSXQBM.市辖区

    <DescAttribute("单位地址_区划内详细地址", "")>
    Public Property DWDZ_QHNXXDZ As String = ""

    <DescAttribute("法定代表人公民身份号码", "")>
    Public Property FDDBR_GMSFHM As String = ""

    <DescAttribute("法定代表人姓名", "")>
    Public Property FDDBR_XM As String = ""

    <DescAttribute("法定代表人联系电话", "")>
    Public Property FDDBR_LXDH As String = ""

    <DescAttribute("重点单位标识*", "Y或N")>
    Public Property ZDDWBS As String = "N"

    <DescAttribute("单位管理级别*", "正常管理 = 1
        加强管理 = 2
        重点管理 = 3")>
    Public Property DWGLJB As EnumDwgljb = EnumDwgljb.正常管理

    <DescAttribute("更新时间*", "")>
    Public Property GXSJ As Date = Now

    ''' <summary>
    ''' ZXSJ starts at the construction time even though ZXSJBZ starts as "N", so the timestamp
    ''' holds a value whether or not the flag is set.
    ''' </summary>
    <DescAttribute("注销时间", "")>
    Public Property ZXSJ As Date = Now

    <DescAttribute("注销时间标志", "Y/N")>
    Public Property ZXSJBZ As String = "N"

    <DescAttribute("注销原因", "")>
    Public Property ZXYY As String = ""

    ''' <summary>
    ''' The default "29" is the same text as the attribute's hint.
    ''' </summary>
    <DescAttribute("数据来源", "29")>
    Public Property SJLY As String = "29"

    ''' <summary>
    ''' creator and belongTo start at -1, while id and sqId start at 0. A 0 or -1 in these fields
    ''' can therefore mean the value was never assigned.
    ''' </summary>
    <DescAttribute("创建人", "")>
    Public Property creator As Integer = -1

    <DescAttribute("上级物业", "")>
    Public Property belongTo As Integer = -1

    '===========================================================

    Dim GAGL_DWFLLabel() As String = {"易制爆化学品", "剧毒化学品", "广播电台",
               "电视台", "通讯社", "交通枢纽", "机场", "港口",
               "大型车站", "国防科研", "电信业", "寄递物流业", "银行业金融机构", "能源单位", "大型能源动力设施",
               "水利设施", "房屋现实状态", "城市供电设施", "城市燃气供应设施", "大型物资储备单位", "大型商贸中心", "教育单位",
               "科研单位", "医疗单位", "大型文化体育场所",
               "博物馆", "档案馆", "重点文物保护单位",
               "国家重点建设工程单位", "校园", "加油站（散装汽油）",
               "互联网上网营业场所", "其他单位", "闲置",
               "保安服务公司（保安培训学校）", "管制刀具企业",
               "其他单位", "党政机关", "娱乐场所", "休闲服务场所", "金银首饰加工、置换业", "报废机动车回收拆解业",
               "汽车租赁业", "印刷业", "机动车修理业", "危爆物品企业", "危险化学品单位", "爆炸物品单位", "娱乐服务场所",
               "足疗场所（仅足疗）", "美容美发场所", "酒吧咖啡馆场所", "茶楼棋牌场所", "居住", "经营办公", "特种行业", "旅馆业",
               "典当业", "公章刻制业", "生产性废旧金属收购业", "开锁业", "旧货业", "寄卖业", "二手车辆", "二手数码",
               "普通旧货", "按摩场所（兼营按摩、足疗）",
               "其他服务场所", "歌舞娱乐场所", "游艺娱乐场所",
               "治安保卫重点单位", "新闻单位", "民用爆炸物品",
               "烟花爆竹", "其他治安保卫重点单位",
               "夜总会、KTV、卡拉OK厅等", "迪斯科舞厅",
               "桑拿洗浴场所（兼营桑拿、洗浴、按摩、足疗）"}

    ''' <summary>
    ''' These arrays run in parallel: each holds 78 entries, and the code at index i belongs to the
    ''' label at index i. For example, index 16 pairs 房屋现实状态 with "0". The label 其他单位 appears at
    ''' indices 32 and 36, paired with 290 and 293, so a label alone does not pick out a single
    ''' code. A class-level Dim makes each array private to its instance.
    ''' </summary>
    Dim GAGL_DWFLVal() As String =
{"235", "236", "B00", "B01", "B02", "269", "C00", "C01",
"C02", "252", "253", "254", "255", "256", "D00", "D01", "0",
"D03", "D04", "257", "258", "259", "260", "261", "262", "263",
"264", "265", "266", "267", "268", "280", "290", "300", "291",
"292", "293", "271", "J00", "H00", "217", "218", "219", "220",
"221", "230", "231", "232", "240", "H03", "H04", "H05", "H06",
"100", "200", "210", "211", "212", "213", "214", "215",
"216", "A00", "A01", "A02", "A03", "H02", "H99", "J01", "J02",
"250", "251", "233", "234", "270", "J11", "J12", "H01"}

    '===========================================================
End Class

End Namespace
