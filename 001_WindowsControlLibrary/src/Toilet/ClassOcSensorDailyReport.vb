' Holds one day's report for a sensor unit: alert counts by kind, seat usage counts and two
' timestamps. The two total properties are computed on each read from the individual counts. A
' value assigned to either total goes into a private backing field that the getter never reads, so
' readers always see the live sum. Both dates default to the moment the object is created.
Namespace Toilet
Public Class ClassOcSensorDailyReport

    Private humanCountTotalValue As Integer
    Private sitTotalValue As Integer

    '基本信息
    Public Property ocName As String = ""
    '厕位人数合计
    Public Property humanCountTotal As Integer
        Get
            ' Sums the four seat counters on every read, so counts of 3, 0, 2 and 1 give 6.
            Return humanCount1 + humanCount2 + humanCount3 + humanCount4
        End Get
        Set(value As Integer)
            humanCountTotalValue = value
        End Set
    End Property

    '坐蹲数人数
    Public Property sitTotal As Integer
        Get
            ' Adds the three category counters, so 2 female, 4 male and 1 third give 7, whatever
            ' was last assigned.
            Return femaleSitCount + maleSitCount + thirdSitCount
        End Get
        Set(value As Integer)
            sitTotalValue = value
        End Set
    End Property

    '序号
    Public Property sn As Integer = -1
    Public Property tid As String = ""
    '湿度报警次数
    Public Property humAlertCount As Integer
    '进水报警次数
    Public Property waterAlertCount As Integer
    '异常详情
    Public Property dailyDetails As String = ""
    '电池报警次数
    Public Property powerAlertCount As Integer
    '地面湿度报警次数
    Public Property floorHumAlertCount As Integer
    '洗手报警次数
    Public Property washAlertCount As Integer
    '纸尽报警次数
    Public Property paperAlertCount As Integer
    '坐便厕位男称号累计
    Public Property maleSitCount As Integer
    '坐便厕位女称号累计
    Public Property femaleSitCount As Integer
    '第三性称号累计
    Public Property thirdSitCount As Integer
    '坐便厕位1累计
    Public Property humanCount1 As Integer
    '坐便厕位2累计
    Public Property humanCount2 As Integer
    '坐便厕位3累计
    Public Property humanCount3 As Integer
    '坐便厕位4累计
    Public Property humanCount4 As Integer
    '异味报警次数
    Public Property hsAlertCount As Integer
    '挥发性有机物报警次数
    Public Property vocAlertCount As Integer
    '烟雾报警次数
    Public Property smokeAlertCount As Integer
    '温度报警次数
    Public Property tempAlertCount As Integer
    '生成时间
    Public Property createDate As Date = Now
    '统计时间
    Public Property reportDate As Date = Now


End Class
End Namespace
