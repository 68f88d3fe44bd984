' Builds a ClassOffline from a split record whose first two fields are skipped. With batch rights
' it reads eight consecutive fields and sets Vno from the argument. Without batch rights it reads
' only Vsn and OfflineDate.
Imports WindowsControlLibrary

Module ModuleBatchAlert

    Public Function GetClassOfflineFromStr(ByVal myRecStr() As String, _
                                           ByVal hasBatchRight As Boolean, _
                                           ByVal vno As String) As ClassOffline
        Dim i As Integer
        Dim c As New ClassOffline
        ' Fields start at index 2. The batch branch reads indices 2 through 9, so myRecStr needs
        ' at least 10 elements. The other branch needs at least 4 elements.
        i = 2
        If hasBatchRight Then
            With c
                .Vsn = myRecStr(i)
                i += 1
                .OfflineDate = myRecStr(i)
                i += 1
                .WhyOffline = myRecStr(i)
                i += 1
                ' A string is assigned to the flag here, so the field at index 5 must be
                ' convertible to Boolean, or the conversion throws.
                .IsBatched = myRecStr(i)
                i += 1
                .Username = myRecStr(i)
                i += 1
                .BatchDate = myRecStr(i)
                i += 1
                .BatchDetails = myRecStr(i)
                i += 1
                .WhoBatch = myRecStr(i)
                .Vno = vno
            End With
            Return c
        Else
            ' In this branch Vno and all batch fields keep their defaults.
            With c
                .Vsn = myRecStr(i)
                i += 1
                .OfflineDate = myRecStr(i)
            End With
        End If
        Return c
    End Function
End Module
