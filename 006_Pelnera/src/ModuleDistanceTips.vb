' Serializes a DistanceTips into a four-field comma-separated string: Vsn, Distance, TipsInfo,
' IsBatched. It also rebuilds one from a ClassSendMsg whose fields are reused: the byte total
' carries the distance, the remote host IP the tip text, and the power and load flags the batched
' and phone-tip flags.
Imports WindowsControlLibrary

Module ModuleDistanceTips

    Public Function GetDTSendStr(ByVal dt As DistanceTips) As String
        Dim r As String = String.Empty
        With dt
            r = .Vsn & "," _
                & .Distance & "," _
                & .TipsInfo & "," _
                & .IsBatched
        End With
        Return r
    End Function

    Public Function GetDtFromSendmsg(ByVal sendMsg As ClassSendMsg) As DistanceTips
        Dim dt As New DistanceTips
        With dt
            ' CSng and CBool throw if the carried values cannot be converted.
            .Distance = CSng(sendMsg.MyRecBytesTotal)
            .TipsInfo = sendMsg.MyRemoteHostIP
            .IsBatched = CBool(sendMsg.IsPowerOn)
            .BatchTime = sendMsg.MyRecDate

            .IsPhoneTips = CBool(sendMsg.IsLoadOn)
            .Tid = sendMsg.MyTerminalID
        End With
        Return dt
    End Function
End Module
