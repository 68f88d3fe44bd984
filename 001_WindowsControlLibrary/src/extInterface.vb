' Shared contracts and small types: a generic data-access interface whose operations take either
' an IDbConnection or a String, property sets for driver, vehicle and insurance documents, status
' and command enums, a structure of IP/port pairs, and an H.264 NAL unit structure whose buffer
' carries a marshaling attribute. The interfaces only declare members, and the enums carry no
' behavior beyond their values.
Imports System.Runtime.InteropServices
Imports NetLibrary


''' <summary>
''' 泛型接口
''' </summary>
''' <typeparam name="T"></typeparam>
''' <remarks></remarks>
Public Interface InterfaceSqlCommon(Of T)
    Function GetClassFromReader(ByVal r As IDataReader) As T
    ''' <summary>
    ''' Each data operation comes twice, once taking an IDbConnection and once a String, so an
    ''' implementing class must provide both forms.
    ''' </summary>
    Function Insert(ByVal sqlCon As IDbConnection, ByVal t As T) As Integer
    Function Insert(ByVal dbStr As String, ByVal t As T) As Integer
    Function Update(ByVal sqlCon As IDbConnection, ByVal t As T) As Integer
    Function Delete(ByVal sqlCon As IDbConnection, ByVal t As T) As Integer
    Function Update(ByVal dbStr As String, ByVal t As T) As Integer
    Function Delete(ByVal dbStr As String, ByVal t As T) As Integer
    Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer
    Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As Integer
    ''' <summary>
    ''' The flag overloads differ only by an Integer or String parameter; VB picks one from the
    ''' argument's static type, so a literal 5 selects the Integer version.
    ''' </summary>
    Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of T)
    Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of T)
    Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As List(Of T)
    Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal flag As String) As List(Of T)
    Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As T
    Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As String) As T
    Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As T
    Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As T
End Interface

''' <summary>
''' 驾驶员拓展信息接口
''' </summary>
''' <remarks></remarks>
Public Interface IDriverLicense
    ''' <summary>
    ''' photos1–photos3 and photo1–photo3 are distinct members, so an implementing class supplies
    ''' six picture properties.
    ''' </summary>
    Property docNo As String '从业人员资格证编号
    Property photos1 As String
    Property photos2 As String
    Property photos3 As String
    Property driverId As Integer
    Property sn As Integer
    Property name As String
    Property addr As String
    Property cardNo As String
    Property valideDate As Date
    Property createDate As Date
    Property creator As String
    Property memo As String
    Property photo1 As String
    Property photo2 As String
    Property photo3 As String
End Interface
''' <summary>
''' 从业人员资格证
''' </summary>
''' <remarks></remarks>
Public Interface IDriverQCCard
    Property cardType As String
    Property cardDepart As String
    Property driverId As Integer
    Property sn As Integer
    Property name As String
    Property addr As String
    Property cardNo As String
    Property valideDate As Date
    Property createDate As Date
    Property creator As String
    Property memo As String
    Property photo1 As String
    Property photo2 As String
    Property photo3 As String
End Interface
''' <summary>
''' 从业资格证
''' </summary>
''' <remarks></remarks>
Public Interface IDriverRoadTransCard
    Property name As String
    Property weightSit As String
    Property size As String
    Property cardDepart As String
    Property transNo As String
    Property cardSignDate As Date
    Property cardNo As String
    ''' <summary>
    ''' Links to a vehicle through vehiclesn and carries vehicle fields, whereas IDriverQCCard links
    ''' to a driver through driverId.
    ''' </summary>
    Property vehiclesn As Integer
    Property sn As Integer
    Property vehicleNo As String
    Property vehicleType As String
    Property valideDate As Date
    Property createDate As Date
    Property creator As String
    Property memo As String
    Property photo1 As String
    Property photo2 As String
    Property photo3 As String
End Interface
''' <summary>
''' 驾驶员身份证信息
''' </summary>
''' <remarks></remarks>
Public Interface ICardId
    Property sex As EnumSex
    Property ethnicGroups As String  '民族
    Property birthday As Date       '出生日期
    Property cardId As String       '身份证
    Property driverId As Integer
    Property sn As Integer
    Property name As String
    Property addr As String
    Property valideDate As Date
    Property createDate As Date
    Property creator As String
    Property memo As String
    Property photo1 As String
    Property photo2 As String
    Property photo3 As String
End Interface
''' <summary>
''' 车辆行驶证信息
''' </summary>
''' <remarks></remarks>
Public Interface IDriverVehicleLicense
    Property lastCheckDate As Date       '车辆年审
    Property plateNo As String
    Property address As String
    Property useCharacter As String
    Property model As String
    Property vin As String
    Property engineNo As String
    Property registerDate As Date
    Property issueDate As Date
    Property photo4 As String '往来图片
    Property vehiclesn As Integer
    Property sn As Integer
    Property vehicleType As String
    Property owner As String
    Property valideDate As Date
    Property createDate As Date
    Property creator As String
    Property memo As String
    Property photo1 As String
    Property photo2 As String
    Property photo3 As String
End Interface
''' <summary>
''' 商业险 信息
''' </summary>
''' <remarks></remarks>
Public Interface IVehicleBaoXian
    Property bBaoXianRen As String
    Property bxBeginDate As Date
    Property bxEndDate As Date
    Property bBaoXianCardId As String
    Property bxCompany As String
    Property jdcBaoDan As String
    Property jqxBaoDan As String
    Property jdcPhoto As String
    Property jqxPhoto As String
    ''' <summary>
    ''' vehiclesn is the only link field here; unlike the card interfaces there is no sn, creator or
    ''' memo.
    ''' </summary>
    Property vehiclesn As Integer
    Property createDate As Date
End Interface
''' <summary>
''' 否 is 2, not 0, and 0 is 无, so a Boolean-style 0/1 value cannot be cast directly to mean no/yes.
''' </summary>
Public Enum EnumYesNoAll As Byte
    无
    是
    否
    所有
