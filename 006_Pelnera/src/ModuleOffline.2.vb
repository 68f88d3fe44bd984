''' <summary>
''' Serializes a ClassOffline as comma-separated text. With batch right it writes eight fields in
''' fixed order from Vsn through WhoBatch, with Csn fifth; otherwise it writes only
''' "Vsn,OfflineDate".
''' </summary>
Module ModuleOffline
    Public Function GetOfflineStrFromClass(ByVal off As ClassOffline, ByVal hasBatchRight As Boolean) As String
        Dim offstring As String = String.Empty
        If hasBatchRight Then
            With off
                offstring = .Vsn & "," & .OfflineDate & "," & .WhyOffline & "," & .IsBatched _
                    & "," & .Csn & "," & .BatchDate & "," & .BatchDetails & "," & .WhoBatch
            End With
        Else
            With off
                offstring = .Vsn & "," & .OfflineDate
            End With
        End If
        Return offstring
    End Function

End Module
