' Holds one electronic-fence alert setting for a map object and converts it to and from a
' comma-separated record. ToString writes seventeen fields in a fixed order, and FromStr reads
' them back from a string array in the same order, starting at a given index, with the last two
' fields optional. Assigning AlertTimeStr parses the text through BatchAlertTime and refills
' AlertTime with start/end pairs, so the text and the list change together. The constructor sets
' the defaults, including the whole-day window "00:00-23:59".
Imports System.Windows.Forms
Imports ClassLibraryGB.ModuleGB
Imports ClassLibraryGB.Gb
Imports CommonDll.ClassMyLog
Imports NetLibrary.ModuleFuctions
Imports System.ComponentModel
Imports WindowsControlLibrary.Mapx

''' <summary>
''' 电子围栏设置
''' </summary>
Public Class ClassZoneAlertSet
    ''' <summary>
    ''' The values are numbered 0 to 3 explicitly, so their numbers stay fixed if the members are
    ''' reordered.
    ''' </summary>
    Public Enum EnumChangeType
        新加 = 0
        修改 = 1
        删除 = 2
        未动 = 3
    End Enum
    ''' <summary>
    ''' Written as the last field of the record, and FromStr only reads it when the array is long
    ''' enough.
    ''' </summary>
    Public Property zoneAlertSetName As String
        Get
            Return zoneAlertSetNameValue
        End Get
        Set(value As String)
            zoneAlertSetNameValue = value
        End Set
    End Property
    Dim zoneAlertSetNameValue As String
    Public Overrides Function ToString() As String
        ' The enum is written as its number so that FromStr can read it back with CInt; Boolean
        ' fields are written as "True" or "False", which CBool accepts.
        Dim typenumber As Integer = Type
        Return Vsn & "," & typenumber & "," & Name & "," & Distance &
        "," & AlertTimeStr & "," & OverSpeed & "," & ZoneIn & "," & ZoneOut &
        "," & ZoneTimeOutAlert & "," & IsZoneSort & "," & IsShiGUQU & "," & ZoneStayTime &
        "," & IsBusStation & "," & AlertToPhone & "," & PtSn & "," & AlertSN & "," & zoneAlertSetName
    End Function

    ''' <summary>
    ''' Because i is passed ByVal, the caller's index does not move. Returns True when all required
    ''' fields convert and False otherwise. Fields assigned before a failing conversion keep their
    ''' new values, so a failed call can leave the object partly updated.
    ''' </summary>
    Public Function FromStr(ByVal myStr() As String, ByVal i As Integer) As Boolean
        Try
            Vsn = CInt(myStr(i))
            i = i + 1
            Type = CInt(myStr(i))
            i = i + 1
            Name = myStr(i)
            i = i + 1
            Distance = CDbl(myStr(i))
            i = i + 1
            AlertTimeStr = myStr(i)
            i = i + 1
            OverSpeed = CInt(myStr(i))
            i = i + 1
            ZoneIn = CBool(myStr(i))
            i = i + 1
            ZoneOut = CBool(myStr(i))
            i = i + 1
            ZoneTimeOutAlert = CInt(myStr(i))
            i = i + 1
            IsZoneSort = CBool(myStr(i))
            i = i + 1
            IsShiGUQU = CBool(myStr(i))
            i = i + 1
            ZoneStayTime = CInt(myStr(i))
            i = i + 1
            IsBusStation = CBool(myStr(i))
            i = i + 1
            AlertToPhone = CBool(myStr(i))
            i = i + 1
            PtSn = CInt(myStr(i))
            i = i + 1
            ' AlertSN is optional: with exactly fifteen fields after i, AlertSN keeps its current
            ' value, which is -1 on a new object.
            If myStr.Length > i Then
                AlertSN = CInt(myStr(i))
            End If
            ' The index moves forward even when AlertSN was absent, so the length check below
            ' still finds zoneAlertSetName at its fixed position.
            i = i + 1
            ' zoneAlertSetName is optional too and keeps its current value when absent.
            If myStr.Length > i Then
                zoneAlertSetName = myStr(i)
            End If
            Return True
        Catch ex As Exception
            ' Errors are logged, not rethrown, and the method falls through to return False.
            WriteException(ex, TraceEventType.Critical, "ClassZoneAlertSet_FromStr")
        End Try
        Return False

    End Function
    Public Property OprState As EnumDatabaseOprState
        Get
            Return oprStateValue
        End Get
        Set(value As EnumDatabaseOprState)
            oprStateValue = value
        End Set
    End Property
    Dim oprStateValue As EnumDatabaseOprState
    Public Property ChangeType As ClassZoneAlertSet.EnumChangeType
        Get
            Return changeTypeValue
        End Get
        Set(value As ClassZoneAlertSet.EnumChangeType)
            changeTypeValue = value
        End Set
    End Property
    Dim changeTypeValue As ClassZoneAlertSet.EnumChangeType
    ''' <summary>
    ''' 地图对象类型
    ''' </summary>
    Public Property Type As EnumMapxObjectType
        Get
            Return typeValue
        End Get
        Set(value As EnumMapxObjectType)
            typeValue = value
        End Set
    End Property
    Dim typeValue As EnumMapxObjectType
    ''' <summary>
    ''' 地图对象名称
    ''' </summary>
    Public Property Name As String
        Get
            Return nameValue
        End Get
        Set(value As String)
            nameValue = value
        End Set
    End Property
    Dim nameValue As String
    ''' <summary>
    ''' 提前报警的距离，默认为100
    ''' </summary>
    Public Property Distance As Double
        Get
            Return distanceValue
        End Get
        Set(value As Double)
            distanceValue = value
        End Set
    End Property
    Dim distanceValue As Double
    ''' <summary>
    ''' 超速的数值，默认为80
    ''' </summary>
    Public Property OverSpeed As Integer
        Get
            Return overSpeedValue
        End Get
        Set(value As Integer)
            overSpeedValue = value
        End Set
    End Property
    Dim overSpeedValue As Integer
    Public Property ZoneStayTime As Integer
        Get
            Return zoneStayTimeValue
        End Get
        Set(value As Integer)
            zoneStayTimeValue = value
        End Set
    End Property
    Dim zoneStayTimeValue As Integer
    ''' <summary>
    ''' 超时报警的时长
    ''' </summary>
    Public Property ZoneTimeOutAlert As Integer
        Get
            Return zoneTimeOutAlertValue
        End Get
        Set(value As Integer)
            zoneTimeOutAlertValue = value
        End Set
    End Property
    Dim zoneTimeOutAlertValue As Integer
    ''' <summary>
    ''' 是否开启出区域报警
    ''' </summary>
    Public Property ZoneOut As Boolean
        Get
            Return zoneOutValue
        End Get
        Set(value As Boolean)
            zoneOutValue = value
        End Set
    End Property
    Dim zoneOutValue As Boolean
    ''' <summary>
    ''' 是否开启进区域报警
    ''' </summary>
    Public Property ZoneIn As Boolean
        Get
            Return zoneInValue
        End Get
        Set(value As Boolean)
            zoneInValue = value
        End Set
    End Property
    Dim zoneInValue As Boolean
    ''' <summary>
    ''' 是否开启按顺序报警
    ''' </summary>
    Public Property IsZoneSort As Boolean
        Get
            Return isZoneSortValue
        End Get
        Set(value As Boolean)
            isZoneSortValue = value
        End Set
    End Property
    Dim isZoneSortValue As Boolean
    ''' <summary>
    ''' 是否识别市骨区
    ''' </summary>
    Public Property IsShiGUQU As Boolean
        Get
            Return isShiGuQuValue
        End Get
        Set(value As Boolean)
            isShiGuQuValue = value
        End Set
    End Property
    Dim isShiGuQuValue As Boolean
    ''' <summary>
    ''' 是否识别公交车站
    ''' </summary>
    Public Property IsBusStation As Boolean
        Get
            Return isBusStationValue
        End Get
        Set(value As Boolean)
            isBusStationValue = value
        End Set
    End Property
    Dim isBusStationValue As Boolean
    Public Property AlertToPhone As Boolean
        Get
            Return alertToPhoneValue
        End Get
        Set(value As Boolean)
            alertToPhoneValue = value
        End Set
    End Property
    Dim alertToPhoneValue As Boolean
    Public Property Vsn As Integer
        Get
            Return vsnValue
        End Get
        Set(value As Integer)
            vsnValue = value
        End Set
    End Property
    Dim vsnValue As Integer
    Public Property PtSn As Integer
        Get
            Return PtSnValue
        End Get
        Set(value As Integer)
            PtSnValue = value
        End Set
    End Property
    Dim PtSnValue As Integer
    Public Property AlertTimeStr As String
        Get
            Return alertTimeStrValue
        End Get
        Set(value As String)
            alertTimeStrValue = value
            ' The existing list is cleared and refilled rather than replaced, so any code holding
            ' the AlertTime reference sees the new windows. Exceptions here are ignored, and
            ' alertTimeStrValue already holds the new text.
            Try
                Dim alertTimeNew As List(Of KeyValuePair(Of Integer, Integer)) = BatchAlertTime(value)
                AlertTime.Clear()
                For Each item As KeyValuePair(Of Integer, Integer) In alertTimeNew
                    AlertTime.Add(item)
                Next
            Catch myError As Exception

            End Try

        End Set
    End Property
    Dim alertTimeStrValue As String
    Public Property AlertSN As Integer
        Get
            Return alertSnValue
        End Get
        Set(value As Integer)
            alertSnValue = value
        End Set
    End Property
    Dim alertSnValue As Integer

    ''' <summary>
    ''' Defaults to Region and is not part of ToString or FromStr, so it does not survive a round
    ''' trip through the text record.
    ''' </summary>
    Public Property infoType As EnumMapxObjectType
        Get
            Return infoTypeValue
        End Get
        Set(value As EnumMapxObjectType)
            infoTypeValue = value
        End Set
    End Property
    Dim infoTypeValue As EnumMapxObjectType = EnumMapxObjectType.Region

    ''' <summary>
    ''' Splits on "/" into windows, then each window on "-". For example, "08:00-12:00/14:00-18:00"
    ''' gives two pairs, each bound converted by ConvertTimeStringToInteger. A piece without exactly
    ''' one "-" is skipped. If a conversion throws, the error is logged and the pairs parsed so far
    ''' are returned. A Nothing argument fails at the first Split, so the result is an empty list.
    ''' </summary>
    Public Function BatchAlertTime(alertTimeStr As String) As List(Of KeyValuePair(Of Integer, Integer))
        Dim alertTimeNew As New List(Of KeyValuePair(Of Integer, Integer))
        Try
            Dim ArrayTime() As String = alertTimeStr.Split("/")
            For Each strItem As String In ArrayTime
                Dim ArrayTime2() As String = strItem.Split("-")
                If ArrayTime2.Length = 2 Then
                    Dim item As New KeyValuePair(Of Integer, Integer)(ConvertTimeStringToInteger(ArrayTime2(0)), ConvertTimeStringToInteger(ArrayTime2(1)))
                    alertTimeNew.Add(item)
                End If
            Next
        Catch myError As Exception
            WriteException(myError, TraceEventType.Critical, "BatchAlertTime")
        End Try
        Return alertTimeNew
    End Function
    ''' <summary>
    ''' Read-only so that callers cannot swap the list, but its contents change whenever
    ''' AlertTimeStr is assigned.
    ''' </summary>
    Public ReadOnly Property AlertTime As List(Of KeyValuePair(Of Integer, Integer))
        Get
            Return alertTimeValue
        End Get
    End Property

    ''' <summary>
    ''' Field initializers run before the body of Sub New, so this list already exists when the
    ''' constructor assigns AlertTimeStr and the setter clears it.
    ''' </summary>
    Dim alertTimeValue As New List(Of KeyValuePair(Of Integer, Integer))
    Sub New()
        ' Goes through the property setter, so AlertTime starts with the single pair for "00:00"
        ' to "23:59".
        AlertTimeStr = "00:00-23:59"
        Distance = 100
        OverSpeed = 80
        ' These three default to -1. AlertSN stays -1 when FromStr reads a line without its
        ' AlertSN field.
        PtSn = -1
        AlertSN = -1
        Vsn = -1
        ZoneStayTime = 0
        ' A new setting has in-zone and out-of-zone alerts on, a timeout value of 20 and a stay
        ' time of 0, while the bus-station, ShiGUQU, ordering and phone options are off.
        ZoneTimeOutAlert = 20
        AlertToPhone = False
        IsBusStation = False
        IsShiGUQU = False
        IsZoneSort = False
        ZoneIn = True
        ZoneOut = True
        ' Name and zoneAlertSetName start as empty strings rather than Nothing, so ToString can
        ' concatenate them on a new object.
        Name = ""
        zoneAlertSetName = ""
    End Sub


End Class
