' Serializes a ClassOffline into a comma-separated line: eight fields with batch rights, otherwise
' only Vsn and OfflineDate.
Imports WindowsControlLibrary

Module ModuleOffline
    Public Function GetOfflineStrFromClass(ByVal off As ClassOffline, ByVal hasBatchRight As Boolean) As String
        Dim s As String = String.Empty
        If hasBatchRight Then
            With off
                ' The fifth field written is Csn, while GetClassOfflineFromStr reads the field at
                ' the matching position into Username.
                s = .Vsn & "," _
                    & .OfflineDate & "," _
                    & .WhyOffline & "," _
                    & .IsBatched & "," _
                    & .Csn & "," _
                    & .BatchDate & "," _
                    & .BatchDetails & "," _
                    & .WhoBatch
            End With
        Else
            With off
                s = .Vsn & "," _
                    & .OfflineDate
            End With
        End If

        Return s
    End Function
End Module
