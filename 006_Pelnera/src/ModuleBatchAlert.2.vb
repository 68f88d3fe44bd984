''' <summary>
''' Fills a ClassOffline from split fields starting at index 2. With batch right it reads eight
''' consecutive fields (indexes 2–9) and sets Vno from the argument. Without it, only Vsn and
''' OfflineDate are read, and Vno stays unset. There is no length check, so a short array throws to
''' the caller.
''' </summary>
Module ModuleBatchAlert
    Public Function GetClassOfflineFromStr(ByVal myRecStr() As String, ByVal hasBatchRight As Boolean, ByVal vno As String) As ClassOffline
        Dim myOffline As New ClassOffline
        Dim myIndex As Integer = 2

        If hasBatchRight Then

            With myOffline
                .Vsn = myRecStr(myIndex)
                myIndex += 1
                .OfflineDate = myRecStr(myIndex)
                myIndex += 1
                .WhyOffline = myRecStr(myIndex)
                myIndex += 1
                .IsBatched = myRecStr(myIndex)
                myIndex += 1
                .Username = myRecStr(myIndex)
                myIndex += 1
                .BatchDate = myRecStr(myIndex)
                myIndex += 1
                .BatchDetails = myRecStr(myIndex)
                myIndex += 1
                .WhoBatch = myRecStr(myIndex)
                .Vno = vno
            End With
        Else
            With myOffline
                .Vsn = myRecStr(myIndex)
                myIndex += 1
                .OfflineDate = myRecStr(myIndex)
            End With
        End If
        Return myOffline
    End Function
End Module
