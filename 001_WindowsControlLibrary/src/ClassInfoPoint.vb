' Holds one record of String, Decimal, Double and DateTime fields keyed by TerminalID, and
' converts it to and from three other forms. ToString writes all 24 fields as one comma-separated
' line and FromStr reads a split array back in the same order, so the two must change together.
' ToStr builds a labelled multi-line text for display around a caller-supplied value. FromVehicle
' and ToVehicle copy the fields to and from a ClassVehicleInfo by a fixed field-to-field pairing,
' logging and reporting failure instead of throwing. The constructor gives every string property
' an empty value and both dates the current time, so the Replace calls in the output methods do
' not meet Nothing on a fresh instance.
Imports System.Globalization

Public Class ClassInfoPoint
    ''' <summary>
    ''' Sn, Lat and Lng are not assigned here and stay at 0 until FromStr or FromVehicle sets them.
    ''' </summary>
    Public Sub New()
        Me.addr = ""
        Me.collectDate = Now
        Me.collectMan = ""
        Me.contactCompany = ""
        Me.contactMan = ""
        Me.CreateDate = Now
        Me.jingBianHao = ""
        Me.jingGaiXingHao = ""
        Me.jingLeiBie = ""
        Me.memoInfo = ""
        Me.phone = ""
        Me.TerminalID = ""
        ' This goes through collectDateStr's setter, which overwrites the collectDate assigned
        ' above with Now converted to text and parsed back.
        Me.collectDateStr = Now
        Me.alertPhone = ""
        Me.baoJingShen = 0
        Me.chuanGanQiShen = 0
        Me.guanWangNo = ""
        Me.jingKouDiMianGaoCheng = 0
        Me.jingKouGuanDiGaoCheng = 0
        Me.jingShen = 0
        Me.nextJings = ""
        Me.extInfo = ""
    End Sub
    Private _nextJings As String
    Public Property nextJings As String
        Get
            Return Me._nextJings
        End Get
        Set(ByVal value As String)
            ' Any ASCII comma becomes a full-width comma on the way in, because ToString writes
            ' nextJings unescaped into its comma-separated line; "A,B" is stored as "A，B" and
            ' stays one field when the line is split on commas. Assigning Nothing throws, since
            ' Replace is called on the value.
            Me._nextJings = value.Replace(",", "，")
        End Set
    End Property
    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, and every field is a String or a value type, so
    ''' setting a property on the copy does not change the original. The Object result is converted
    ''' to ClassInfoPoint implicitly.
    ''' </summary>
    Public Function Clone() As ClassInfoPoint
        Return MemberwiseClone()
    End Function

    Private _extInfo As String
    Public Property extInfo As String
        Get
            Return Me._extInfo
        End Get
        Set(ByVal value As String)
            Me._extInfo = value
        End Set
    End Property

    Dim _jingBianHao As String
    Public Property jingBianHao As String
        Get
            Return Me._jingBianHao
        End Get
        Set(ByVal value As String)
            Me._jingBianHao = value
        End Set
    End Property

    Dim _jingLeiBie As String
    Public Property jingLeiBie As String
        Get
            Return Me._jingLeiBie
        End Get
        Set(ByVal value As String)
            Me._jingLeiBie = value
        End Set
    End Property

    Dim _jingGaiXingHao As String
    Public Property jingGaiXingHao As String
        Get
            Return Me._jingGaiXingHao
        End Get
        Set(ByVal value As String)
            Me._jingGaiXingHao = value
        End Set
    End Property

    Private _Addr As String
    Public Property addr As String
        Get
            Return Me._Addr
        End Get
        Set(ByVal value As String)
            Me._Addr = value
        End Set
    End Property

    Dim _GuanWangNo As String
    Public Property guanWangNo As String
        Get
            Return Me._GuanWangNo
        End Get
        Set(ByVal value As String)
            Me._GuanWangNo = value
        End Set
    End Property

    Dim _JingShen As Decimal
    Public Property jingShen As Decimal
        Get
            Return Me._JingShen
        End Get
        Set(ByVal value As Decimal)
            Me._JingShen = value
        End Set
    End Property

    Dim _BaoJingShen As Decimal
    Public Property baoJingShen As Decimal
        Get
            Return Me._BaoJingShen
        End Get
        Set(ByVal value As Decimal)
            Me._BaoJingShen = value
        End Set
    End Property

    Dim _JingKouDiMianGaoCheng As Decimal
    Public Property jingKouDiMianGaoCheng As Decimal
        Get
            Return Me._JingKouDiMianGaoCheng
        End Get
        Set(ByVal value As Decimal)
            Me._JingKouDiMianGaoCheng = value
        End Set
    End Property

    Dim _JingKouGuanDiGaoCheng As Decimal
    Public Property jingKouGuanDiGaoCheng As Decimal
        Get
            Return Me._JingKouGuanDiGaoCheng
        End Get
        Set(ByVal value As Decimal)
            Me._JingKouGuanDiGaoCheng = value
        End Set
    End Property

    Dim _ChuanGanQiShen As Decimal
    Public Property chuanGanQiShen As Decimal
        Get
            Return Me._ChuanGanQiShen
        End Get
        Set(ByVal value As Decimal)
            Me._ChuanGanQiShen = value
        End Set
    End Property

    Dim _ContactCompany As String
    Public Property contactCompany As String
        Get
            Return Me._ContactCompany
        End Get
        Set(ByVal value As String)
            Me._ContactCompany = value
        End Set
    End Property

    Dim _ContactMan As String
    Public Property contactMan As String
        Get
            Return Me._ContactMan
        End Get
        Set(ByVal value As String)
            Me._ContactMan = value
        End Set
    End Property

    Dim _alertPhone As String
    Public Property alertPhone As String
        Get
            Return Me._alertPhone
        End Get
        Set(ByVal value As String)
            Me._alertPhone = value
        End Set
    End Property

    Dim _Phone As String
    Public Property phone As String
        Get
            Return Me._Phone
        End Get
        Set(ByVal value As String)
            Me._Phone = value
        End Set
    End Property

    Dim _collectMan As String
    Public Property collectMan As String
        Get
            Return Me._collectMan
        End Get
        Set(ByVal value As String)
            Me._collectMan = value
        End Set
    End Property

    Dim _collectDate As DateTime
    Public Property collectDate As DateTime
        Get

            Return Me._collectDate
        End Get
        Set(ByVal value As DateTime)
            Me._collectDate = value
        End Set
    End Property

    ''' <summary>
    ''' Typed as DateTime despite its name, it reads collectDate directly. The setter turns the
    ''' value into text and parses it back, and VB passes the collectDate property ByRef, so the
    ''' parsed result is written through collectDate's setter.
    ''' </summary>
    Public Property collectDateStr As DateTime
        Get
            Return Me.collectDate
        End Get
        Set(ByVal value As DateTime)
            DateTime.TryParse(value, Me.collectDate)
        End Set
    End Property

    Dim _memoInfo As String
    Public Property memoInfo As String
        Get
            Return Me._memoInfo
        End Get
        Set(ByVal value As String)
            Me._memoInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as Nothing, which for DateTime is DateTime.MinValue, until the constructor assigns
    ''' Now.
    ''' </summary>
    Dim _CreateDate As DateTime = Nothing
    Public Property CreateDate As DateTime
        Get
            Return Me._CreateDate
        End Get
        Set(ByVal value As DateTime)
            Me._CreateDate = value
        End Set
    End Property

    Dim _sn As Integer
    Public Property Sn As Integer
        Get
            Return Me._sn
        End Get
        Set(ByVal value As Integer)
            Me._sn = value
        End Set
    End Property

    Dim _TerminalID As String
    Public Property TerminalID As String
        Get
            Return Me._TerminalID
        End Get
        Set(ByVal value As String)
            Me._TerminalID = value
        End Set
    End Property
    ''' <summary>
    ''' Lat and Lng are Double, not Decimal. ToString writes them with the invariant culture, so
    ''' FromStr's invariant parse reads them back regardless of the machine's locale.
    ''' </summary>
    Dim _lat As Double
    Public Property Lat As Double
        Get
            Return _lat
        End Get
        Set(ByVal value As Double)
            _lat = value
        End Set
    End Property
    Dim _lng As Double
    Public Property Lng As Double
        Get
            Return _lng
        End Get
        Set(ByVal value As Double)
            _lng = value
        End Set
    End Property

    ''' <summary>
    ''' Builds six CRLF-separated display lines with Chinese labels. Altitude is the only value not
    ''' taken from the record and is shown with two decimals in the current culture, so 123.456
    ''' appears as 123.46. addr, contactCompany and contactMan get full-width commas and semicolons
    ''' as in ToString, while the codes and phone numbers are inserted as they are.
    ''' </summary>
    Public Function ToStr(ByVal altitude As Decimal) As String
        Return $"终端号：{TerminalID},当前水位(cm)：{altitude.ToString("f2") & vbCrLf}地井号：{jingBianHao},地井类别：{jingLeiBie},井盖型号：{jingGaiXingHao & vbCrLf}位置描述：{addr.Replace(",", "，").Replace(";", "；") & vbCrLf}管网编号：{guanWangNo},负责单位：{contactCompany.Replace(",", "，").Replace(";", "；") & vbCrLf}联系人：{contactMan.Replace(",", "，").Replace(";", "；")},联系电话：{phone & vbCrLf}报警电话：{alertPhone},下一井号：{nextJings}"
    End Function
    ''' <summary>
    ''' Writes exactly 24 comma-separated fields in the order FromStr reads them. Numbers use the
    ''' invariant culture, so decimals always use a dot, while CreateDate and collectDate use the
    ''' current culture's default date text, which FromStr's implicit conversion reads back on the
    ''' same culture. addr, contactCompany, contactMan, collectMan and memoInfo have ASCII commas
    ''' and semicolons replaced with full-width ones. The remaining strings are written as they are,
    ''' so a round trip through FromStr needs them to hold no comma.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return $"{TerminalID},{Lng.ToString(CultureInfo.InvariantCulture)},{Lat.ToString(CultureInfo.InvariantCulture)},{Sn},{CreateDate},{jingBianHao},{jingLeiBie},{jingGaiXingHao},{addr.Replace(",", "，").Replace(";", "；")},{guanWangNo},{jingShen.ToString(CultureInfo.InvariantCulture)},{baoJingShen.ToString(CultureInfo.InvariantCulture)},{jingKouDiMianGaoCheng.ToString(CultureInfo.InvariantCulture)},{jingKouGuanDiGaoCheng.ToString(CultureInfo.InvariantCulture)},{chuanGanQiShen.ToString(CultureInfo.InvariantCulture)},{contactCompany.Replace(",", "，").Replace(";", "；")},{contactMan.Replace(",", "，").Replace(";", "；")},{phone},{collectMan.Replace(",", "，").Replace(";", "；")},{collectDate},{memoInfo.Replace(",", "，").Replace(";", "；")},{alertPhone},{nextJings},{extInfo}"
    End Function
    ''' <summary>
    ''' Reads the array in the field order ToString writes, stepping curIndex once per field, and
    ''' ignores any entries after the 24th. Properties are assigned as it goes, so a bad number or
    ''' date throws midway and leaves the earlier properties already changed. A Nothing array throws
    ''' on Length.
    ''' </summary>
    Public Function FromStr(ByVal recStr As String()) As Boolean
        Dim curIndex As Integer = 0
        ' With fewer than 24 fields it returns False before any property is changed.
        If recStr.Length < 24 Then
            Return False
        End If
        Me.TerminalID = recStr(curIndex)
        curIndex = curIndex + 1
        ' The invariant parse matches ToString's invariant output, so "116.4" gives the same value
        ' on any locale.
        Me.Lng = Double.Parse(recStr(curIndex), CultureInfo.InvariantCulture)
        curIndex = curIndex + 1
        Me.Lat = Double.Parse(recStr(curIndex), CultureInfo.InvariantCulture)

        curIndex = curIndex + 1
        ' Sn here, and CreateDate and collectDate below, rely on VB's implicit conversion from
        ' String, which throws InvalidCastException on text that is not a number or a date.
        Me.Sn = recStr(curIndex)
        curIndex = curIndex + 1
        Me.CreateDate = recStr(curIndex)
        curIndex = curIndex + 1
        Me.jingBianHao = recStr(curIndex)
        curIndex = curIndex + 1
        Me.jingLeiBie = recStr(curIndex)
        curIndex = curIndex + 1
        Me.jingGaiXingHao = recStr(curIndex)
        curIndex = curIndex + 1
        Me.addr = recStr(curIndex)
        curIndex = curIndex + 1
        Me.guanWangNo = recStr(curIndex)
        curIndex = curIndex + 1
        ' The five Decimal fields are parsed with the invariant culture like ToString writes them,
        ' so "1.25" reads as 1.25 even where the comma is the decimal separator.
        Me.jingShen = Decimal.Parse(recStr(curIndex), CultureInfo.InvariantCulture)
        curIndex = curIndex + 1
        Me.baoJingShen = Decimal.Parse(recStr(curIndex), CultureInfo.InvariantCulture)
        curIndex = curIndex + 1
        Me.jingKouDiMianGaoCheng = Decimal.Parse(recStr(curIndex), CultureInfo.InvariantCulture)
        curIndex = curIndex + 1
        Me.jingKouGuanDiGaoCheng = Decimal.Parse(recStr(curIndex), CultureInfo.InvariantCulture)
        curIndex = curIndex + 1
        Me.chuanGanQiShen = Decimal.Parse(recStr(curIndex), CultureInfo.InvariantCulture)
        curIndex = curIndex + 1
        Me.contactCompany = recStr(curIndex)
        curIndex = curIndex + 1
        Me.contactMan = recStr(curIndex)
        curIndex = curIndex + 1
        Me.phone = recStr(curIndex)
        curIndex = curIndex + 1
        Me.collectMan = recStr(curIndex)
        curIndex = curIndex + 1
        Me.collectDate = recStr(curIndex)
        curIndex = curIndex + 1
        Me.memoInfo = recStr(curIndex)
        curIndex = curIndex + 1
        Me.alertPhone = recStr(curIndex)
        curIndex = curIndex + 1
        ' Goes through nextJings's setter, so any ASCII comma in the text becomes full-width.
        Me.nextJings = recStr(curIndex)
        curIndex = curIndex + 1
        Me.extInfo = recStr(curIndex)
        Return True
    End Function

    ''' <summary>
    ''' Copies a ClassVehicleInfo into this record using the reverse of ToVehicle's field pairing,
    ''' with RegisterTime filling both CreateDate and collectDate. Five numeric fields come from
    ''' text through ConvertStringToDouble, and jingShen and the three other Decimal targets receive
    ''' that result by implicit conversion. Any exception, including from a Nothing vi, is logged as
    ''' Critical and yields False, but properties assigned before the failure keep their new values.
    ''' </summary>
    Public Function FromVehicle(ByVal vi As ClassVehicleInfo) As Boolean
        Try
            Me.addr = vi.OwnerAddress
            Me.alertPhone = vi.FaDongJiHao
            Me.baoJingShen = vi.emptyCostOil
            Me.chuanGanQiShen = vi.fullCostOil
            Me.collectDate = vi.RegisterTime
            Me.collectMan = vi.Owner
            Me.contactCompany = vi.GongSi '通常有附加井的就没有这个信息了，没有也无所谓
            Me.contactMan = vi.OwnerId
            Me.CreateDate = vi.RegisterTime
            Me.guanWangNo = vi.qiTa
            Me.jingBianHao = vi.VehicleNO
            Me.jingGaiXingHao = vi.Yzbm
            Me.jingKouDiMianGaoCheng = NetLibrary.ModulePacket.ConvertStringToDouble(vi.CheJiaoHao)
            Me.jingKouGuanDiGaoCheng = NetLibrary.ModulePacket.ConvertStringToDouble(vi.OwnerMobileTelephone)
            Me.jingLeiBie = vi.Email
            Me.jingShen = NetLibrary.ModulePacket.ConvertStringToDouble(vi.FirstUserName)
            Me.Lat = NetLibrary.ModulePacket.ConvertStringToDouble(vi.FirstUserPhone)
            Me.Lng = NetLibrary.ModulePacket.ConvertStringToDouble(vi.SecondUserName)
            Me.memoInfo = vi.MemoInfo
            Me.phone = vi.SecondUserPhone
            Me.Sn = vi.vehiclesn
            Me.TerminalID = vi.TerminalID
            Me.nextJings = vi.qiTa2
            Me.extInfo = vi.tag
            Return True
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassInfoPoint_ FromVehicle")
        End Try
        Return False

    End Function
    ''' <summary>
    ''' Builds a new ClassVehicleInfo with FromVehicle's pairing reversed. collectDate has no target
    ''' here, so after ToVehicle and then FromVehicle it is replaced by CreateDate. Numeric values
    ''' are assigned to the vehicle fields by implicit conversion. On an exception it logs at
    ''' Critical level and returns Nothing, so callers must check the result before use.
    ''' </summary>
    Public Function ToVehicle() As ClassVehicleInfo
        Try
            Dim vi As New ClassVehicleInfo
            vi.OwnerAddress = Me.addr
            vi.FaDongJiHao = Me.alertPhone
            vi.emptyCostOil = Me.baoJingShen
            vi.fullCostOil = Me.chuanGanQiShen
            vi.Owner = Me.collectMan '通常有附加井的就没有这个信息了，没有也无所谓
            vi.GongSi = Me.contactCompany
            vi.OwnerId = Me.contactMan
            vi.RegisterTime = Me.CreateDate
            vi.qiTa = Me.guanWangNo
            vi.Yzbm = Me.jingGaiXingHao
            vi.CheJiaoHao = Me.jingKouDiMianGaoCheng
            vi.OwnerMobileTelephone = Me.jingKouGuanDiGaoCheng
            vi.Email = Me.jingLeiBie
            vi.FirstUserName = Me.jingShen
            vi.FirstUserPhone = Me.Lat
            vi.SecondUserName = Me.Lng
            vi.MemoInfo = Me.memoInfo
            vi.SecondUserPhone = Me.phone
            vi.vehiclesn = Me.Sn
            vi.TerminalID = Me.TerminalID
            vi.VehicleNO = Me.jingBianHao
            vi.qiTa2 = Me.nextJings
            vi.tag = Me.extInfo
            Return vi
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassInfoPoint_ ToVehicle")
        End Try
        Return Nothing
    End Function
End Class
