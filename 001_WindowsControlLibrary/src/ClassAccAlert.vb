' Holds one terminal's alert settings (the accOff/accOn flags, an enabled flag, a date range and a
' set of time windows) and decides whether a received message should raise an alert. The DenyTime
' setter parses a "/"-separated list of "start-end" windows into private ClassDenyTime objects.
' CheckIsNeedAlert combines the enabled flag, the StartDate–endDate range and those windows.
' Settings travel as comma-joined text in three shapes: ToCmdString/FromCmdStr and
' ToWebCmdString/FromWebCmdStr carry six fields, and ToString/FromStr carry eleven fields
' including keys. Each From method reads a caller-split string array from a given index, and on
' any conversion error it logs and returns False.
Imports CommonDll.ClassMyLog

''' <summary>
''' 终端设备自动报警
''' </summary>
<System.Serializable> _
Public Class ClassAccAlert
    Private terminalIDValue As String
    Private accOffAlertValue As Boolean
    Private accOnAlertValue As Boolean
    Private centersnValue As Integer
    ''' <summary>
    ''' CDate(Nothing) yields Date's default value (1 January 0001); the constructor overwrites
    ''' these dates with Now anyway.
    ''' </summary>
    Private createDateValue As Date = CDate(Nothing)
    Private isEnabledValue As Boolean
    Private denyTimeValue As String
    ''' <summary>
    ''' Parsed form of denyTimeValue, rebuilt only by the DenyTime setter, so the list always
    ''' reflects the last string assigned.
    ''' </summary>
    Private denyTimeList As New List(Of ClassDenyTime)

    Private endDateValue As Date = CDate(Nothing)
    Private startDateValue As Date = CDate(Nothing)
    Private alertDateValue As Date = CDate(Nothing)
    Private vehiclesnValue As Integer
    Private snValue As Integer

    ''' <summary>
    ''' endDate is set from Now before StartDate, so StartDate is never earlier than endDate and
    ''' IsInDate is false for every date until both are changed. The empty DenyTime leaves no
    ''' windows, so CheckIsNeedAlert returns False by default.
    ''' </summary>
    Public Sub New()
        AlertDate = Now()
        createDate = Now()
        endDate = Now()
        StartDate = Now()

        accOffAlert = False
        accOnAlert = False
        DenyTime = ""
        isEnabled = False
        centersn = -1
    End Sub

    Public Property Terminalid() As String
        Get
            Return terminalIDValue
        End Get
        Set(ByVal value As String)
            terminalIDValue = value
        End Set
    End Property

    Public Property accOffAlert() As Boolean
        Get
            Return accOffAlertValue
        End Get
        Set(ByVal value As Boolean)
            accOffAlertValue = value
        End Set
    End Property

    Public Property accOnAlert() As Boolean
        Get
            Return accOnAlertValue
        End Get
        Set(ByVal value As Boolean)
            accOnAlertValue = value
        End Set
    End Property

    Public Property centersn() As Integer
        Get
            Return centersnValue
        End Get
        Set(ByVal value As Integer)
            centersnValue = value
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

    Public Property isEnabled() As Boolean
        Get
            Return isEnabledValue
        End Get
        Set(ByVal value As Boolean)
            isEnabledValue = value
        End Set
    End Property

    Public Property DenyTime() As String
        Get
            Return denyTimeValue
        End Get
        Set(ByVal value As String)
            ' Example: "08:00-12:00/22:00-06:00" gives two windows. Empty segments from doubled or
            ' trailing slashes are skipped, and segments that ClassDenyTime.FromStr rejects are
            ' dropped without error. The raw text is kept as given even when parts are dropped,
            ' and value must not be Nothing because Split is called on it.
            denyTimeValue = value
            ' Clearing first makes a new value replace the previous windows rather than add to
            ' them.
            denyTimeList.Clear()
            Dim a() As String = value.Split("/")
            For Each v As String In a
                If v.Length > 0 Then
                    Dim mydenyTime As New ClassDenyTime
                    If mydenyTime.FromStr(v) Then

                        denyTimeList.Add(mydenyTime)
                    End If
                End If

            Next
        End Set
    End Property

    Public Property endDate() As Date
        Get
            Return endDateValue
        End Get
        Set(ByVal value As Date)
            endDateValue = value
        End Set
    End Property

    Public Property StartDate() As Date
        Get
            Return startDateValue
        End Get
        Set(ByVal value As Date)
            startDateValue = value
        End Set
    End Property

    Public Property AlertDate() As Date
        Get
            Return alertDateValue
        End Get
        Set(ByVal value As Date)
            alertDateValue = value
        End Set
    End Property

    Public Property Vehiclesn() As Integer
        Get
            Return vehiclesnValue
        End Get
        Set(ByVal value As Integer)
            vehiclesnValue = value
        End Set
    End Property

    Public Property Sn() As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property
    ''' <summary>
    ''' Returns True only when the object is enabled, the message's MyRecDate lies strictly between
    ''' StartDate and endDate, and its clock time falls in at least one DenyTime window. And (not
    ''' AndAlso) evaluates both checks even when the first fails.
    ''' </summary>
    Public Function CheckIsNeedAlert(ByVal sm As ClassSendMsg) As Boolean
        If isEnabled = True Then
            If IsInDate(sm.MyRecDate) = True And IsInTime(sm.MyRecDate) = True Then
                Return True
            Else

                Return False
            End If
        Else

            Return False
        End If
    End Function
    Private oprStateValue As EnumDatabaseOprState

    Public Property OprState() As EnumDatabaseOprState
        Get
            Return oprStateValue
        End Get
        Set(ByVal value As EnumDatabaseOprState)
            oprStateValue = value
        End Set
    End Property
    Public Function IsInDate(ByVal d As Date) As Boolean
        ' Both bounds are exclusive, so a date equal to StartDate or endDate is out of range.
        Return IIf(d > StartDate And d < endDate, True, False)
    End Function
    Public Function IsInTime(ByVal recDate As Date) As Boolean
        ' Only the hour and minute of recDate are used, so seconds are ignored and the same
        ' windows apply on every day. A -1 from the conversion is treated as unreadable and gives
        ' False.
        Dim t As Double = ConvertHHmmToInt(recDate.ToString("HH:mm"))
        If t = -1 Then Return False
        ' Any one matching window is enough; with no windows the loop never runs and the result is
        ' False.
        For Each a As ClassDenyTime In denyTimeList
            If a.IsInTime(t) = True Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Overrides Function ToString() As String
        ' Eleven fields in the exact order FromStr reads them. Dates and Booleans use the current
        ' culture's text forms, so the string must be parsed back under the same culture.
        Return accOffAlert & "," & accOnAlert & "," & DenyTime & "," & StartDate & "," & endDate & "," & isEnabled & "," & createDate & "," & Sn & "," & Terminalid & "," & Vehiclesn & "," & centersn
    End Function
    Public Function ToCmdString() As String

        ' The first six fields of ToString, in the order FromCmdStr reads them; Sn, the ids and
        ' createDate are left out.
        Return accOffAlert & "," & accOnAlert & "," & DenyTime & "," & StartDate & "," & endDate & "," & isEnabled
    End Function
    Public Function FromCmdStr(ByVal myStr() As String, ByVal startIndex As Integer) As Boolean
        Try
            ' Six fields are needed from startIndex on, and a shorter array returns False before
            ' any property changes.
            If myStr.Length < startIndex + 6 Then Return False
            With Me
                Dim i As Integer = startIndex
                ' The string-to-Boolean conversion accepts "True", "False" or numeric text, and
                ' anything else throws into the Catch. Properties assigned before a failing field
                ' keep their new values, so a False return can leave the object partly updated.
                .accOffAlert = myStr(i)
                i += 1
                .accOnAlert = myStr(i)
                i += 1
                .DenyTime = myStr(i)
                i += 1
                .StartDate = CDate(myStr(i))
                i += 1
                .endDate = CDate(myStr(i))
                i += 1
                .isEnabled = myStr(i)
                Return True
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassAccAlert_FromCmdStr")
        End Try
        Return False
    End Function

    Public Function ToWebCmdString() As String

        ' Same six fields as ToCmdString, but the flags go through ConvertBooleanToByte and the
        ' dates through ConvertDateToUtcMs, the forms that FromWebCmdStr converts back.
        Return NetLibrary.ModuleConvert.ConvertBooleanToByte(accOffAlert) & "," & NetLibrary.ModuleConvert.ConvertBooleanToByte(accOnAlert) & "," & DenyTime & "," & NetLibrary.ModuleDate.ConvertDateToUtcMs(StartDate) & "," & NetLibrary.ModuleDate.ConvertDateToUtcMs(endDate) & "," & NetLibrary.ModuleConvert.ConvertBooleanToByte(isEnabled)
    End Function
    Public Function FromWebCmdStr(ByVal myStr() As String, ByVal startIndex As Integer) As Boolean
        Try
            If myStr.Length < startIndex + 6 Then Return False
            With Me
                Dim i As Integer = startIndex
                .accOffAlert = NetLibrary.ModuleConvert.ConvertByteToBoolean(myStr(i))
                i += 1
                .accOnAlert = NetLibrary.ModuleConvert.ConvertByteToBoolean(myStr(i))
                i += 1
                .DenyTime = myStr(i)
                i += 1
                ' Dates arrive as integral text; CLng throws on anything else, which ends parsing
                ' with a logged False.
                .StartDate = CommonDll.ModulePublic.GetDateFromUtcMs(CLng(myStr(i)))
                i += 1
                .endDate = CommonDll.ModulePublic.GetDateFromUtcMs(CLng(myStr(i)))
                i += 1
                .isEnabled = NetLibrary.ModuleConvert.ConvertByteToBoolean(myStr(i))

                Return True
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassAccAlert_FromWebCmdStr")
        End Try
        Return False
    End Function
    Public Function FromStr(ByVal myStr() As String, ByVal startIndex As Integer) As Boolean
        Try
            ' Eleven fields, in the order ToString writes them.
            If myStr.Length < startIndex + 11 Then Return False
            With Me
                Dim i As Integer = startIndex
                .accOffAlert = myStr(i)
                i += 1
                .accOnAlert = myStr(i)
                i += 1
                .DenyTime = myStr(i)
                i += 1
                .StartDate = CDate(myStr(i))
                i += 1
                .endDate = CDate(myStr(i))
                i += 1
                .isEnabled = myStr(i)
                i += 1
                ' createDate is assigned straight from the string by implicit conversion rather
                ' than CDate, which is still a culture-dependent parse.
                .createDate = myStr(i)
                i += 1
                ' CInt on Sn, Vehiclesn and centersn throws on non-numeric text, which is caught
                ' below.
                .Sn = CInt(myStr(i))
                i += 1
                .Terminalid = myStr(i)
                i += 1
                .Vehiclesn = CInt(myStr(i))
                i += 1
                .centersn = CInt(myStr(i))
                i += 1

                Return True
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassAccAlert_FromStr")
        End Try
        Return False
    End Function
    <System.Serializable> _
    Private Class ClassDenyTime
        Private endTimeValue As Double
        Private startTimeValue As Double
        Public Function IsInTime(ByVal t As Integer) As Boolean
            ' Both ends are inclusive. When EndTime is not above StartTime the window wraps past
            ' the end of the day: with start 1320 and end 360, t = 1400 and t = 100 match while t
            ' = 800 does not. Equal start and end take the wrap branch, so every t up to 86400
            ' matches.
            If EndTime > StartTime Then
                'end time is in one day
                Return IIf(t >= StartTime And t <= EndTime, True, False)
            Else
                'end time is next day
                Return IIf(t >= StartTime And t <= 86400, True, IIf(t <= EndTime, True, False))
            End If
        End Function
        Public Property EndTime() As Double
            Get
                Return endTimeValue
            End Get
            Set(ByVal value As Double)
                endTimeValue = value
            End Set
        End Property

        Public Property StartTime() As Double
            Get
                Return startTimeValue
            End Get
            Set(ByVal value As Double)
                startTimeValue = value
            End Set
        End Property
        Public Function FromStr(ByVal recStr As String) As Boolean
            ' Only the first two parts of the "-" split are used, so extra dashes are ignored.
            ' Fewer than two parts, or either part converting to -1, returns False, and the
            ' DenyTime setter then discards the window.
            Dim a() As String = recStr.Split("-")
            If a.Length < 2 Then Return False
            StartTime = ConvertHHmmToInt(a(0))
            If StartTime = -1 Then Return False
            EndTime = ConvertHHmmToInt(a(1))
            If EndTime = -1 Then Return False

            Return True
        End Function
    End Class
End Class
