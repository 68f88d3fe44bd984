' Converts alarm enum values to and from their member-name strings. For the overspeed alarm the
' speed is appended with a KM/H suffix. Any failure is logged and yields an empty string or the
' enum's default value.
Imports WindowsControlLibrary

Module ModuleAlert

#Region "获取报警类型的中文"
    Public Function GetAlertStr(ByVal alertType As EnumGBAlarm, ByVal alertNumber As String) As String

        Try
            Dim s As String = System.Enum.GetName(GetType(EnumGBAlarm), alertType)
            If alertType = EnumGBAlarm.超速报警 Then
                ' The speed follows the name directly, so an overspeed alarm with alertNumber "80"
                ' gives "超速报警80KM/H；".
                s &= alertNumber & "KM/H；"
            End If
            Return s
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertStr")
        End Try
        Return ""
    End Function

    Public Function GetAlertBitByAlertStr(ByVal alertStr As String) As EnumGBAlarm
        Dim ab As EnumGBAlarm
        Try
            ' Enum.Parse needs an exact member name. On a bad name the exception is logged and ab
            ' is returned as its default value 0.
            ab = System.Enum.Parse(GetType(EnumGBAlarm), alertStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertBitByAlertStr")
        End Try
        Return ab
    End Function
#End Region

End Module