End Enum
Public Enum EnumZipType As Byte
    省
    市
    县
End Enum
Public Enum EnumXMLCommand
    Vhl
    Pos
    Grp
    Non
    pAlt
    Pho
End Enum
Public Enum EnumXMLSubCommand
    添加
    修改
    删除
    无
End Enum

''' <summary>
''' 未知 is 99, so the members after it carry explicit values; left implicit, 进出区域 would become 100
''' instead of 10. 进区域 shares 0 with 入区域.
''' </summary>
<Serializable()>
Public Enum EnumZoneState As Byte
    入区域
    出区域
    重置
    可能错误
    错误
    未知 = 99
    进出区域 = 10
    进区域 = 入区域
    停留时间到 = 11
End Enum
''' <summary>
''' 所有 is 0, so it is the default value of this type; 已报废 shares 33 with 报废.
''' </summary>
Public Enum EnumYingYunStatus As Byte
    营运 = 10
    停运 = 21
    挂失 = 22
    迁出过户 = 31
    迁出转籍 = 32
    报废 = 33
    已报废 = 报废
    歇业 = 34
    注销 = 80
    其他 = 90
    所有 = 0
End Enum


''' <summary>
''' ok and 上传成功 share 0 with 成功, which is also the default value of this type; the failure codes run
''' 1–7 by position.
''' </summary>
Public Enum EnumWsResult As Byte
    成功
    服务失败
    用户名不存在
    用户或密码错误
    服务到期
    终端号不存在
    审核未通过
    会话超时
    ' names 006_Pelnera writes
    ok = 成功
    上传成功 = 成功
End Enum

#Region "904 Vehilce Talk and Video"
Public Enum IsMoveIn
    moveIn = 0
    moveOut = 1
End Enum
''' <summary>
''' As a Structure it is copied on assignment, so changing a field of a copy leaves the original
''' unchanged.
''' </summary>
Public Structure StruGateConverterValue
    Public tmTransIP As String
    Public tmTransPort As Integer
    Public transIP As String
    Public transPort As Integer
    Public listenPort As Integer
End Structure
#End Region

''' <summary>
''' Enter and Leave share 0 and 1 with add and remove.
''' </summary>
Public Enum SortTableAction As Byte
    add = 0
    remove
    ' names 006_Pelnera writes
    Enter = add
    Leave = remove
End Enum

''' <summary>
''' forbidden_bit, nal_reference_idc and nal_unit_type hold the three fields of the one-byte H.264
''' NAL header (1, 2 and 5 bits), each in its own Byte: header &amp;H67 gives 0, 3 and 7.
''' </summary>
Public Structure NALU_t
    Public forbidden_bit As Byte
    Public nal_reference_idc As Byte
    Public nal_unit_type As Byte
    Public startcodeprefix_len As UInt32
    Public len As UInt32
    Public max_size As UInt32
    ''' <summary>
    ''' Marshals buf as a pointer to a null-terminated ANSI string, so native code reads it only up
    ''' to the first zero character.
    ''' </summary>
    <MarshalAs(UnmanagedType.LPStr)>
    Public buf As String
    Public lost_packets As UInt32
End Structure
