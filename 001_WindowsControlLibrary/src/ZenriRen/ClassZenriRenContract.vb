Namespace ZenriRen
''' <summary>
''' 合同数据（下载后存储）: one contract of a wind-farm project, the base of the month and daily
''' reports. Strings start empty and createDate is the construction time.
''' </summary>
Public Class ClassZenriRenContract
    Public Property contractSn As String = "" '合同号
    Public Property project_no As String = "" '项目编号
    Public Property Rcv_Name As String = "" '接收方(项目名称)
    Public Property blade_model As String = "" '叶片型号
    Public Property machine_model As String = "" '机型
    Public Property quantity As Integer '合同台数
    Public Property lastYearArriveQty As Integer '截止上年累计到货台数
    Public Property currentYearPlanQty As Integer '本年计划台数
    Public Property createDate As Date = Now

    ''' <summary>
    ''' Writes the fields comma-separated in the order they are declared, createDate as UTC
    ''' milliseconds. FromStr reads them back in the same order.
    ''' </summary>
    Public Overridable Function ToStr() As String
        With Me
            Return .contractSn & "," &
                .project_no & "," &
                .Rcv_Name & "," &
                .blade_model & "," &
                .machine_model & "," &
                .quantity & "," &
                .lastYearArriveQty & "," &
                .currentYearPlanQty & "," &
                ConvertDateToUtcMs(.createDate)
        End With
    End Function
    ''' <summary>
    ''' Reads the first field at mystr(i) and advances i before each later read, so on return i
    ''' rests on the createDate field and a derived class goes on from i + 1.
    ''' </summary>
    Public Overridable Function FromStr(ByVal mystr() As String, ByRef i As Integer) As Boolean
        Try
            With Me
                .contractSn = mystr(i)
                i += 1
                .project_no = mystr(i)
                i += 1
                .Rcv_Name = mystr(i)
                i += 1
                .blade_model = mystr(i)
                i += 1
                .machine_model = mystr(i)
                i += 1
                .quantity = mystr(i)
                i += 1
                .lastYearArriveQty = mystr(i)
                i += 1
                .currentYearPlanQty = mystr(i)
                i += 1
                .createDate = GetDateFromUtcMs(CDbl(mystr(i)))
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenContract_FromStr")
        End Try
        Return False
    End Function
End Class
End Namespace
