''' <summary>
''' Converts between alarm enum values and text. GetAlertStr returns the member's name; for
''' over-speed it appends the given number and "KM/H；", so "80" yields the name followed by
''' "80KM/H；". GetAlertBitByAlertStr parses a name back to the enum. Both log any exception.
''' GetAlertStr then returns an empty string, and the parser falls through to the enum's default
''' value.
''' </summary>
Module ModuleAlert
    Function GetAlertStr(ByVal alertType As WindowsControlLibrary.EnumGBAlarm, ByVal alertNumber As String) As String
        Try
            Dim myreStr As String = [Enum].GetName(GetType(WindowsControlLibrary.EnumGBAlarm), alertType)
            If alertType = WindowsControlLibrary.EnumGBAlarm.Alarm_Over_Speed Then
                myreStr = myreStr & alertNumber & "KM/H；"
            End If

            Return myreStr
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAlertStr")
        End Try
        Return ""
    End Function
    Function GetAlertBitByAlertStr(ByVal alertStr As String) As WindowsControlLibrary.EnumGBAlarm
        Try
            Return [Enum].Parse(GetType(WindowsControlLibrary.EnumGBAlarm), alertStr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAlertBitByAlertStr")
        End Try
    End Function

End Module
