Imports WindowsControlLibrary

Partial Public Class FormRegVehicleInfo

    ''' <summary>
    ''' The record travels as comma-separated fields ended by ";" (FormatVehicleInfoToStr), so a
    ''' comma or semicolon typed in a text field is replaced by its full-width form before it is sent.
    ''' </summary>
    Friend Shared Sub ReplaceStrInVehicleInfo(ByVal v As ClassVehicleInfo)
        For Each p As Reflection.PropertyInfo In GetType(ClassVehicleInfo).GetProperties()
            If p.PropertyType Is GetType(String) AndAlso p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0 Then
                Dim s As String = CStr(p.GetValue(v, Nothing))
                If s IsNot Nothing AndAlso (s.Contains(",") OrElse s.Contains(";")) Then
                    p.SetValue(v, s.Replace(",", "，").Replace(";", "；"), Nothing)
                End If
            End If
        Next
    End Sub
End Class
