Imports WindowsControlLibrary
Imports WindowsControlLibrary.Mapx

Public Class PlzTests
    <Fact>
    Public Sub PLZManager_AddsChangesAndMarksDeletedZonesPerVehicle()
        Dim m As New ClassPLZManager
        Dim z1 As New ClassZoneAlertSet With {.Name = "场区", .Type = EnumMapxObjectType.Region, .PtSn = 3}
        m.Add("T1", z1)
        ' IsContainsTidInVmap returns 0 for the first terminal added and -1 for a terminal never
        ' added.
        Assert.Equal(0, m.IsContainsTidInVmap("T1"))
        Assert.Equal(-1, m.IsContainsTidInVmap("T2"))
        Assert.Equal(ClassZoneAlertSet.EnumChangeType.新加, m.GetMap("T1", EnumMapxObjectType.Region, "场区").ChangeType)

        ' This zone has the same name and type for the same terminal, so it replaces the first
        ' one. PtSn becomes 4 and the change type becomes 修改; it is not a second entry.
        Dim z1b As New ClassZoneAlertSet With {.Name = "场区", .Type = EnumMapxObjectType.Region, .PtSn = 4}
        m.Add("T1", z1b)
        Dim got = m.GetMap("T1", EnumMapxObjectType.Region, "场区")
        Assert.Equal(4, got.PtSn)
        Assert.Equal(ClassZoneAlertSet.EnumChangeType.修改, got.ChangeType)
        ' GetMAPByNameType takes name, type and terminal in a different order from GetMap but
        ' returns the very same object.
        Assert.Same(got, m.GetMAPByNameType("场区", EnumMapxObjectType.Region, "T1"))

        ' Delete only marks the zone 删除: GetMap still finds it afterwards.
        m.Delete("T1", z1b)
        Assert.Equal(ClassZoneAlertSet.EnumChangeType.删除, m.GetMap("T1", EnumMapxObjectType.Region, "场区").ChangeType)
    End Sub

    <Fact>
    Public Sub ZoneAlertSet_ReadBackFromItsLine_KeepsTheSetName()
        Dim z As New ClassZoneAlertSet With {.Name = "场区", .Type = EnumMapxObjectType.Region, .PtSn = 3, .AlertSN = 7, .zoneAlertSetName = "夜班"}
        Dim back As New ClassZoneAlertSet
        ' FromStr reads the fields of the comma-split line starting at index 0; zoneAlertSetName
        ' and AlertSN have to survive that split.
        Assert.True(back.FromStr(z.ToString.Split(","c), 0))
        Assert.Equal("夜班", back.zoneAlertSetName)
        Assert.Equal(7, back.AlertSN)
    End Sub

    <Fact>
    Public Sub PLZManager_ALineSavedWhileItsFileIsLocked_IsNotReportedAsSaved()
        Dim m As New ClassPLZManager
        Dim saved = False
        AddHandler m.SaveLineToXmlFileOK, Sub(s, t) saved = True
        ' FileShare.None keeps the line file locked until the Using ends. The save cannot open the
        ' file, so SaveLineToXmlFileOK must not be raised.
        Using locked As New IO.FileStream(m.GetxmlFile(EnumMapxObjectType.Line), IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite, IO.FileShare.None)
            m.SaveLineToXmlFile(New MMLine With {.sn = 1, .infoName = "锁定线路"}, "锁定线路", EnumMapxObjectType.Line)
        End Using
        Assert.False(saved)
    End Sub
End Class
