Imports System.Xml.Linq
Imports WindowsControlLibrary

''' <summary>
''' The LED publishing link: XML commands (root Command with its name and serial) to and from the
''' LED servers, which ClassLedServerManager reaches over their TCP connections.
''' </summary>
Public Class LedServerTests
    <Fact>
    Public Sub LoginRequest_IsReadBackByTheLoginParser()
        Dim xml As New ClassLedXml
        ' The request goes through GetLEDCmd and GetLoginInfo, so the builder and the parsers must
        ' agree on the XML layout.
        Dim req = xml.CreateLoginReqStr("led01", "p@ss")
        Assert.Equal(EnumLedCommand.LOGIN_REQ, xml.GetLEDCmd(req))
        Dim name As String = Nothing, pass As String = Nothing
        xml.GetLoginInfo(req, name, pass)
        Assert.Equal("led01", name)
        Assert.Equal("p@ss", pass)
        ' The response comes back as bytes, which are read as UTF-8 XML; passing True yields
        ' Result 0.
        Dim resp = XDocument.Parse(Text.Encoding.UTF8.GetString(xml.CreateLoginResp(True)))
        Assert.Equal("0", resp.Root.Element("Result").Value)
    End Sub

    <Fact>
    Public Sub LoginRequest_WithAChineseUserName_IsReadBack()
        Dim xml As New ClassLedXml
        Dim name As String = Nothing, pass As String = Nothing
        ' A non-ASCII name has to survive the same round trip unchanged.
        xml.GetLoginInfo(xml.CreateLoginReqStr("司机张", "p@ss"), name, pass)
        Assert.Equal("司机张", name)
        Assert.Equal("p@ss", pass)
    End Sub

    <Fact>
    Public Sub TerminalData_GoesToTheLedServerThatCarriesTheTerminal_OverLoopback()
        Using link As New LoopbackLink
            Dim xml As New ClassLedXml
            Dim manager As New ClassLedServerManager
            ' The manager picks the server whose TerminalList holds the terminal id.
            Dim ls As New ClassLedServer With {.ItcpLed = link.Itcp}
            ls.TerminalList.Add(New ClassVehicleInfo With {.TerminalID = "013912345678"})
            manager.Add(ls)

            ' The payload includes 7E to show it arrives byte for byte, with no framing applied to
            ' it.
            manager.SendDownLoadDataToLedServer(xml, "013912345678", False, {&HA, &H1F, &H7E}, "")
            ' 40 is only a floor; Receive returns everything the peer has read.
            Dim received = link.Receive(40)
            Assert.Equal(EnumLedCommand.UPLOADDATA, xml.GetLEDCmd(received))
            Dim tid As String = Nothing, data As Byte() = Nothing
            xml.GetLedDownLoadDataFromLedServer(received, tid, data)
            Assert.Equal("013912345678", tid)
            Assert.Equal(New Byte() {&HA, &H1F, &H7E}, data)

            ' a terminal no LED server carries sends nothing
            link.Clear()
            manager.SendDownLoadDataToLedServer(xml, "013900000000", False, {1}, "")
            ' Receive waits the full 500 ms and returns nothing, because no server carries this
            ' terminal.
            Assert.Empty(link.Receive(1, 500))
        End Using
    End Sub
End Class
