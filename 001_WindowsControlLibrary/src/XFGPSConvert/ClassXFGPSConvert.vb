' Builds a GPS99 XML message text from a position report in ClassSendMsg, adding the phone number,
' vehicle number, longitude, latitude, heading, speed and a status code one element at a time
' through ClassXFXMLOpr. ConvertForGaldaRex and Convert follow the same steps but convert the
' heading and choose the status differently, so a receiver must know which one produced a message.
' ConvertForGaldaRexBytes wraps the first as UTF-8 bytes and can log the text, and GetStatusString
' supplies the status codes both of them use.
Imports WindowsControlLibrary.XFXML
Imports CommonDll
Imports CommonDll.ClassMyLog

Namespace XFGPSConvert

    ''' <summary>
    ''' 将ClassSendMsg类中的信息转化为消防XML格式
    ''' </summary>
    Public Class ClassXFGPSConvert
        ''' <summary>
        ''' Backed by Byte, with members numbered from 0 in declaration order. Only 到场, 出水 and 返队
        ''' are used below, and only through GetStatusString, so the numbers themselves never reach
        ''' the message.
        ''' </summary>
        Private Enum EnumStatus As Byte
            通知
            待命
            出动
            途中
            到场
            出水
            停水
            返队
            执勤
            驻防

            训练
            加油
            试车
            验收
            公务
            故障
            修理
            保养
            报废
            其他
        End Enum
        Public Function ConvertForGaldaRex(sm As ClassSendMsg, vno As String, sjh As String) As String
            Try
                Dim xmlDoc As New ClassXFXMLOpr

                xmlDoc.Add(EnumXFXMLCommand.MsgType, "GPS99")
                ' CStr(Now) formats the send time in the current culture, so its text depends on
                ' the machine's regional settings.
                xmlDoc.Add(EnumXFXMLCommand.MsgSendTime, CStr(Now))

                ' Left-pads the phone number to 11 characters, e.g. "12345" becomes "00000012345";
                ' longer values pass unchanged, and a Nothing sjh throws, which is logged and
                ' yields String.Empty.
                If sjh.Length < 11 Then
                    sjh = Strings.StrDup(11 - sjh.Length, "0") & sjh
                End If
                xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.SJHM, sjh)
                ' An empty vehicle number falls back to the phone number, already padded.
                If vno.Length = 0 Then
                    vno = sjh
                End If
                xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.CPH, vno)

                xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.X, CStr(sm.MyRecLongtitude))
                xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.Y, CStr(sm.MyRecLatitude))

                Dim tmpAngel As Short = sm.MyRecAngel
                ' Computes (450 - angle) Mod 360: 0 gives 90, 90 gives 0, 180 gives 270 and 270
                ' gives 180. VB Mod keeps the sign of the left operand, so an angle above 450
                ' would give a negative value.
                tmpAngel = CShort((360 - tmpAngel + 90) Mod 360)

                xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.FX, CStr(CInt(tmpAngel)))

                xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.SD, CStr(sm.MyRecSpeed))
                Dim myStatus As String = ""
                ' Every branch adds a CLZT element; a state not listed adds it with an empty
                ' value.
                Select Case sm.IsLoadOn
                    Case EnumLoadOnState.OffSite
                        myStatus = GetStatusString(EnumStatus.到场)
                        xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.CLZT, myStatus)
                    Case EnumLoadOnState.OnSite
                        myStatus = GetStatusString(EnumStatus.出水)
                        xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.CLZT, myStatus)
                    Case EnumLoadOnState.Returning
                        myStatus = GetStatusString(EnumStatus.返队)
                        xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.CLZT, myStatus)
                    Case Else
                        xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.CLZT, myStatus)
                End Select
                Return xmlDoc.GetString
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "ClassXFGPSConvert")
            End Try
            Return String.Empty
        End Function
        ''' <summary>
        ''' Has no Try of its own; a failed conversion returns String.Empty, which becomes an empty
        ''' byte array.
        ''' </summary>
        Public Function ConvertForGaldaRexBytes(sm As ClassSendMsg, vno As String, sjh As String, ByVal writeFile As Boolean) As Byte()
            Dim outsub = ConvertForGaldaRex(sm, vno, sjh)
            If writeFile Then
                ClassMyLog.WriteEntry(outsub)
            End If
            Return System.Text.Encoding.UTF8.GetBytes(outsub)

        End Function

        Public Function Convert(sm As ClassSendMsg, vno As String, sjh As String) As String
            Try
                Dim xmlDoc As New ClassXFXMLOpr

                xmlDoc.Add(EnumXFXMLCommand.MsgType, "GPS99")
                xmlDoc.Add(EnumXFXMLCommand.MsgSendTime, CStr(Now))

                If sjh.Length < 11 Then
                    sjh = Strings.StrDup(11 - sjh.Length, "0") & sjh
                End If
                xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.SJHM, sjh)
                If vno.Length = 0 Then
                    vno = sjh
                End If
                xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.CPH, vno)

                xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.X, CStr(sm.MyRecLongtitude))
                xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.Y, CStr(sm.MyRecLatitude))

                Dim tmpAngel As Short = sm.MyRecAngel
                ' This mapping differs from ConvertForGaldaRex: 0 -> 270, 90 -> 360, 180 -> 90.
                ' Anything reading FX must know which method produced it.
                If tmpAngel > 90 Then
                    tmpAngel = CShort(tmpAngel - 90)
                Else
                    tmpAngel = CShort(270 + tmpAngel)
                End If

                xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.FX, CStr(CInt(tmpAngel)))

                xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.SD, CStr(sm.MyRecSpeed))
                Dim myStatus As String = ""
                ' Unlike ConvertForGaldaRex, Returning is not checked, the power flag decides 出水,
                ' and when neither test holds no CLZT element is added at all.
                If sm.IsLoadOn = EnumLoadOnState.OffSite Then
                    myStatus = GetStatusString(EnumStatus.到场)
                    xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.CLZT, myStatus)
                ElseIf sm.IsPowerOn = EnumIsPowerOn.Yes Then
                    myStatus = GetStatusString(EnumStatus.出水)
                    xmlDoc.Add(EnumXFXMLCommand.MsgContent, EnumXFXMLSubCommand.CLZT, myStatus)
                Else
                    myStatus = ""
                End If

                Return xmlDoc.GetString
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "ClassXFGPSConvert")
            End Try
            Return String.Empty
        End Function
        ''' <summary>
        ''' Maps each status to its fixed code string; a value outside the enum falls through and
        ''' returns an empty string.
        ''' </summary>
        Private Function GetStatusString(status As EnumStatus) As String
            Dim myOut As String = String.Empty
            Select Case status
                Case EnumStatus.保养
                    myOut = "0902"
                Case EnumStatus.报废
                    myOut = "10"
                Case EnumStatus.出动
                    myOut = "03"
                Case EnumStatus.出水
                    myOut = "0303"
                Case EnumStatus.待命
                    myOut = "02"
                Case EnumStatus.到场
                    myOut = "0302"
                Case EnumStatus.返队
                    myOut = "0305"
                Case EnumStatus.公务
                    myOut = "08"
                Case EnumStatus.故障
                    myOut = "09"
                Case EnumStatus.加油
                    myOut = "05"
                Case EnumStatus.其他
                    myOut = "99"
                Case EnumStatus.试车
                    myOut = "06"
                Case EnumStatus.停水
                    myOut = "0304"
                Case EnumStatus.通知
                    myOut = "01"
                Case EnumStatus.途中
                    myOut = "0301"
                Case EnumStatus.修理
                    myOut = "0901"
                Case EnumStatus.训练
                    myOut = "04"
                Case EnumStatus.验收
                    myOut = "07"
                Case EnumStatus.执勤
                    myOut = "0306"
                Case EnumStatus.驻防
                    myOut = "0307"
            End Select
            Return myOut
        End Function
    End Class

End Namespace
