''' <summary>
''' Fills a checklist with the EnumGBAlarm names, then turns the checked ones into "//"-prefixed
''' numeric values and passes them to FrmPosition, shown with FrmMain as owner.
''' </summary>
Public Class FormAlertTypeSelect

    Private Sub ButtonSelectAlert_Click(sender As Object, e As EventArgs) Handles ButtonSelectAlert.Click
        Try
            Dim s As String = String.Empty
            For Each item As String In CheckedListBoxMain.CheckedItems
                Dim i As WindowsControlLibrary.EnumGBAlarm = ModuleAlert.GetAlertBitByAlertStr(item)
                ' For checked items that map to 3 and 5, s becomes "//3//5".
                s &= "//" & CUInt(i)
            Next
            ' If nothing is checked, FrmPosition is not shown.
            If s.Length > 0 Then
                With FrmPosition
                    .AlertSelected = s
                    .Show(FrmMain)
                End With
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonSelectAlert_Click")
        End Try
        ' Runs even after a logged exception, so the form always closes.
        Me.Close()
    End Sub

    Private Sub FormAlertTypeSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim names() As String = [Enum].GetNames(GetType(WindowsControlLibrary.EnumGBAlarm))
            With CheckedListBoxMain.Items
                .Clear()
                .AddRange(names)
            End With
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "FormAlertTypeSelect_Load")
        End Try
    End Sub
End Class
