Imports WindowsControlLibrary

Module ModuleAlertReport

#Region "获取Alert对象-静态"
    Public Function GetBasicAlertFromSendStr(ByVal myRecStr() As String) As BasicAlert
        Try
            If myRecStr.Length < 11 Then
                Return Nothing
            End If
            Dim i As Integer = 3
            Dim ba As New BasicAlert
            With ba
                .Vno = myRecStr(i)
                i += 1
                If IsDate(myRecStr(i)) Then
                    .SystemTime = myRecStr(i)
                Else
                    Return Nothing
                End If
                i += 1
                .AlertMsg = myRecStr(i)
                i += 1
                .Speed = CByte(myRecStr(i))
                i += 1
                .Direction = CShort(myRecStr(i))
                i += 1
                .Location = myRecStr(i)
                i += 1
                .PowerOn = CByte(myRecStr(i))
                i += 1
                Functions.BatchLoadOn(.LoadOn, myRecStr(i))
            End With
            Return ba
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function GetZoneAlertFromSendStr(ByVal myRecStr() As String) As ZoneAlert
        Try

            If myRecStr.Length < 15 Then
                Return Nothing
            End If
            Dim i As Integer = 3
            Dim ba As New ZoneAlert
            With ba
                .Vno = myRecStr(i)
                i += 1
                If IsDate(myRecStr(i)) Then
                    .SystemTime = myRecStr(i)
                Else
                    Return Nothing
                End If
                i += 1
                .AlertMsg = myRecStr(i)
                i += 1
                .Speed = CByte(myRecStr(i))
                i += 1
                .Direction = CShort(myRecStr(i))
                i += 1
                .Location = myRecStr(i)
                i += 1
                .PowerOn = CByte(myRecStr(i))
                i += 1
                Functions.BatchLoadOn(.LoadOn, myRecStr(i))
                i += 1
                .ZoneIn = CBool(myRecStr(i))
                i += 1
                .ZoneOut = CBool(myRecStr(i))
                i += 1
                .ZoneStayTime = CInt(myRecStr(i))
                i += 1
                .ZoneTimeOut = CBool(myRecStr(i))
            End With
            Return ba
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#End Region

End Module
