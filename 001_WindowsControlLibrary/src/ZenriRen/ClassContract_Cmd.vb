' Holds monthly and daily delivery figures for a project's turbin, rotor, motor and blade parts on
' top of a contract record, and derives planned, shipped and arrived unit counts from them.
' ClassZenriRenMonthReport takes its identity fields from a contract through InitFromContract. It
' round-trips all its counts as a comma string through ToStr and FromStr, which must list the
' fields in the same order after the base class's fields. ClassZenriRenDailyReport adds
' FromTxtLine, which fills the counts from one comma-separated text row with fixed column
' positions, and it adds per-part running totals. The unit counts treat three blades as one unit
' and pass the four per-part counts to ModulePublicFunction.Min.
Namespace ZenriRen
'合同数据（下载后存储）
Public Class ClassZenriRenMonthReport
    Inherits ClassZenriRenContract
    ''' <summary>
    ''' Sets the string fields to empty and createDate to the current time; every count property
    ''' starts at the Integer default of 0.
    ''' </summary>
    Public Sub New()
        blade_model = ""
        createDate = Now
        machine_model = ""
        monthReportDate = ""
        project_no = ""
        Rcv_Name = ""
    End Sub
    ''' <summary>
    ''' 月计划数据，月核销数据
    ''' </summary>
    ''' <remarks></remarks>
    '            月核销		上月到货		                上月累计发货	本月到货
    '       叶轮	轮毂	机舱										叶轮	轮毂	机舱	叶轮	轮毂	机舱
    'A0本月计划	H0		K0		A0上月实际	B0截止上月实际		D0截止本月实际	E0	H1		I1	K1
    'A1上年到货	H1		K1		A1本年到货	B1截止上年累计到货	C1截止上月累计发货	D1本月到货	E1	H2		I2	K2
    'A2本年计划	H2		K2		A2上年到货	B2截止本年累计到货	C2截止上月累计发货	D2本月到货	E2	H3		I3	K3
    'A3本月计划	H3		K3		A3上月实际	B3截止上月实际		D3截止本月实际	E3	H4		I4	K4
    'A4上年到货	H4		K4		A4本年到货	B4截止上年累计到货	C4截止上月累计发货	D4本月到货	E4	H5		I5	K5
    'A5本年计划	H5		K5		A5上年到货	B5截止本年累计到货	C5截止上月累计发货	D5本月到货	E5	H6		I6	K6
    '本项目月计划台数，按发货、到货比例折算后取最小数，即木桶效应
    Public ReadOnly Property targetQtyInCurMonth As Integer
        Get
            ' Blades are turned into units by dividing by 3 and rounding with CInt, so 7 planned
            ' blades count as 2 units and 8 count as 3. With 8 blades and motor, rotor and turbin
            ' plans of 4, 5 and 6, the array passed on is {3, 4, 5, 6}.
            Return ModulePublicFunction.Min(New Integer() {CInt(bladePlanInCurMth / 3), motorPlanInCurMth, rotorPlanInCurMth, turbinPlanInCurMth})
        End Get
    End Property
    '本项目月应到台数，按发货、到货比例折算后取最小数，即木桶效应
    Public ReadOnly Property arriveQtyPlanInCurMonth As Integer
        Get
            ' Uses the same blade rounding as targetQtyInCurMonth, applied to the ArrPlan fields,
            ' which FromTxtLine reads from columns 39 to 42.
            Return ModulePublicFunction.Min(New Integer() {CInt(bladeArrPlan / 3), motorArrPlan, rotorArrPlan, turbinArrPlan})
        End Get
    End Property
    '本项目截止月末实际按整机发货台数，按发货、到货比例折算后取最小数，即木桶效应
    Public ReadOnly Property totalSendQty As Integer
        Get
            ' Adds this month's actual figures to the totals shipped before
            ' this month. The blade sum is divided by 3 and rounded as above.
            Return ModulePublicFunction.Min(New Integer() {turbinBefCurMth + turbinInCurMth,
                    rotorBefCurMth + rotorInCurMth,
                    motorBefCurMth + motorInCurMth,
                    CInt((bladeBefCurMth + bladeInCurMth) / 3)})
        End Get
    End Property
    '本项目月末实际按整机到货台数，按发货、到货比例折算后取最小数，即木桶效应
    Public ReadOnly Property ackQtyBefCurMonth As Integer
        Get
            ' Built from the BefCurMth totals up to the end of last month, not from the
            ' ArrBefCurMth fields, with the blade total divided by 3 and rounded by CInt.
            Return ModulePublicFunction.Min(New Integer() {CInt(bladeBefCurMth / 3), motorBefCurMth, rotorBefCurMth, turbinBefCurMth})
        End Get
    End Property
    '	本月实际合计	H16+H17+L17=O17+P17+X17   H18+H19+L19=O19+P19+X19
    '本月计划合计	H8+H9+L9=O17+P17+X17      H10+H11+L9=O19+P19+X19
    '本月偏差	    间表	
    ''' <summary>
    ''' 月实际-月计划，正数表示超前，负数表示延期
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property turbinVariance As Integer
        Get
            ' Example: 5 turbin units this month against a plan of 7 gives -2, two units behind
            ' plan.
            Return turbinInCurMth - turbinPlanInCurMth
        End Get
    End Property
    Public ReadOnly Property rotorVariance As Integer
        Get
            Return rotorInCurMth - rotorPlanInCurMth
        End Get
    End Property
    Public ReadOnly Property motorVariance As Integer
        Get
            Return motorInCurMth - motorPlanInCurMth
        End Get
    End Property
    Public ReadOnly Property bladeVariance As Integer
        Get
            ' Unlike the quantity properties above, this is a raw blade difference and is not
            ' divided by 3, so it is not in the same units as the other three variances.
            Return bladeInCurMth - bladePlanInCurMth
        End Get
    End Property
    ''' <summary>
    ''' 上月底截止累计+本月月实际，为截止本月底累计
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property turbinTotalSend As Integer
        Get
            ' ClassZenriRenDailyReport adds the matching rotor, motor and blade totals.
            Return turbinBefCurMth + turbinInCurMth
        End Get
    End Property


    ''' <summary>
    ''' Copies only the identity fields from the contract and stamps the creation time, leaving
    ''' MonthSn and all counts as they were. Any exception, including one from a Nothing contract,
    ''' is logged at Critical level and gives False.
    ''' </summary>
    Public Function InitFromContract(contract As ClassZenriRenContract) As Boolean
        Try
            With Me
                .blade_model = contract.blade_model
                .contractSn = contract.contractSn
                .createDate = Now '这条消息创建的时间
                .machine_model = contract.machine_model
                ' The month is padded to two digits, so month 9 becomes "09" and the result is the
                ' four-digit year followed by "09".
                .monthReportDate = Now.Year & Now.Month.ToString("d2") '报表所属的年月，例如：201709 表示2017年9月的报表 
                .project_no = contract.project_no
                .Rcv_Name = contract.Rcv_Name
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitFromContract")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' 月计划序号
    ''' </summary>
    Public Property MonthSn As Integer
    ''' <summary>
    ''' 月计划台数】【风机】叶轮计划台数
    ''' </summary>
    Public Property turbinPlanInCurMth As Integer


    Public Property rotorPlanInCurMth As Integer


    Public Property motorPlanInCurMth As Integer


    Public Property bladePlanInCurMth As Integer


    ''' <summary>
    ''' 截止上年底累计叶轮到货台数
    ''' </summary>
    Public Property turbinArrPlan As Integer


    Public Property rotorArrPlan As Integer


    Public Property motorArrPlan As Integer


    Public Property bladeArrPlan As Integer


    ''' <summary>
    ''' 截止上月底累计叶轮发货
    ''' </summary>
    Public Property turbinBefCurMth As Integer


    Public Property rotorBefCurMth As Integer


    Public Property motorBefCurMth As Integer


    Public Property bladeBefCurMth As Integer


    ''' <summary>
    ''' 本月实际叶轮发货台数，已精确到单台风机
    ''' </summary>
    Public Property turbinInCurMth As Integer


    Public Property rotorInCurMth As Integer


    Public Property motorInCurMth As Integer


    Public Property bladeInCurMth As Integer


    ''' <summary>
    ''' 按整机项目，截止上月底累计到货风机台数 
    ''' </summary>
    Public Property turbinArrBefCurMth As Integer


    Public Property rotorArrBefCurMth As Integer


    Public Property motorArrBefCurMth As Integer


    Public Property bladeArrBefCurMth As Integer


    ''' <summary>
    ''' 按整机项目，本月末应到风机台数 
    ''' </summary>
    Public Property turbinArrCurMth As Integer


    Public Property rotorArrCurMth As Integer


    Public Property motorArrCurMth As Integer


    Public Property bladeArrCurMth As Integer


    ''' <summary>
    ''' 数据所属年月，字符串"201710"、"201809"
    ''' </summary>
    Public Property monthReportDate As String


    ''' <summary>
    ''' Appends 28 fields to the base string in the exact order that FromStr reads them back.
    ''' Adding, removing or reordering a field here needs the same change in FromStr, or every later
    ''' field is read into the wrong property. createDate goes out as a UTC millisecond number.
    ''' </summary>
    Public Overrides Function ToStr() As String
        With Me
            Return MyBase.ToStr() & "," &
                .MonthSn & "," &
                .turbinArrPlan & "," &
                .rotorArrPlan & "," &
                .motorArrPlan & "," &
                .bladeArrPlan & "," &
                .turbinPlanInCurMth & "," &
                .rotorPlanInCurMth & "," &
                .motorPlanInCurMth & "," &
                bladePlanInCurMth & "," &
                .turbinBefCurMth & "," &
                .rotorBefCurMth & "," &
                .motorBefCurMth & "," &
                .bladeBefCurMth & "," &
                .turbinArrBefCurMth & "," &
                .rotorArrBefCurMth & "," &
                .motorArrBefCurMth & "," &
                bladeArrBefCurMth & "," &
                .turbinInCurMth & "," &
                .rotorInCurMth & "," &
                .motorInCurMth & "," &
                .bladeInCurMth & "," &
                .turbinArrCurMth & "," &
                .rotorArrCurMth & "," &
                .motorArrCurMth & "," &
                .bladeArrCurMth & "," &
                .monthReportDate & "," &
                .contractSn & "," &
                ConvertDateToUtcMs(.createDate)
        End With
    End Function
    ''' <summary>
    ''' i is a shared cursor into the split fields. Because each step increments i before reading,
    ''' this method relies on the base call leaving i on the last field it read. On success, i is
    ''' left on the createDate field. Values are converted implicitly from String to Integer. A
    ''' non-numeric value or too few fields throws, and the exception is logged and gives False, but
    ''' the fields already read stay assigned and i stays advanced.
    ''' </summary>
    Public Overrides Function FromStr(ByVal mystr() As String, ByRef i As Integer) As Boolean
        Try
            With Me
                ' If the base fields fail, nothing in this class is touched.
                If Not MyBase.FromStr(mystr, i) Then Return False
                i += 1
                .MonthSn = mystr(i)
                i += 1
                .turbinArrPlan = mystr(i)
                i += 1
                .rotorArrPlan = mystr(i)
                i += 1
                .motorArrPlan = mystr(i)
                i += 1
                .bladeArrPlan = mystr(i)
                i += 1
                .turbinPlanInCurMth = mystr(i)
                i += 1
                .rotorPlanInCurMth = mystr(i)
                i += 1
                .motorPlanInCurMth = mystr(i)
                i += 1
                .bladePlanInCurMth = mystr(i)
                i += 1
                .turbinBefCurMth = mystr(i)
                i += 1
                .rotorBefCurMth = mystr(i)
                i += 1
                .motorBefCurMth = mystr(i)
                i += 1
                .bladeBefCurMth = mystr(i)
                i += 1
                .turbinArrBefCurMth = mystr(i)
                i += 1
                .rotorArrBefCurMth = mystr(i)
                i += 1
                .motorArrBefCurMth = mystr(i)
                i += 1
                .bladeArrBefCurMth = mystr(i)
                i += 1
                .turbinInCurMth = mystr(i)
                i += 1
                .rotorInCurMth = mystr(i)
                i += 1
                .motorInCurMth = mystr(i)
                i += 1
                .bladeInCurMth = mystr(i)
                i += 1
                .turbinArrCurMth = mystr(i)
                i += 1
                .rotorArrCurMth = mystr(i)
                i += 1
                .motorArrCurMth = mystr(i)
                i += 1
                .bladeArrCurMth = mystr(i)
                i += 1
                .monthReportDate = mystr(i)

                i += 1
                .contractSn = mystr(i)
                i += 1
                ' Reverses ToStr's ConvertDateToUtcMs; CDbl requires this last field to parse as a
                ' number.
                .createDate = GetDateFromUtcMs(CDbl(mystr(i)))
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenMonthReport_FromStr")
        End Try
        Return False
    End Function
End Class

''' <summary>
''' Daily row of the same figures, filled from a text export by FromTxtLine. It does not override
''' ToStr or FromStr, so the properties it adds are not written or read by that pair.
''' </summary>
Public Class ClassZenriRenDailyReport
    Inherits ClassZenriRenMonthReport
    ''' <summary>
    ''' The base constructor runs first, so the shared fields are set twice; memo and ReportNo are
    ''' the additions here.
    ''' </summary>
    Public Sub New()
        blade_model = ""
        createDate = Now
        machine_model = ""
        memo = ""
        monthReportDate = ""
        project_no = ""
        Rcv_Name = ""
        ReportNo = ""
    End Sub
    ''' <summary>
    ''' An empty cell gives 0, a numeric string is converted implicitly ("12" gives 12) and other
    ''' text such as "n/a" gives 0. A number beyond Integer range passes IsNumeric but throws on
    ''' conversion, and FromTxtLine catches that exception.
    ''' </summary>
    Private Function FormatNumEmptyReturn0(s As String) As Integer
        If s.Length = 0 Then Return 0
        If IsNumeric(s) Then Return s
        Return 0
    End Function
    ''' <summary>
    ''' Returns False on the first failed required check or on any exception. The required checks
    ''' are a numeric row index in column 0, a non-empty project_no and Rcv_Name in columns 1 and 2
    ''' with apostrophes removed, and a blade/machine pair in column 3. Properties are assigned as
    ''' they are read, so a False result can leave the object partly filled.
    ''' </summary>
    Public Function FromTxtLine(vs As String, isContainsYerMon As Boolean) As Boolean
        Try
            If vs.Length > 0 Then
                Dim arr As String() = vs.Split(",")

                ' memo sits at index 48, so at least 49 columns are needed. With isContainsYerMon
                ' set, indexes 49 and 50 are also read, so a 49- or 50-column row passes this
                ' check but then throws and returns False.
                If arr.Length > 48 Then
                    Dim colIndex As Integer = 0
                    With Me
                        If Trim(arr(colIndex)).Length = 0 Then Return False
                        If Not IsNumeric(arr(colIndex)) Then Return False
                        .rowIndex = arr(colIndex)
                        colIndex += 1
                        .project_no = Trim(arr(colIndex)).Replace("'", "")
                        If .project_no.Length = 0 Then Return False
                        colIndex += 1
                        .Rcv_Name = Trim(arr(colIndex)).Replace("'", "")
                        If .Rcv_Name.Length = 0 Then Return False
                        colIndex += 1
                        Dim tmp As String = Trim(arr(colIndex)).Replace("'", "")
                        ' Example: "B1/M2" gives blade_model "B1" and machine_model "M2", while
                        ' "B1" without a slash or "B1/M2/X" with three parts returns False.
                        If tmp.Length > 0 And tmp.Contains("/") Then
                            Dim sgBldAndMach As String() = tmp.Split("/")

                            If sgBldAndMach.Length() = 2 Then
                                .blade_model = sgBldAndMach(0)
                                .machine_model = sgBldAndMach(1)
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If

                        colIndex += 1
                        .quantity = FormatNumEmptyReturn0(arr(colIndex))

                        colIndex += 1
                        .lastYearArriveQty = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .currentYearPlanQty = FormatNumEmptyReturn0(arr(colIndex))

                        ' Skips columns 7 to 10, so the BefCurMth totals are read from columns 11
                        ' to 14 in turbin, rotor, motor, blade order.
                        colIndex += 1
                        colIndex += 1
                        colIndex += 1
                        colIndex += 1
                        colIndex += 1
                        .turbinBefCurMth = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .rotorBefCurMth = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .motorBefCurMth = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .bladeBefCurMth = FormatNumEmptyReturn0(arr(colIndex))

                        colIndex += 1
                        ' Columns 15 to 18 hold this month's plan and columns 19 to 22 this
                        ' month's actual figures, in the same part order.
                        .turbinPlanInCurMth = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .rotorPlanInCurMth = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .motorPlanInCurMth = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .bladePlanInCurMth = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .turbinInCurMth = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .rotorInCurMth = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .motorInCurMth = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .bladeInCurMth = FormatNumEmptyReturn0(arr(colIndex))

                        ' Skips columns 23 to 34. The ArrBefCurMth properties are never read from
                        ' the row, so on a new instance they stay 0 and the TotalArr properties
                        ' equal the ArrCurMth values.
                        colIndex += 1
                        colIndex += 1
                        colIndex += 1
                        colIndex += 1
                        colIndex += 1
                        colIndex += 1
                        colIndex += 1
                        colIndex += 1
                        colIndex += 1
                        colIndex += 1
                        colIndex += 1
                        colIndex += 1
                        colIndex += 1

                        ' Columns 35 to 38 hold the ArrCurMth values and columns 39 to 42 the
                        ' ArrPlan values.
                        .turbinArrCurMth = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .rotorArrCurMth = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .motorArrCurMth = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .bladeArrCurMth = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .turbinArrPlan = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .rotorArrPlan = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .motorArrPlan = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        .bladeArrPlan = FormatNumEmptyReturn0(arr(colIndex))
                        ' Skips columns 43 to 46; numOfTansWarehouse comes from column 47 and memo
                        ' from column 48.
                        colIndex += 1
                        colIndex += 1
                        colIndex += 1
                        colIndex += 1
                        colIndex += 1
                        .numOfTansWarehouse = FormatNumEmptyReturn0(arr(colIndex))
                        colIndex += 1
                        ' memo is taken without Trim, unlike the text columns above.
                        .memo = arr(colIndex).Replace(",", "，")
                        colIndex += 1
                        ' The optional columns 49 and 50 are copied as raw strings with no
                        ' trimming or numeric check.
                        If isContainsYerMon Then
                            .ReportYear = arr(colIndex)
                            colIndex += 1
                            .monthReportDate = arr(colIndex)
                        End If
                        Return True
                    End With
                End If
            Else
                '正常情况不在这个分支
            End If
        Catch ex As Exception
            ' A Nothing line, a missing column or a conversion overflow ends here with False.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDailyReportFromTxtLine")
        End Try
        Return False
    End Function
    Public Property ReportYear As String
    ''' <summary>
    ''' Shadows hides the same-named base members, so code holding this object through a base-class
    ''' reference sees the base property and not the value FromTxtLine sets.
    ''' </summary>
    Public Shadows Property currentYearPlanQty As Integer
    Public Shadows Property lastYearArriveQty As Integer
    Public Property DailySn As Integer
    Public Property rowIndex As Integer
    Public Property ReportNo As String
    ''' <summary>
    ''' Raw part counts up to the end of this month: rotorBefCurMth 40 plus rotorInCurMth 5 gives
    ''' 45. bladeTotalSend is not divided by 3, unlike totalSendQty.
    ''' </summary>
    Public ReadOnly Property rotorTotalSend As Integer
        Get
            Return rotorBefCurMth + rotorInCurMth
        End Get
    End Property
    Public ReadOnly Property motorTotalSend As Integer
        Get
            Return motorBefCurMth + motorInCurMth
        End Get
    End Property
    Public ReadOnly Property bladeTotalSend As Integer
        Get
            Return bladeBefCurMth + bladeInCurMth
        End Get
    End Property

    ''' <summary>
    ''' Example: turbinArrBefCurMth 20 and turbinArrCurMth 3 give 23.
    ''' </summary>
    Public ReadOnly Property turbinTotalArr As Integer
        Get
            Return turbinArrBefCurMth + turbinArrCurMth
        End Get
    End Property
    Public ReadOnly Property rotorTotalArr As Integer
        Get
            Return rotorArrBefCurMth + rotorArrCurMth
        End Get
    End Property
    Public ReadOnly Property motorTotalArr As Integer
        Get
            Return motorArrBefCurMth + motorArrCurMth
        End Get
    End Property
    Public ReadOnly Property bladeTotalArr As Integer
        Get
            Return bladeArrBefCurMth + bladeArrCurMth
        End Get
    End Property
    Public Property numOfTansWarehouse As Integer
    Public Property memo As String
End Class
End Namespace
