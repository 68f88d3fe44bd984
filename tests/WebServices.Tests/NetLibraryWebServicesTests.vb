Imports NetLibrary
Imports NetLibrary.ChinaMobile
Imports NetLibrary.GaoDe
Imports NetLibrary.GarroRel
Imports NetLibrary.Mapx
Imports NetLibrary.ObsetSms
Imports WebServices

''' <summary>NetLibrary's web-calling classes against the stand-in.</summary>
Public Class NetLibraryWebServicesTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with NetLibrary's address
    ''' settings pointed at the local test server's base address.
    ''' </summary>
    Public Sub New()
        PointAt(GetType(ClassGaoDeTipsApi), "appGaoDeApiAddr", "appObsetSmsAddr", "appChinaMobileAndTalkAddr", "appYktBalanceAddr")
        ' The talk platform's address is the whole action URL.
        Dim settingsType = GetType(ClassGaoDeTipsApi).Assembly.GetTypes().First(Function(t) t.FullName.EndsWith(".My.MySettings"))
        ' Default is the shared settings instance, so a value written here is what the classes
        ' under test read.
        Dim settings = CType(settingsType.GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        ' This is written after PointAt, which sets the bare base address; the talk manager needs
        ' the full action path instead.
        settings("appChinaMobileAndTalkAddr") = Base & "/station/mobile/serverapi.action"
    End Sub

    <Fact>
    Public Sub GaoDeTipsSync_ANonEmptyCityGoesWithTheKeywords()
        Assert.Equal({"人民广场"}, New ClassGetGaoDeTipsSync().GetTips("key", "广场", "上海市").tips.Select(Function(t) t.name).ToArray())
    End Sub

    <Fact>
    Public Sub GaoDeTipsApi_RaisesTheTipsOfTheKeyword()
        Dim api As New ClassGaoDeTipsApi("key")
        Dim got As ClassGaoDeTipsResult = Nothing
        Dim done As New Threading.ManualResetEventSlim
        ' The handler may run on another thread; the event lets the test block until it has fired.
        AddHandler api.recGaoDeTips, Sub(o, res, s)
                                         got = res
                                         done.Set()
                                     End Sub
        api.GetGaoDeTips("天安门", "")
        ' Wait gives False after 15 s, so a missing answer fails the test instead of hanging it.
        Assert.True(Wait(done))
        Assert.Equal("天安门", got.tips.Single().name)
        Assert.Equal("北京市东城区", got.tips(0).district)
    End Sub

    <Fact>
    Public Sub ObsetSms_SendsAndTheGatewayRecordsTheMessage()
        Dim answer = New ClassObsetSmsManager().SendSms("corp01", "acc", "pwd", "13900000005", "浙B12345 超速报警", Nothing)
        Assert.Equal("1", answer)
        Assert.Equal("浙B12345 超速报警", SmsTo("13900000005").Last().Content)

        ' The short number is answered with "-2" and, unlike the first send, leaves nothing in the
        ' server's sent-message record.
        Dim refused = New ClassObsetSmsManager().SendSms("corp01", "acc", "pwd", "12345", "x", Nothing)
        Assert.Equal("-2", refused)
        Assert.Empty(SmsTo("12345"))
    End Sub

    <Fact>
    Public Sub ChinaMobileTalk_LoadsTheMembersOnlyAfterSignIn_AndLocatesThemByPlate()
        ' Built while the server refuses sign-in, the manager has no members: plate lookup gives
        ' an empty string and both counts are zero.
        Dim refused As New ClassChinaMobileAndTalkManager("127.0.0.1", "platform", "pwd", "dispatcher", "dpwd", Now, False)
        Assert.Equal("", refused.GetVehicleNoByUid("u1001"))
        Assert.Equal("uidCount:0,nameCount:0", refused.GetCount())
        ' SignInAccepted is shared server state, so the Finally puts it back for the tests that
        ' expect refusal.
        StandInServer.SignInAccepted = True
        Try
            Dim signedIn As New ClassChinaMobileAndTalkManager("127.0.0.1", "platform", "pwd", "dispatcher", "dpwd", Now, False)
            Assert.Equal("浙B12345", signedIn.GetVehicleNoByUid("u1001"))
            Assert.Equal("uidCount:2,nameCount:2", signedIn.GetCount())
            ' An upper-case uid finds the same plate, so uid lookup ignores case.
            Assert.Equal("浙B12345", signedIn.GetVehicleNoByUid("U1001"))
            Assert.Equal("u1001", signedIn.GetUidByVehicleNo("浙B12345"))
            Dim ok As Boolean, err As String = ""
            Dim at = signedIn.GetPositionList(err, ok, New List(Of String) From {"浙B12345"})
            Assert.True(ok, err)
            Assert.Equal("浙B12345", at.Single().name)
            ' Latitude comes back as text with six decimals.
            Assert.Equal("29.862000", at(0).GpsLatitude)
        Finally
            StandInServer.SignInAccepted = False
        End Try
    End Sub

    <Fact>
    Public Sub YktBalance_AFailedCallGivesNoConsignProgress()
        Dim ok As Boolean, err As String = ""
        Dim m As New ClassYktBalanceManager("app", "secret", False)
        ' A call that fails because sign-in is refused yields Nothing rather than an empty result.
        Assert.Null(m.GetConsignProgress("T20261201", ok, err))
    End Sub

    <Fact>
    Public Sub YktBalance_WeighingsAndConsignProgress()
        StandInServer.SignInAccepted = True
        Try
            Dim ok As Boolean, err As String = ""
            Dim m As New ClassYktBalanceManager("app", "secret", False)
            Dim weights = m.GetVehicleWeightInfo("浙B12345", "T20261201", Now, ok, err)
            Assert.True(ok, err)
            Assert.Equal({34000L, 33500L}, weights.data.Select(Function(w) w.cargoWeight).ToArray())
            ' The weighings come back in ascending ordinal order of record2.
            Assert.True(String.CompareOrdinal(weights.data(0).record2, weights.data(1).record2) < 0)

            Dim progress = m.GetConsignProgress("T20261201", ok, err)
            Assert.True(ok, err)
            ' 67500 matches the two weighings added up, 34000 + 33500; with 32500 remaining, the
            ' consignment totals 100000.
            Assert.Equal(67500L, progress.data.finishWeight)
            Assert.Equal(32500L, progress.data.remainWeight)
        Finally
            StandInServer.SignInAccepted = False
        End Try
    End Sub

    <Fact>
    Public Sub YktBalance_VehicleStatesAreReadOnceAndWrittenBack()
        StandInServer.SignInAccepted = True
        Try
            Dim ok As Boolean, err As String = ""
            Dim m As New ClassYktBalanceManager("app", "secret", False)
            Dim states = m.GetVehiclesState(ok, err)
            Assert.Equal({3, 5, 7}, states.data.Select(Function(s) CInt(s.state)).ToArray())
            ' The second call gives Nothing, so the states are handed out only once.
            Assert.Null(m.GetVehiclesState(ok, err))
        Finally
            StandInServer.SignInAccepted = False
        End Try
    End Sub
End Class
