' Pairs two driver work log records, an earlier one and a later one, and reports the minutes
' between their creation times. Each log flattens to one comma-separated line of sixteen fields in
' a fixed order. The report joins two such lines with an asterisk. Parsing runs the other way: the
' report splits on the asterisk and passes each half to the log's string overload, which splits on
' commas and fills the properties by position. ToString and the array parser must therefore keep
' the same field order.
Imports CommonDll
Public Class ClassDriverWorkReport
    Public Property PreDriverWorkLog As New ClassDriverWorkLog

    Public Property CurDriverWorkLog As New ClassDriverWorkLog
    Public ReadOnly Property WorkTime As Long
        Get
            ' Pre is subtracted from Cur, so the result is positive only when the Cur log is
            ' later. DateDiff counts minute boundaries crossed, so Pre 08:00 and Cur 10:30 give
            ' 150.
            Return DateDiff(DateInterval.Minute, PreDriverWorkLog.createDate, CurDriverWorkLog.createDate)
        End Get
    End Property
    Public Overrides Function ToString() As String
        ' The asterisk separates the two logs because each log already uses commas inside itself;
        ' FromString on this class splits on the same character.
        Return PreDriverWorkLog.ToString + "*" + CurDriverWorkLog.ToString

    End Function
    ''' <summary>
    ''' Builds and returns a new report rather than filling this instance, so callers must use the
    ''' return value. It returns Nothing when the text has fewer than two asterisk-separated parts,
    ''' when either half fails to parse, or when an exception is logged. Parts beyond the second are
    ''' ignored.
    ''' </summary>
    Public Function FromString(ByVal recstr As String) As ClassDriverWorkReport
        Try
            Dim arry() As String = recstr.Split("*")
            If arry.Length < 2 Then
                Return Nothing
            End If
            Dim PreDriverWorkLog As New ClassDriverWorkLog
            If PreDriverWorkLog.FromString(arry(0)) Then
                Dim CurDriverWorkLog As New ClassDriverWorkLog
                If CurDriverWorkLog.FromString(arry(1)) Then
                    Dim tmp As New ClassDriverWorkReport With {.PreDriverWorkLog = PreDriverWorkLog, .CurDriverWorkLog = CurDriverWorkLog}
                    Return tmp
                End If
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "FromString")
        End Try
        Return Nothing
    End Function

End Class
Public Class ClassDriverWorkLog

    ''' <summary>
    ''' 司机电话
    ''' </summary>
    ''' <returns></returns>
    Public Property driverPhone As String = ""

    ''' <summary>
    ''' 司机IC卡
    ''' </summary>
    ''' <returns></returns>
    Public Property driverIcCard As String = ""

    Public Property simNo As String
    ''' <summary>
    '''  分组
    ''' </summary>
    ''' <returns></returns>
    Public Property groupName As String = ""

    ''' <summary>
    ''' 油量
    ''' </summary>
    ''' <returns></returns>
    Public Property oil As Double

    ''' <summary>
    ''' 里程
    ''' </summary>
    ''' <returns></returns>
    Public Property mile As Double

    ''' <summary>
    ''' 速度
    ''' </summary>
    ''' <returns></returns>
    Public Property speed As Short

    ''' <summary>
    '''  重量
    ''' </summary>
    ''' <returns></returns>
    Public Property weight As Double

    ''' <summary>
    ''' 温度
    ''' </summary>
    ''' <returns></returns>
    Public Property temp As Double

    ''' <summary>
    ''' 标记
    ''' </summary>
    ''' <returns></returns>
    Public Property tag As String = ""

    ''' <summary>
    ''' 纬度
    ''' </summary>
    ''' <returns></returns>
    Public Property lat As Double

    ''' <summary>
    ''' 经度
    ''' </summary>
    ''' <returns></returns>
    Public Property lng As Double

    Public Property DriverName As String = ""

    Public Property VehicleNo As String = ""

    Public Property workState As EnumDriverWorkState

    ''' <summary>
    ''' Defaults to the construction time, so a log that is never parsed still has a date for
    ''' WorkTime to use.
    ''' </summary>
    Public Property createDate As Date = Now

    Public Property driverID As Integer = -1

    Public Property logID As Integer

    Public Property terminalid As String = ""

    Public Property addr As String = ""

    Public Overrides Function ToString() As String
        Return createDate & "," & driverID & "," & DriverName & "," & logID & "," & VehicleNo & "," & workState & "," & lng & "," & lat & "," & terminalid & "," & tag _
            & "," & temp & "," & mile & "," & oil & "," & speed & "," & weight & "," & addr

    End Function


    Public Function FromString(ByVal recStr As String(), ByVal startIndex As Integer) As Boolean
        If startIndex >= recStr.Length Then
            Return False
        End If
        ' VB array bounds are upper indexes, so this array holds Length minus startIndex elements;
        ' with 20 fields and startIndex 4 it receives the 16 items at indexes 4 to 19.
        Dim CopyArry(recStr.Length - startIndex - 1) As String
        Array.Copy(recStr, startIndex, CopyArry, 0, CopyArry.Length)
        Return FromString(CopyArry)
    End Function

    Public Function FromString(ByVal recStr As String) As Boolean
        Dim arry() As String = recStr.Split(",")
        Return FromString(arry)
    End Function

    ''' <summary>
    ''' Arrays under six items are rejected up front, but the reads go up to index 15. An array with
    ''' 6 to 15 items throws at the first missing index, the exception is logged and False is
    ''' returned, with the earlier properties already overwritten.
    ''' </summary>
    Public Function FromString(ByVal recStr As String()) As Boolean
        Try
            If recStr.Length < 6 Then Return False
            Dim i As Integer = 0
            ' This string-to-Date assignment and the later string-to-number ones are implicit
            ' conversions under the current culture, matching how ToString wrote the values; text
            ' that does not convert throws into the catch below.
            createDate = recStr(i)
            i += 1
            driverID = CInt(recStr(i))
            i += 1
            DriverName = recStr(i)
            i += 1
            logID = CInt(recStr(i))
            i += 1
            VehicleNo = recStr(i)
            i += 1
            ' CByte accepts only 0 to 255 before the value is taken as the work state.
            workState = CByte(recStr(i))
            i += 1
            lng = CDbl(recStr(i))
            i += 1
            lat = CDbl(recStr(i))
            i += 1
            terminalid = recStr(i)
            i += 1
            tag = recStr(i)
            i += 1
            temp = recStr(i)
            i += 1
            mile = recStr(i)
            i += 1
            oil = recStr(i)
            i += 1
            speed = recStr(i)
            i += 1
            weight = recStr(i)
            i += 1
            addr = recStr(i)
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetCDWLFromString")
        End Try
        Return False
    End Function

End Class
