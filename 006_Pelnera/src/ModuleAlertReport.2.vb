''' <summary>
''' Builds BasicAlert and ZoneAlert objects from a split message whose data starts at index 3. The
''' fields come in a fixed order: vehicle number, time, message, speed, direction, location, power
''' flag and load data, with the load data passed to Functions.BatchLoadOn. ZoneAlert then reads
''' four more zone fields. The length checks match the last index read: 11 elements (indexes 3–10)
''' for a basic alert and 15 (3–14) for a zone alert, so a 10-element array returns Nothing. Nothing
''' is also returned when IsDate rejects the time field or when any assignment throws, because the
''' exception is swallowed without logging.
''' </summary>
Module ModuleAlertReport

    Public Function GetBasicAlertFromSendStr(ByVal myRecStr() As String) As BasicAlert
        Try
            If myRecStr.Length < 3 + 8 Then
                Return Nothing
            End If
            Dim myIndex As Integer = 3
            Dim myAlert As New BasicAlert
            With myAlert

                .Vno = myRecStr(myIndex)
                myIndex += 1
                If IsDate(myRecStr(myIndex)) Then
                    .SystemTime = myRecStr(myIndex)

                Else
                    Return Nothing
                End If
                myIndex += 1
                .AlertMsg = myRecStr(myIndex)

                myIndex += 1
                .Speed = myRecStr(myIndex)
                myIndex += 1
                .Direction = myRecStr(myIndex)
                myIndex += 1
                .Location = myRecStr(myIndex)
                myIndex += 1
                .PowerOn = myRecStr(myIndex)
                myIndex += 1
                Functions.BatchLoadOn(myAlert.LoadOn, myRecStr(myIndex))
            End With
            Return myAlert
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    Public Function GetZoneAlertFromSendStr(ByVal myRecStr() As String) As ZoneAlert
        Try
            If myRecStr.Length < 3 + 12 Then
                Return Nothing
            End If
            Dim myIndex As Integer = 3
            Dim myAlert As New ZoneAlert
            With myAlert
                .Vno = myRecStr(myIndex)
                myIndex += 1
                If IsDate(myRecStr(myIndex)) Then
                    .SystemTime = myRecStr(myIndex)

                Else
                    Return Nothing
                End If
                myIndex += 1
                .AlertMsg = myRecStr(myIndex)

                myIndex += 1
                .Speed = myRecStr(myIndex)
                myIndex += 1
                .Direction = myRecStr(myIndex)
                myIndex += 1
                .Location = myRecStr(myIndex)
                myIndex += 1
                .PowerOn = myRecStr(myIndex)
                myIndex += 1
                Functions.BatchLoadOn(myAlert.LoadOn, myRecStr(myIndex))
                myIndex += 1
                .ZoneIn = myRecStr(myIndex)
                myIndex += 1
                .ZoneOut = myRecStr(myIndex)
                myIndex += 1
                .ZoneStayTime = myRecStr(myIndex)
                myIndex += 1
                .ZoneTimeOut = myRecStr(myIndex)


            End With
            Return myAlert
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
End Module
