' Holds a driver record, and ClassDriverVehicle links a driver ID to a vehicle serial number.
' ClassDriver keeps each value in a private backing field behind a plain property. FromTxtLine
' fills the record from one comma-separated line and ToString writes a matching line back out, so
' the column positions in the two methods must stay in step. Numeric identifiers default to -1,
' and several phone and card fields default to "0", until a line or a caller sets them.
Imports CommonDll

''' <summary>
''' company, the review fields and IsSelected are set only by callers: neither FromTxtLine nor
''' ToString reads or writes them.
''' </summary>
Public Class ClassDriver


    Private companyValue As String = ""
    Public Property company() As String
        Get
            Return companyValue
        End Get
        Set(ByVal value As String)
            companyValue = value
        End Set
    End Property


    ''' <summary>
    ''' reviewDate defaults to the moment the object is created.
    ''' </summary>
    Private reviewDateValue As Date = Now()
    Public Property reviewDate() As Date
        Get
            Return reviewDateValue
        End Get
        Set(ByVal value As Date)
            reviewDateValue = value
        End Set
    End Property


    Private reviewPersonValue As String = ""
    Public Property reviewPerson() As String
        Get
            Return reviewPersonValue
        End Get
        Set(ByVal value As String)
            reviewPersonValue = value
        End Set
    End Property


    Private reviewSuggestionValue As String = ""
    Public Property reviewSuggestion() As String
        Get
            Return reviewSuggestionValue
        End Get
        Set(ByVal value As String)
            reviewSuggestionValue = value
        End Set
    End Property

    ''' <summary>
    ''' 审核状态
    ''' </summary>
    ''' <remarks></remarks>
    Private reviewStatusValue As EnumReviewStatus
    Public Property reviewStatus() As EnumReviewStatus
        Get
            Return reviewStatusValue
        End Get
        Set(ByVal value As EnumReviewStatus)
            reviewStatusValue = value
        End Set
    End Property

    Private IsSelectedValue As Boolean
    Public Property IsSelected() As Boolean
        Get
            Return IsSelectedValue
        End Get
        Set(ByVal value As Boolean)
            IsSelectedValue = value
        End Set
    End Property


    ''' <summary>
    ''' Reads columns by position: 0 name, 1 address, 2 mobile, 3 phone, 4 IC card, 5 skipped, 6 ID
    ''' card number, 7 other, 8 skipped, 9 end date, 10 vehicle number. Columns after index 10 are
    ''' ignored. A value containing a comma shifts every later column, because each comma starts a
    ''' new one.
    ''' </summary>
    Public Function FromTxtLine(ByVal vs As String) As Boolean
        Dim array = vs.Split(Convert.ToChar(","))

        ' A line with fewer than 11 columns returns False before any property changes, so a
        ' 10-column line leaves the object as it was.
        If array.Length < 11 Then Return False

        Try
            Dim i As Integer = 0
            DriverName = array(i) : i = i + 1
            DriverAddress = array(i) : i = i + 1
            DriverMobileTelephone = array(i) : i = i + 1
            DriverPhone = array(i) : i = i + 1
            DriverICCard = array(i) : i = i + 1
            i = i + 1
            DriverCardId = array(i) : i = i + 1
            Other = array(i) : i = i + 1
            i = i + 1
            ' CType parses the text using the current culture. If parsing fails, the exception is
            ' logged as Critical and False is returned, but name, address, phones, card numbers
            ' and Other from this line are already assigned.
            endDate = CType(array(i), Date) : i = i + 1
            VehicleNo = array(i) : i = i + 1
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDriver_FromTxtLine")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' The text line FromTxtLine reads, with DriverZhengShu and CenterSN in the two columns it skips,
    ''' then DriverID and Vehiclesn, which it ignores. FormDriverManager sends it to the center.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Join(",", DriverName, DriverAddress, DriverMobileTelephone, DriverPhone, DriverICCard, DriverZhengShu, DriverCardId, Other, CenterSN, endDate, VehicleNo, DriverID, Vehiclesn)
    End Function


    Private zhengShuOrgValue As String = ""
    Public Property zhengShuOrg() As String
        Get
            Return zhengShuOrgValue
        End Get
        Set(ByVal value As String)
            zhengShuOrgValue = value
        End Set
    End Property


    ''' <summary>
    ''' New Date() is the minimum Date value. The constructor then replaces it with the current
    ''' time.
    ''' </summary>
    Private endDateValue As New Date()
    Public Property endDate() As Date
        Get
            Return endDateValue
        End Get
        Set(ByVal value As Date)
            endDateValue = value
        End Set
    End Property

    Private CenterSNValue As Int32
    Public Property CenterSN() As Int32
        Get
            Return CenterSNValue
        End Get
        Set(ByVal value As Int32)
            CenterSNValue = value
        End Set
    End Property

    Private DriverIDValue As Int32
    Public Property DriverID() As Int32
        Get
            Return DriverIDValue
        End Get
        Set(ByVal value As Int32)
            DriverIDValue = value
        End Set
    End Property

    Private DriverNameValue As String = ""
    Public Property DriverName() As String
        Get
            Return DriverNameValue
        End Get
        Set(ByVal value As String)
            DriverNameValue = value
        End Set
    End Property

    Private DriverAddressValue As String = ""
    Public Property DriverAddress() As String
        Get
            Return DriverAddressValue
        End Get
        Set(ByVal value As String)
            DriverAddressValue = value
        End Set
    End Property

    Private DriverMobileTelephoneValue As String = ""
    Public Property DriverMobileTelephone() As String
        Get
            Return DriverMobileTelephoneValue
        End Get
        Set(ByVal value As String)
            DriverMobileTelephoneValue = value
        End Set
    End Property

    Private DriverPhoneValue As String = ""
    Public Property DriverPhone() As String
        Get
            Return DriverPhoneValue
        End Get
        Set(ByVal value As String)
            DriverPhoneValue = value
        End Set
    End Property

    Private DriverICCardValue As String = ""
    Public Property DriverICCard() As String
        Get
            Return DriverICCardValue
        End Get
        Set(ByVal value As String)
            DriverICCardValue = value
        End Set
    End Property

    Private DriverZhengShuValue As String = ""
    Public Property DriverZhengShu() As String
        Get
            Return DriverZhengShuValue
        End Get
        Set(ByVal value As String)
            DriverZhengShuValue = value
        End Set
    End Property

    Private otherValue As String = ""
    Public Property Other() As String
        Get
            Return otherValue
        End Get
        Set(ByVal value As String)
            otherValue = value
        End Set
    End Property

    Private driverCardIdValue As String = ""
    Public Property DriverCardId() As String
        Get
            Return driverCardIdValue
        End Get
        Set(ByVal value As String)
            driverCardIdValue = value
        End Set
    End Property

    ''' <summary>
    ''' TerminalID is neither read by FromTxtLine nor written by ToString.
    ''' </summary>
    Private terminalIdValue As String = ""
    Public Property TerminalID() As String
        Get
            Return terminalIdValue
        End Get
        Set(ByVal value As String)
            terminalIdValue = value
        End Set
    End Property

    Private vehicleSnValue As Integer
    Public Property Vehiclesn() As Integer
        Get
            Return vehicleSnValue
        End Get
        Set(ByVal value As Integer)
            vehicleSnValue = value
        End Set
    End Property

    Private vehicleNoValue As String = ""
    Public Property VehicleNo() As String
        Get
            Return vehicleNoValue
        End Get
        Set(ByVal value As String)
            vehicleNoValue = value
        End Set
    End Property

    ''' <summary>
    ''' Sets CenterSN, DriverID and Vehiclesn to -1, and DriverICCard, DriverMobileTelephone,
    ''' DriverPhone and DriverZhengShu to "0". endDate becomes the creation time, and reviewStatus
    ''' and IsSelected keep their type defaults.
    ''' </summary>
    Public Sub New()
        CenterSN = -1
        DriverID = -1
        DriverAddress = ""
        DriverICCard = "0"
        DriverMobileTelephone = "0"
        DriverName = ""
        DriverPhone = "0"
        DriverZhengShu = "0"
        Other = ""
        DriverCardId = String.Empty
        endDate = Now()
        zhengShuOrg = ""
        TerminalID = ""
        Vehiclesn = -1
        VehicleNo = String.Empty
    End Sub


    ''' <summary>
    ''' Gives a Chinese-labelled summary of four fields: name, ID card number, qualification
    ''' certificate number and issuing organisation. Empty values show as blank after their labels.
    ''' </summary>
    Public Function ToStringCn() As String
        Return String.Format("驾驶员姓名:{0} 身份证编码:{1} 从业资格证编码:{2} 发证机构:{3}", DriverName, DriverCardId, DriverZhengShu, zhengShuOrg)
    End Function

End Class


''' <summary>
''' Pairs DriverID with vehiclesn under the record's own sn, with OprState holding an
''' EnumDatabaseOprState value. All four members are plain properties with no checks, and the
''' integers default to 0.
''' </summary>
Public Class ClassDriverVehicle


    Private oprStateValue As EnumDatabaseOprState
    Public Property OprState() As EnumDatabaseOprState
        Get
            Return oprStateValue
        End Get
        Set(ByVal value As EnumDatabaseOprState)
            oprStateValue = value
        End Set
    End Property

    Private vehiclesnValue As Integer
    Public Property vehiclesn() As Integer
        Get
            Return vehiclesnValue
        End Get
        Set(ByVal value As Integer)
            vehiclesnValue = value
        End Set
    End Property


    Private driverIDValue As Integer
    Public Property DriverID() As Int32
        Get
            Return driverIDValue
        End Get
        Set(ByVal value As Int32)
            driverIDValue = value
        End Set
    End Property

    Private snValue As Integer
    Public Property sn() As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property


End Class
