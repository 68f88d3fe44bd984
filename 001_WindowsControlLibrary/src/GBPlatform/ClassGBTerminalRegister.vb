' Builds and parses the body of a terminal registration message and of its reply.
' ClassGBTerminalRegister writes a fixed 37-byte head followed by the plate text in ToBytes.
' FromBytes reads the same fields back, but picks the widths of the model and terminal-id fields
' from the message version and the body length. ClassGBTerminalRegisterAck holds the reply: a
' serial number, a result code and, on success, a password that takes the rest of the body. The
' ToBytes and FromBytes methods catch their exceptions, log them and return Nothing or False.
Imports System.Text
Imports CommonDll
Imports System.Xml.Serialization
Imports NetLibrary
Namespace GBPlatform
Public Class ClassGBTerminalRegister
    Public Property SYID As UInt16
    Public Property XYID As UInt16
    Public Property ManufacturerID As String
    Public Property TerminalModel As String
    Public Property Terminalid As String
    Public Property CarColor As ModuleEnum.EnumPlateColor
    Public Property CarNo As String

    Public Property SimCard As String

    Public Overrides Function ToString() As String
        Return String.Format(".CarColor:{0}, .CarNo:{1}, .ManufacturerID:{2}, .SimCard:{3}, .SYID:{4}, .Terminalid:{5}, .TerminalModel:{6}, .XYID:{7}", Me.CarColor, Me.CarNo, Me.ManufacturerID, Me.SimCard, Me.SYID, Me.Terminalid, Me.TerminalModel, Me.XYID)
    End Function

    ''' <summary>
    ''' Layout: SYID and XYID take 2 bytes each, high byte first. Then come 5-, 20- and 7-byte text
    ''' fields, one colour byte and the plate, so the plate starts at offset 37. With isCombin the
    ''' SIM number follows the plate after a comma. For example, a plate text whose GBK encoding is
    ''' 6 bytes gives a 43-byte array.
    ''' </summary>
    Public Function ToBytes(isCombin As Boolean) As Byte()
        Try

            Dim myIndex As Integer = 0
            Dim carNoTmp As String = Me.CarNo
            If isCombin Then
                carNoTmp += "," + Me.SimCard
            End If
            Dim carNoByte As Byte()
            carNoByte = System.Text.Encoding.GetEncoding("GBK").GetBytes(carNoTmp)
            ' The size comes from the GBK byte count of the plate text, not from its character
            ' count.
            Dim tmpByte(37 + (carNoByte.Length - 1)) As Byte '新增一个字节存放颜色，上边定义是从0开始，所以实际长度应该再+1

            ' For SYID 0x1234 this writes 0x12 and then 0x34.
            tmpByte(myIndex) = (Me.SYID >> 8) And 255
            myIndex += 1
            tmpByte(myIndex) = Me.SYID And 255
            myIndex += 1

            tmpByte(myIndex) = (Me.XYID >> 8) And 255
            myIndex += 1
            tmpByte(myIndex) = Me.XYID And 255
            myIndex += 1

            Dim tmp As Byte() = ModuleString.ConvertStringToArray(Me.ManufacturerID, 5)
            Array.Copy(tmp, 0, tmpByte, myIndex, tmp.Length)
            myIndex += 5
            tmp = ModuleString.ConvertStringToArray(Me.TerminalModel, 20)
            Array.Copy(tmp, 0, tmpByte, myIndex, tmp.Length)
            myIndex += 20
            tmp = ModuleString.ConvertStringToArray(Me.Terminalid, 7)
            Array.Copy(tmp, 0, tmpByte, myIndex, tmp.Length)
            myIndex += 7


            tmpByte(myIndex) = Me.CarColor
            myIndex += 1

            tmp = ModuleString.ConvertStringToArray(carNoTmp)
            Array.Copy(tmp, 0, tmpByte, myIndex, tmp.Length)

            Return tmpByte
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConvertToBytes")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the fields in the same order ToBytes writes them, but the widths depend on the layout.
    ''' Version 0 bodies under 37 bytes use an 8-byte model, which puts the colour at offset 24.
    ''' Other version 0 bodies use a 20-byte model, with the colour at 36. Any other version uses
    ''' 30-byte model and terminal-id fields, with the colour at 69. SimCard is taken from the
    ''' message header, not the body, and entirePacket is only used for the hex dump in the error
    ''' log.
    ''' </summary>
    Public Function FromBytes(ByVal mc As ClassGBMsgContent, isWriteLog As Boolean, entirePacket As Byte()) As Boolean
        Try
            ' 25 is the smallest body the short version 0 layout can use: a 24-byte head plus the
            ' colour byte.
            If mc.Msgbody.Length < 25 Then Return False
            Dim myIndex As Integer = 0
            Me.SYID = ModulePacket.GetWordFromByte(mc.Msgbody, myIndex)
            myIndex += 2
            Me.XYID = ModulePacket.GetWordFromByte(mc.Msgbody, myIndex)
            myIndex += 2
            Me.ManufacturerID = ModuleString.GetStringFromByteArray(mc.Msgbody, 5, myIndex)
            myIndex += 5
            If mc.ver = 0 Then
                If mc.Msgbody.Length < 37 Then
                    Me.TerminalModel = ModuleString.GetStringFromByteArray(mc.Msgbody, 8, myIndex)
                    myIndex += 8
                    Me.Terminalid = ModuleString.GetStringFromByteArray(mc.Msgbody, 7, myIndex)
                    myIndex += 7
                Else
                    Me.TerminalModel = ModuleString.GetStringFromByteArray(mc.Msgbody, 20, myIndex)
                    myIndex += 20
                    Me.Terminalid = ModuleString.GetStringFromByteArray(mc.Msgbody, 7, myIndex)
                    myIndex += 7
                End If


            Else
                Me.TerminalModel = ModuleString.GetStringFromByteArray(mc.Msgbody, 30, myIndex)
                myIndex += 30
                Me.Terminalid = ModuleString.GetStringFromByteArray(mc.Msgbody, 30, myIndex)
                myIndex += 30
            End If

            Me.CarColor = CType(mc.Msgbody(myIndex), ModuleEnum.EnumPlateColor)
            myIndex += 1
            ' The plate is every byte after the colour byte; no length prefix or terminator is
            ' read.
            Me.CarNo = ModuleString.GetStringFromByteArray(mc.Msgbody, mc.Msgbody.Length - myIndex, myIndex)
            Me.SimCard = mc.SimCard
            If isWriteLog Then
                ClassMyLog.WriteEntry(String.Format("TerminalRegister:{0},mc:{1}", Me.ToString, mc.ToString))
            End If

            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTerminalRegister:" & BitConverter.ToString(entirePacket))

        End Try
        Return False
    End Function
