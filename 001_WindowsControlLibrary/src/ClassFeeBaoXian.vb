''' <summary>
''' Holds one fee record tied to a vehicle: nine Decimal fee amounts, a record date, several text
''' fields and integer identifiers, each stored in a private backing field. Two properties are
''' computed instead of stored: totalFee sums the nine fees on every read and dateStr formats
''' bxDate, so their setters keep values the getters never return. IsBaoXianValide compares bxDate
''' plus one year with the current clock. The constructor assigns zero, empty text, -1 or Now to
''' every property, so a fresh instance has a total of 0 and reports valid.
''' </summary>
Public Class ClassFeeBaoXian
	Public Sub New()
		' Every fee starts at zero, so totalFee reads 0 until amounts are assigned; bxDate and
		' createDate both take Now, so a new object passes IsBaoXianValide straight away.
		bjmpxFee = 0
		bxCompany = ""
		bxDate = Now
		bxPhoto = ""
		csxFee = 0
		dqxFee = 0
		dszxFee = 0
		hwzrxFee = 0
		jqxFee = 0
		memo = ""
		otherFee = 0
		sybxFee = 0
		zrxFee = 0
		bxno = ""
		createDate = Now
		createMan = -1
		' The identifiers start at -1 rather than the Integer default of 0.
		sn = -1
		vehiclesn = -1
		vehicleNo = ""
	End Sub
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private dateStrValue As String
	Public Property dateStr As String
		Get
			' Built from bxDate, not from dateStrValue; the custom format pads month and day to
			' two digits and puts 年, 月 and 日 after the year, month and day.
			Return Me.bxDate.ToString("yyyy年MM月dd日")
		End Get
		Set(ByVal value As String)
			' The assigned text only lands in dateStrValue, which nothing in this class reads, so
			' setting dateStr does not change what the getter returns.
			Me.dateStrValue = value
		End Set
	End Property
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private totalFeeValue As Decimal
	Public Property totalFee As Decimal
		Get
			' Recomputed on each read from the nine fee properties, with exact Decimal addition;
			' for example jqxFee 950 and sybxFee 2000 with the rest at 0 gives 2950.
			Return Me.bjmpxFee + Me.csxFee + Me.dqxFee + Me.dszxFee + Me.hwzrxFee + Me.jqxFee + Me.otherFee + Me.sybxFee + Me.zrxFee
		End Get
		Set(ByVal value As Decimal)
			' The value is kept in totalFeeValue, but the getter ignores that field, so assigning
			' totalFee has no visible effect.
			Me.totalFeeValue = value
		End Set
	End Property
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private vehicleNOValue As String
	Public Property vehicleNo As String
		Get
			Return Me.vehicleNOValue
		End Get
		Set(ByVal value As String)
			Me.vehicleNOValue = value
		End Set
	End Property
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private snValue As Integer
	Public Property sn As Integer
		Get
			Return Me.snValue
		End Get
		Set(ByVal value As Integer)
			Me.snValue = value
		End Set
	End Property
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private vehiclesnValue As Integer
	''' <summary>
	''' 对应于ownedVehicle表的sn
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property vehiclesn As Integer
		Get
			Return Me.vehiclesnValue
		End Get
		Set(ByVal value As Integer)
			Me.vehiclesnValue = value
		End Set
	End Property
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private bxDateValue As Date
	Public Property bxDate As Date
		Get
			Return Me.bxDateValue
		End Get
		Set(ByVal value As Date)
			Me.bxDateValue = value
		End Set
	End Property

	Public Function IsBaoXianValide() As Boolean
		' DateAdd adds one calendar year, and the comparison is strict. If bxDate lies 10 months
		' back, the one-year mark is 2 months ahead and the result is True. If it lies 13 months
		' back, the result is False. Any bxDate in the future also gives True.
		If DateAdd(DateInterval.Year, 1, Me.bxDate) > Now Then
			Return True
		Else
			Return False
		End If
	End Function
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private bxCompanyValue As String
	Public Property bxCompany As String
		Get
			Return Me.bxCompanyValue
		End Get
		Set(ByVal value As String)
			Me.bxCompanyValue = value
		End Set
	End Property
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private jqxFeeValue As Decimal
	''' <summary>
	''' jqxFee is one of the nine amounts summed by totalFee; no setter here checks the range, so a
	''' negative amount lowers the total.
	''' </summary>
	Public Property jqxFee As Decimal
		Get
			Return Me.jqxFeeValue
		End Get
		Set(ByVal value As Decimal)
			Me.jqxFeeValue = value
		End Set
	End Property
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private sybxFeeValue As Decimal
	Public Property sybxFee As Decimal
		Get
			Return Me.sybxFeeValue
		End Get
		Set(ByVal value As Decimal)
			Me.sybxFeeValue = value
		End Set
	End Property
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private dszxFeeValue As Decimal
	Public Property dszxFee As Decimal
		Get
			Return Me.dszxFeeValue
		End Get
		Set(ByVal value As Decimal)
			Me.dszxFeeValue = value
		End Set
	End Property
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private csxFeeValue As Decimal
	Public Property csxFee As Decimal
		Get
			Return Me.csxFeeValue
		End Get
		Set(ByVal value As Decimal)
			Me.csxFeeValue = value
		End Set
	End Property
	''' <summary>
	''' dqxFee through otherFee follow the same plain backing-field pattern, and each one is
	''' included in totalFee.
	''' </summary>
	Private dqxFeeValue As Decimal
	Public Property dqxFee As Decimal
		Get
			Return Me.dqxFeeValue
		End Get
		Set(ByVal value As Decimal)
			Me.dqxFeeValue = value
		End Set
	End Property
	Private zrxFeeValue As Decimal
	Public Property zrxFee As Decimal
		Get
			Return Me.zrxFeeValue
		End Get
		Set(ByVal value As Decimal)
			Me.zrxFeeValue = value
		End Set
	End Property
	Private hwzrxFeeValue As Decimal
	Public Property hwzrxFee As Decimal
		Get
			Return Me.hwzrxFeeValue
		End Get
		Set(ByVal value As Decimal)
			Me.hwzrxFeeValue = value
		End Set
	End Property
	Private bjmpxFeeValue As Decimal
	Public Property bjmpxFee As Decimal
		Get
			Return Me.bjmpxFeeValue
		End Get
		Set(ByVal value As Decimal)
			Me.bjmpxFeeValue = value
		End Set
	End Property
	Private otherFeeValue As Decimal
	Public Property otherFee As Decimal
		Get
			Return Me.otherFeeValue
		End Get
		Set(ByVal value As Decimal)
			Me.otherFeeValue = value
		End Set
	End Property
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private bxPhotoValue As String
	''' <summary>
	''' Stored as plain text; nothing in this class checks or loads it.
	''' </summary>
	Public Property bxPhoto As String
		Get
			Return Me.bxPhotoValue
		End Get
		Set(ByVal value As String)
			Me.bxPhotoValue = value
		End Set
	End Property
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private bxnoValue As String
	Public Property bxno As String
		Get
			Return Me.bxnoValue
		End Get
		Set(ByVal value As String)
			Me.bxnoValue = value
		End Set
	End Property
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private memoValue As String
	Public Property memo As String
		Get
			Return Me.memoValue
		End Get
		Set(ByVal value As String)
			Me.memoValue = value
		End Set
	End Property
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private createManValue As Integer
	''' <summary>
	''' The constructor sets this to -1; it is an Integer like sn and vehiclesn.
	''' </summary>
	Public Property createMan As Integer
		Get
			Return Me.createManValue
		End Get
		Set(ByVal value As Integer)
			Me.createManValue = value
		End Set
	End Property
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private createDateValue As Date
	Public Property createDate As Date
		Get
			Return Me.createDateValue
		End Get
		Set(ByVal value As Date)
			Me.createDateValue = value
		End Set
	End Property
End Class
