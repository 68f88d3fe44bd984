''' <summary>
''' GetDTSendStr joins Vsn, Distance, TipsInfo and IsBatched with commas. GetDtFromSendmsg fills a
''' DistanceTips from a ClassSendMsg, mapping fields such as the received byte total to Distance and
''' the remote host IP to TipsInfo.
''' </summary>
Module ModuleDistanceTips
    Public Function GetDTSendStr(ByVal dt As DistanceTips) As String
        Dim mySt As String = String.Empty
        With dt
            mySt = .Vsn & "," & .Distance & "," & .TipsInfo & "," & .IsBatched
        End With
        Return mySt
    End Function
    Public Function GetDtFromSendmsg(ByVal sendMsg As WindowsControlLibrary.ClassSendMsg) As DistanceTips
        Dim myDt As New DistanceTips
        With myDt
            .Distance = sendMsg.MyRecBytesTotal
            .TipsInfo = sendMsg.MyRemoteHostIP
            .IsBatched = sendMsg.IsPowerOn
            .BatchTime = sendMsg.MyRecDate
            .IsPhoneTips = sendMsg.IsLoadOn
            .Tid = sendMsg.MyTerminalID
        End With
        Return myDt
    End Function
End Module
