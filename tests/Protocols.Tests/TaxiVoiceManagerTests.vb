Imports System.Net
Imports NetLibrary
Imports WindowsControlLibrary
Imports WindowsControlLibrary.Voice

''' <summary>
''' The taxi voice server (Voice.ClassTaxiVoiceManager) over loopback TCP: a call box on channel 255
''' uploads a passenger's voice call, the drivers' terminals on the company's other channels get it,
''' a driver takes it and the passenger gets the call SMS through the company's SMS provider.
''' Terminal to server: 7E, command, terminal id BCD[10], user (company) id BCD[5], channel, length
''' WORD, content, 7F; server to terminal: 7E, command, result, length WORD, content, 7F. The
''' company and the vehicle come from the database.
''' </summary>
Public Class TaxiVoiceManagerTests
    Const Company As String = "3302000001"
    Const DriverTid As String = "00000000013900000081"
    Const BoxTid As String = "00000000013900000082"
    Const Passenger As String = "13800000083"
    Const Vno As String = "浙A54321"

    ''' <summary>
    ''' Builds a frame from terminal to server. The 20-digit terminal ids and the 10-digit company
    ''' id fill BCD[10] and BCD[5] at two digits a byte. The channel tells the drivers' terminals
    ''' (1) apart from the call box (255).
    ''' </summary>
    Private Shared Function Pack(cmd As EnumVoiceCmd, tid As String, channel As Byte, content As Byte()) As Byte()
        Return Cat({&H7E, CByte(cmd)}, Bcd(tid), Bcd(Company), {channel}, W(content.Length), content, {&H7F})
    End Function

    ''' <summary>The result and content of the next frame with the given command that reaches the terminal (others are skipped).</summary>
    Private Shared Function Await(link As LoopbackLink, ByRef consumed As Integer, cmd As EnumVoiceCmd) As Tuple(Of EnumVoiceCmdResult, Byte())
        ' One deadline covers the whole search, so frames of other commands that keep arriving
        ' can't hold the test past 15 seconds.
        Dim until As Date = Now.AddSeconds(15)
        While Now < until
            ' The buffer is indexed from the start of the link's traffic, offset by consumed. So
            ' the request asks for at least the six fixed bytes of the next frame: 7E, command,
            ' result, two length bytes and 7F.
            Dim b = link.Receive(consumed + 6, 200)
            ' Parses every complete frame already in the buffer. A frame whose content has not
            ' fully arrived leaves the loop, and the outer loop receives again.
            While b.Length >= consumed + 6 AndAlso b.Length >= consumed + 6 + b(consumed + 3) * 256 + b(consumed + 4)
                ' The content length is read high byte first. For example, bytes 00 05 give 5, so
                ' the frame spans 11 bytes.
                Dim len As Integer = b(consumed + 3) * 256 + b(consumed + 4)
                Dim frame = Tuple.Create(CType(b(consumed + 2), EnumVoiceCmdResult), b.Skip(consumed + 5).Take(len).ToArray)
                Dim frameCmd = b(consumed + 1)
                ' Skipped frames advance the offset too. Because consumed is ByRef, each link's
                ' counter resumes after the last frame seen, and no frame is ever read twice.
                consumed += 6 + len
                If frameCmd = cmd Then Return frame
            End While
        End While
        ' Naming the awaited command shows which step of the exchange never came.
        Throw New TimeoutException(cmd.ToString)
    End Function

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub CallBoxVoiceReachesDriver_DriverTakesIt_PassengerGetsTheSms(type As ModuleSql.EnumDatabaseType)
        ' The gateway listener stands in for the company's SMS provider, and the two links carry
        ' the driver's and the call box's TCP traffic.
        Using db As New TaxiDatabase(type), driver As New LoopbackLink, box As New LoopbackLink, gateway As New HttpListener
            db.Execute("DELETE FROM taxiCompanyInfo WHERE companyID=@p0", Company)
            ' isSendSms lets the taxi call send an SMS. The company name and the service phone
            ' 96000 reappear as the last two fields of the SMS text.
            db.Execute("INSERT INTO taxiCompanyInfo (companyID, companyName, servicePhone, isEnable, isSendSms) VALUES (@p0, @p1, @p2, @p3, @p4)", Company, "Taxi", "96000", True, True)
            ' Vehicles are keyed by the last 12 digits of the terminal id: "00000000013900000081"
            ' gives "013900000081".
            db.Execute("DELETE FROM Vehicle WHERE TerminalID=@p0", Right(DriverTid, 12))
            db.Execute("INSERT INTO Vehicle (TerminalID, VehicleNO, Owner, OwnerMobileTelephone, VehicleEnableState) VALUES (@p0, @p1, @p2, @p3, @p4)",
                       Right(DriverTid, 12), Vno, "Li", "13900000081", True)

            ' the SMS gateway of the company's provider (皓星通: the Soltetix gateway's first address)
            Dim free As New Sockets.TcpListener(IPAddress.Loopback, 0)
            ' Binding to port 0 makes the system pick a free port. The listener is stopped right
            ' away so the HTTP listener can take that port.
            free.Start()
            Dim port As Integer = CType(free.LocalEndpoint, IPEndPoint).Port
            free.Stop()
            gateway.Prefixes.Add($"http://127.0.0.1:{port}/")
            gateway.Start()
            ' Points the SMS gateway address setting at the local listener.
            TaxiDatabase.SetSetting("appSoltetixSmsAddr", $"http://127.0.0.1:{port}")
            Dim sms As Specialized.NameValueCollection = Nothing
            ' Only one request is served, since BeginGetContext is not called again. Its query
            ' string is kept for the checks on mobile and content.
            gateway.BeginGetContext(Sub(ar)
                                        Dim c = gateway.EndGetContext(ar)
                                        sms = c.Request.QueryString
                                        ' A canned success reply in the provider's XML form, with
                                        ' a content length so the client reads it to the end.
                                        Dim answer = Text.Encoding.UTF8.GetBytes("<returnsms><returnstatus>Success</returnstatus><message>ok</message><remainpoint>9</remainpoint><taskID>1</taskID><successCounts>1</successCounts></returnsms>")
                                        c.Response.ContentLength64 = answer.Length
                                        c.Response.OutputStream.Write(answer, 0, answer.Length)
                                        c.Response.Close()
                                    End Sub, Nothing)

            ' The four placeholders of this template match the four comma-separated fields of the
            ' SMS content asserted below: owner phone, vehicle number, company name, service
            ' phone.
            Dim manager As New ClassTaxiVoiceManager(False, "{1},{3},{4},{5}")
            ' Loads the manager's company data from the database before any frame arrives.
            manager.INitZipCode(db.DbStr)
            ' The event is set when the manager raises SendTaxiCallSms, so the test can wait for
            ' the SMS without polling.
            Dim ackVno As String = Nothing, smsSent As New Threading.ManualResetEventSlim
            AddHandler manager.RecDriverAck, Sub(o, tid, v, dp, index, cid, callPhone, addr, cs, lng, lat) ackVno = v
            AddHandler manager.SendTaxiCallSms, Sub(o, callPhone, tid, v, dp, addr, cname, r, index, cid, text, cs, lng, lat) smsSent.Set()
            ' Every frame is handed to BatchRec with that terminal's connection, the SMS account
            ' and the database. Replies come back over the same link.
            Dim host = Sub(link As LoopbackLink, p As Byte()) manager.BatchRec(p, link.Itcp, False, False, Nothing, 1, "acc", "pwd", "", db.DbStr, EnumSmsProvider.皓星通, "")
            ' Separate offsets per link, because Await reads each link's traffic from its start.
            Dim dSeen, bSeen As Integer

            ' The driver logs in on channel 1 and the box on channel 255. The call box's voice
            ' only reaches terminals on the company's other channels.
            host(driver, Pack(EnumVoiceCmd.登陆, DriverTid, 1, {}))
            Assert.Equal(EnumVoiceCmdResult.成功, Await(driver, dSeen, EnumVoiceCmd.登陆确认).Item1)
            host(box, Pack(EnumVoiceCmd.登陆, BoxTid, 255, {}))
            Assert.Equal(EnumVoiceCmdResult.成功, Await(box, bSeen, EnumVoiceCmd.登陆确认).Item1)

            ' the box asks to upload the passenger's call (source, channel, index, phone), uploads the voice, ends it
            Dim phone = Cat({CByte(Passenger.Length)}, Text.Encoding.ASCII.GetBytes(Passenger))
            Dim src As Byte = EnumAccessDeviceType.转接器自动发送_语音
            ' The upload request carries source, channel 1, index 0 and the length-prefixed phone.
            ' The server's confirmation assigns the real index.
            host(box, Pack(EnumVoiceCmd.申请上传叫车语音, BoxTid, 255, Cat({src, 1}, W(0), phone)))
            Dim asked = Await(box, bSeen, EnumVoiceCmd.申请上传叫车语音确认)
            Assert.Equal(EnumVoiceCmdResult.成功, asked.Item1)
            ' The index comes from the first two content bytes, high byte first: 01 02 gives 258.
            Dim callIndex As Integer = asked.Item2(0) * 256 + asked.Item2(1)
            Dim voice As Byte() = {11, 22, 33, 44, 55}
            host(box, Pack(EnumVoiceCmd.上传叫车语音, BoxTid, 255, Cat({src, 1}, W(callIndex), phone, voice)))
            Assert.Equal(EnumVoiceCmdResult.成功, Await(box, bSeen, EnumVoiceCmd.上传叫车语音确认).Item1)
            ' Ending the upload starts the forwarding, hence the result "success, forwarding".
            host(box, Pack(EnumVoiceCmd.结束上传叫车语音, BoxTid, 255, Cat({src, 1}, W(callIndex), phone)))
            Assert.Equal(EnumVoiceCmdResult.成功_正在转发语音中, Await(box, bSeen, EnumVoiceCmd.结束上传叫车语音确认).Item1)

            ' the driver's terminal gets the voice: source, call index, fragment 0, voice
            Assert.Equal(Cat({src}, W(callIndex), {0}, voice), Await(driver, dSeen, EnumVoiceCmd.叫车语音下发).Item2)

            ' the driver takes it (index, DWORD lng and lat, no address lookup); after the 3 s of
            ' grabbing, the driver is told it has the call and the passenger gets the SMS
            host(driver, Pack(EnumVoiceCmd.司机抢单, DriverTid, 1, Cat(W(callIndex), {0, &HAC, &HCD, &H60}, {0, &H22, &H55, &H10}, {0})))
            ' The 15-second wait in Await covers the grabbing period before the confirmation is
            ' sent.
            Dim taken = Await(driver, dSeen, EnumVoiceCmd.司机抢单确认)
            Assert.Equal(EnumVoiceCmdResult.成功, taken.Item1)
            ' The confirmation carries the call index, then the passenger's phone with its length
            ' byte.
            Assert.Equal(Cat(W(callIndex), phone), taken.Item2)
            ' Waits up to 15 seconds for the SMS event before the gateway's captured query is
            ' read.
            Assert.True(smsSent.Wait(15000))
            Assert.Equal(Passenger, sms("mobile"))
            Assert.Equal("13900000081," & Vno & ",Taxi,96000", sms("content"))
            Assert.Equal(Vno, ackVno)
                        ' Only errors that contain CmdGetZoneListOldByCompanyid are tolerated; any
                        ' other logged exception fails the test.
                        Assert.Empty(db.Errors.Where(Function(e) Not e.Contains("CmdGetZoneListOldByCompanyid")))
        End Using
    End Sub

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub AppCallReachesNearbyDriver_PassengerCancelEndsIt(type As ModuleSql.EnumDatabaseType)
        Using db As New TaxiDatabase(type), driver As New LoopbackLink
            db.Execute("DELETE FROM taxiCompanyInfo WHERE companyID=@p0", Company)
            ' The trailing space in addr is part of the prefix: the driver's text is expected to
            ' show "City Station" as Station.
            db.Execute("INSERT INTO taxiCompanyInfo (companyID, companyName, addr, isEnable) VALUES (@p0, @p1, @p2, @p3)", Company, "Taxi", "City ", True)
            db.Execute("DELETE FROM taxiCallMsg WHERE callPhone=@p0", Passenger)
            ' The trailing SELECT makes the highest sn the scalar. It is used as the new call's
            ' sn.
            Dim sn As Integer = CInt(db.Execute("INSERT INTO taxiCallMsg (callPhone, callSrc, companyID, depAddr) VALUES (@p0, @p1, @p2, @p3); SELECT MAX(sn) FROM taxiCallMsg",
                                                 Passenger, CInt(EnumAccessDeviceType.安卓), Company, "Station"))
            ' An empty SMS template, since no SMS is expected in this test.
            Dim manager As New ClassTaxiVoiceManager(False, "")
            manager.INitZipCode(db.DbStr)
            Dim dSeen As Integer
            ' the driver's heartbeat: DWORD lng and lat (1e-5 degree), valid, ACC, empty, two spare bytes
            manager.BatchRec(Pack(EnumVoiceCmd.心跳包_设备空闲, DriverTid, 1, Cat({0, &HAC, &HCD, &H48}, {0, &H22, &H55, &H10}, {1, 1, 0, 0, 0})),
                             driver.Itcp, False, False, Nothing, 1, "", "", "", db.DbStr, EnumSmsProvider.皓星通, "")
            ' The heartbeat's position (113.24744, 22.5) is what puts the driver near the call.
            ' The ack confirms the frame was taken.
            Assert.Equal(EnumVoiceCmdResult.成功, Await(driver, dSeen, EnumVoiceCmd.心跳包确认).Item1)

            ' a call from the app 500 m away reaches the driver as text: source, index, length WORD, text
            Dim companyInfo = New ClassTaxiCompanyInfoManager().GetClassByCompanyID(db.DbStr, Company)
            ' 22.5045 is 0.0045 degrees north of the driver, which is about 500 m.
            Dim tcm As New ClassTaxiCallMsg With {.sn = sn, .callPhone = Passenger, .callSrc = EnumAccessDeviceType.安卓, .companyID = Company,
                                                  .depLng = 113.25, .depLat = 22.5045, .callContent = ""}
            ' The result is the one BatchNonVoiceCall returns for a driver found within reach.
            Assert.Equal(EnumTaxiCallAckResult.已应答_成功确认, manager.BatchNonVoiceCall(companyInfo, tcm, Passenger, "City Station", "Airport", False, False, False, "app"))
            Dim sent = Await(driver, dSeen, EnumVoiceCmd.非语音叫车下发).Item2
            Assert.Equal(CByte(EnumAccessDeviceType.安卓), sent(0))
            Dim callIndex As Integer = sent(1) * 256 + sent(2)
            ' Bytes 3 and 4 give the text length, and the text starts at byte 5.
            Assert.Contains("从Station,到,Airport", ModuleString.GetStringFromByteArray(sent, sent(3) * 256 + sent(4), 5))   ' the company's region left out

            ' the passenger cancels in the app; the driver who then takes the call is told so
            Assert.Equal(1, New ClassTaxiCallMsgManager().Update(db.DbStr, callIndex, Passenger, EnumTaxiCallAckResult.用户取消订单, Now, Company))
            ' The same index and position as the heartbeat, now with the source byte 安卓 last.
            manager.BatchRec(Pack(EnumVoiceCmd.司机抢单, DriverTid, 1, Cat(W(callIndex), {0, &HAC, &HCD, &H48}, {0, &H22, &H55, &H10}, {0, 0, CByte(EnumAccessDeviceType.安卓)})),
                             driver.Itcp, False, False, Nothing, 1, "", "", "", db.DbStr, EnumSmsProvider.皓星通, "")
            Dim cancelled = ModuleString.ConvertStringToArray("乘客取消订单")
            ' The notice is the index, then the length-prefixed text.
            Assert.Equal(Cat(W(callIndex), {CByte(cancelled.Length)}, cancelled), Await(driver, dSeen, EnumVoiceCmd.乘客取消订单).Item2)
            Assert.Empty(db.Errors.Where(Function(e) Not e.Contains("CmdGetZoneListOldByCompanyid")))
        End Using
    End Sub

    <Fact>
    Public Sub EndTalkOfAUserNotOnline_IsAnsweredWithAnEndTalkAck()
        Using terminal As New LoopbackLink
            Dim manager As New ClassTaxiVoiceManager(False, "{1},{3},{4},{5}")
            ' There is no login and no database (an empty connection string), so the user can't be
            ' found.
            manager.BatchRec(Pack(EnumVoiceCmd.结束通话, DriverTid, 1, {}), terminal.Itcp, False, False, Nothing, 1, "acc", "pwd", "", "", EnumSmsProvider.皓星通, "")
            Dim seen As Integer
            Assert.Equal(EnumVoiceCmdResult.失败_用户不存在, Await(terminal, seen, EnumVoiceCmd.结束通话确认).Item1)
        End Using
    End Sub

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub VoiceDatabase_RecordingsOfLastMonth_AreFoundInLastMonthsTable(type As ModuleSql.EnumDatabaseType)
        Using db As New TaxiDatabase(type)
            Dim lastMonth = Date.Today.AddMonths(-1)
            ' Recordings go to one table per month. A run in January looks in Message12.
            Dim table = "Message" & lastMonth.Month.ToString("d2")
            db.Execute("DROP TABLE IF EXISTS " & table)
            ' The column types differ per server: SERIAL, TIMESTAMP and BYTEA on PostgreSQL, their
            ' MySQL counterparts otherwise.
            db.Execute("CREATE TABLE " & table & " (Id " & If(type = ModuleSql.EnumDatabaseType.postGreSql, "SERIAL", "INT AUTO_INCREMENT") & " PRIMARY KEY, userID VARCHAR(20), tid VARCHAR(20), " &
                       "channelId SMALLINT, startTime " & If(type = ModuleSql.EnumDatabaseType.postGreSql, "TIMESTAMP", "DATETIME") & ", endTime " &
                       If(type = ModuleSql.EnumDatabaseType.postGreSql, "TIMESTAMP", "DATETIME") & ", data " & If(type = ModuleSql.EnumDatabaseType.postGreSql, "BYTEA", "LONGBLOB") & ")")
            db.Execute("INSERT INTO " & table & " (userID, tid, channelId, startTime, endTime, data) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)",
                       Company, BoxTid, 255, lastMonth.AddHours(10), lastMonth.AddHours(10).AddSeconds(20), New Byte() {1, 2, 3})
            ' Searches by the 12-digit form of the terminal id over one day, but the full 20-digit
            ' id is expected back.
            Dim found = New ClassTaxiVoiceDatabaseManager().GetVoiceListByTerminalIDTime(db.DbStr, Right(BoxTid, 12), lastMonth, lastMonth.AddDays(1))
            ' If the list is Nothing, the comparison with the one-element array fails.
            Assert.Equal({BoxTid}, found?.Select(Function(v) v.Tid))
        End Using
    End Sub
End Class
