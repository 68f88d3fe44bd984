Imports NetLibrary.ModulePacket
Imports NetLibrary.Mapx
Imports CommonDll.ModulePublic
Public Class ClassBatchUdpLocinfo

  Public Event recEntirePacket(ByVal o As Object, locInfo As ClassLocInfo)

  Public Event recLocRequest(ByVal o As Object, locInfo As ClassLocInfo, ip As String, port As Integer)

  ''' <summary>
  ''' Builds the 12-byte reply: AA, 01, 09, the result code, then longitude and latitude, each
  ''' scaled by 1,000,000 into a 32-bit integer, e.g. 116.397 becomes 116397000. Longitude is
  ''' written before latitude, the reverse of the record order that BatchEntirePacket reads. Any
  ''' exception, such as a scaled value beyond Int32 range, is logged and Nothing is returned.
  ''' </summary>
  Public Function GetSendResultBytes(hasResult As EnumAddrResult, lng As Double, lat As Double) As Byte()
    Try
      Dim bs(11) As Byte
      Dim j As Byte = 0
      bs(j) = &HAA
      j += 1
      bs(j) = &H1
      j += 1
      bs(j) = &H9
      j += 1
      bs(j) = CType(hasResult, Byte)
      j += 1
      Dim ibs As Byte() = ConvertInt32ToArray(CInt(lng * 1000000))
      Array.Copy(ibs, 0, bs, j, ibs.Length)
      j = CType(j + ibs.Length, Byte)
      ibs = ConvertInt32ToArray(CInt(lat * 1000000))
      Array.Copy(ibs, 0, bs, j, ibs.Length)
      Return bs
    Catch ex As Exception
      CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetSendResultBytes")
    End Try
    Return Nothing
  End Function

  ''' <summary>
  ''' 批量包读法
  ''' 首字节须为 AA；指令 01 拆出整批包并继续处理剩余数据，指令 02 为基站查询请求
  ''' </summary>
  Public Sub BatchUdpLocInfo(recBytes As Byte(), ip As String, port As Integer)
    Try
      ' Each pass handles one packet at the start of recBytes. Only command 1 loops, by replacing
      ' recBytes with the bytes left after its packet. An empty or short array throws inside the
      ' Try and is only logged.
      Do
        If recBytes(0) <> &HAA Then
          '不是合法的第一个数值
          Exit Sub
        End If

        Dim i As Integer = 2
        Dim cmd = recBytes(1)
        Select Case cmd
          Case 1
            Dim allLength = GetShortFromByteArray(recBytes, i)
            ' The length field counts everything from offset 2, so a packet occupies 2 + allLength
            ' bytes. For example, allLength 42 in a 50-byte buffer gives a 44-byte packet and
            ' leaves 6 bytes for the next pass. With too few bytes, processing ends and the buffer
            ' is dropped.
            If recBytes.Length < allLength + i Then
              Exit Sub
            End If
            i += 2
            Dim fbs As Byte() = New Byte(2 + allLength - 1) {}
            Array.Copy(recBytes, 0, fbs, 0, fbs.Length)
            i = i + allLength
            BatchEntirePacket(fbs, ip, port)
            Dim lbs As Byte() = New Byte(recBytes.Length - fbs.Length - 1) {}
            Array.Copy(recBytes, fbs.Length, lbs, 0, lbs.Length)
            If lbs.Length > 0 Then
              recBytes = lbs
              Continue Do
            End If
          Case 2
            ' Request layout: one byte at offset 2 that is read but not used, MCC at 3, MNC at 5,
            ' LocSub at 6 and LocCell at 8.
            Dim phoneNumber = recBytes(i)
            i += 1
            Dim MCC As Integer = GetShortFromByteArray(recBytes, i)
            i += 2
            Dim MNC = recBytes(i)
            i += 1
            Dim iLocSub = GetShortFromByteArray(recBytes, i)
            i += 2
            Dim iLocCell = GetShortFromByteArray(recBytes, i)
            i += 2
            Dim locinfo As New ClassLocInfo
            locinfo.mnc = CType(MNC, EnumChinaTelcom)
            locinfo.CurrentTime = Now
            locinfo.ILocCell = iLocCell
            locinfo.ILocSub = iLocSub
            locinfo.LocOpr = EnumLocOpr.查询基站信息
            locinfo.MCC = MCC
            ' The whole buffer is sent as the sender, and ip and port are passed so a handler can
            ' address a reply.
            RaiseEvent recLocRequest(recBytes, locinfo, ip, port)
          Case Else
            CommonDll.ClassMyLog.WriteEntry("收到未知数据：" & BitConverter.ToString(recBytes))
        End Select
        Exit Do
      Loop
    Catch ex As Exception
      CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchUdpLocInfo")
    End Try
  End Sub

  ''' <summary>
  ''' 整批包的处理
  ''' </summary>
  Public Sub BatchEntirePacket(entirePacket As Byte(), ip As String, port As Integer)
    Try
      Dim i As Integer = 2
      ' Layout: length at 2 (unused here), record count at 4, MCC at 5, MNC at 7, then 12-byte
      ' records from offset 8: LocSub, LocCell, then latitude and longitude as 32-bit millionths.
      ' Three records need 44 bytes.
      Dim allLength As UInt16 = GetShortFromByteArray(entirePacket, i)
      i += 2
      Dim iLocNum As Byte = entirePacket(i)
      i += 1
      Dim MCC = GetShortFromByteArray(entirePacket, i)
      i += 2
      Dim MNC As EnumChinaTelcom = entirePacket(i)
      i += 1
      For iCurBatch As Integer = 0 To iLocNum - 1
        Dim iLocSub = GetShortFromByteArray(entirePacket, i)
        i += 2
        Dim iLocCell = GetShortFromByteArray(entirePacket, i)
        i += 2
        ' Single keeps only about seven significant digits, so a value such as 39.123456 may lose
        ' its last digit.
        Dim lat = CType(GetInt32FromByteArray(entirePacket, i) / 1000000, Single)
        i += 4
        Dim lng = CType(GetInt32FromByteArray(entirePacket, i) / 1000000, Single)
        i += 4
        Dim locinfo As New ClassLocInfo
        locinfo.mnc = MNC
        locinfo.CurrentTime = Now
        locinfo.ILocCell = iLocCell
        locinfo.ILocSub = iLocSub
        locinfo.Lat = lat
        locinfo.Lng = lng
        locinfo.LocOpr = EnumLocOpr.无
        locinfo.MCC = MCC
        ' One event is raised per record, all sharing MCC, MNC and the packet as sender. A
        ' truncated packet throws partway through, after the earlier records were already raised.
        RaiseEvent recEntirePacket(entirePacket, locinfo)
      Next
    Catch ex As Exception
      CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchEntirePacket")
    End Try

  End Sub
End Class