End Class

Public Class ClassGBTerminalRegisterAck
    Public Property SerialNo As UInt16

    Public Property Result As EnumTerminalRegisterACKResult

    Public Property Pwd As String

    ''' <summary>
    ''' Parses a reply as a 2-byte serial, a 1-byte result and then Pwd from all remaining bytes. A
    ''' body shorter than 3 bytes fails on the indexing, ends in the Catch and returns False.
    ''' </summary>
    Public Function FromBytes(ByVal mc As ClassGBMsgContent) As Boolean
        Dim myIndex As Integer = 0
        Try
            Me.SerialNo = ModulePacket.GetWordFromByte(mc.Msgbody, myIndex)
            myIndex += 2
            Me.Result = CType(mc.Msgbody(myIndex), EnumTerminalRegisterACKResult)
            myIndex += 1
            Me.Pwd = ModuleString.GetStringFromByteArray(mc.Msgbody, mc.Msgbody.Length - myIndex, myIndex)

            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetNormalAck")
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Only a success result carries the password. Success gives 3 bytes plus the password bytes,
    ''' so a 6-byte password gives 9 bytes. Any other result gives exactly the serial high byte, the
    ''' serial low byte and the result.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Try
            Dim myIndex As Integer = 0
            If Result = EnumTerminalRegisterACKResult.成功 Then
                Dim pwdBytes As Byte() = ModuleString.ConvertStringToArray(Me.Pwd)
                Dim tmpByte(3 + (pwdBytes.Length - 1)) As Byte

                tmpByte(myIndex) = (Me.SerialNo >> 8) And 255
                myIndex += 1
                tmpByte(myIndex) = Me.SerialNo And 255
                myIndex += 1

                tmpByte(myIndex) = Me.Result
                myIndex += 1

                Array.Copy(pwdBytes, 0, tmpByte, myIndex, pwdBytes.Length)

                Return tmpByte
            Else
                Dim tmpByte(2) As Byte

                tmpByte(myIndex) = (Me.SerialNo >> 8) And 255
                myIndex += 1
                tmpByte(myIndex) = Me.SerialNo And 255
                myIndex += 1

                tmpByte(myIndex) = Me.Result

                Return tmpByte
            End If


        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetNormalAck")
        End Try
        Return Nothing
    End Function

End Class


End Namespace
