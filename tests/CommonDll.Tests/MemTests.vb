Imports CommonDll

Public Class MemTests
    <Serializable>
    Public Class Vehicle
        ''' <summary>
        ''' The second argument is what GetDescPropertyList returns as memo.
        ''' </summary>
        <Desc("车牌", "plate number")>
        Public Property Plate As String
        <DescAttribute("速度")>
        Public Property Speed As Integer
        ''' <summary>
        ''' No Desc attribute: left out of GetDescPropertyList, yet GetDescProperty still finds it
        ''' with empty desc.
        ''' </summary>
        Public Property Points As New List(Of Integer)
    End Class

    ''' <summary>
    ''' Lacks &lt;Serializable&gt;, so DeepCloneMustSerial throws ArgumentException for it.
    ''' </summary>
    Public Class NotSerializable
        Public Property Plate As String
    End Class

    ''' <summary>
    ''' A value type, so SetPropertyValue's change counts only if it reaches the caller's variable
    ''' rather than a boxed copy.
    ''' </summary>
    Public Structure SpeedSample
        Public Property Speed As Integer
    End Structure

    Private Shared Function NewFile() As String
        Return Path.Combine(Path.GetTempPath(), $"mem-{Guid.NewGuid():N}.dat")
    End Function

    <Fact>
    Public Sub SavedHashtableLoadsBack()
        Dim file = NewFile()
        Dim table As New Hashtable From {{"a", New Vehicle With {.Plate = "京A1", .Speed = 3}}}
        Assert.True(SaveMemFileFromHashtable(file, table, "test"))
        Dim back = ReadMemFile2Hashtable(Of Hashtable)(file)
        Assert.Equal("京A1", CType(back("a"), Vehicle).Plate)
    End Sub

    <Fact>
    Public Sub MissingOrDamagedFileReadsAsNothing()
        Dim file = NewFile()
        ' A missing file and a file of plain text both read as Nothing instead of throwing.
        Assert.Null(ReadMemFile2T(Of Vehicle)(file))
        IO.File.WriteAllText(file, "not a serialized object")
        Assert.Null(ReadMemFile2T(Of Vehicle)(file))
    End Sub

    <Fact>
    Public Sub DeepCopiesShareNothingWithTheSource()
        Dim source As New Vehicle With {.Plate = "p", .Points = New List(Of Integer) From {1}}
        ' Each of the three copy routes must copy the list too: adding to a copy must leave
        ' source.Points at {1}.
        For Each copy In {DeepCloneMustSerial(source), CloneJson(source), DeepCopyByReflect(source)}
            copy.Points.Add(2)
            Assert.Equal("p", copy.Plate)
        Next
        Assert.Equal(New List(Of Integer) From {1}, source.Points)
        Assert.Throws(Of ArgumentException)(Sub() DeepCloneMustSerial(New NotSerializable))
    End Sub

    <Fact>
    Public Sub DescMetadataListsOnlyDescribedPropertiesByLowerCaseName()
        Dim list = GetDescPropertyList(New Vehicle)
        ' Names come back lower-cased, plate before speed.
        Assert.Equal({"plate", "speed"}, list.Select(Function(d) d.proName))
        Assert.Equal("plate number", list(0).memo)
        ' Lookup ignores the case of the name, so SPEED finds speed.
        Assert.Equal("速度", GetDescProperty(New Vehicle, "SPEED").desc)
        Assert.Equal("", GetDescProperty(New Vehicle, "points").desc)
        Assert.Null(GetDescProperty(New Vehicle, "missing"))
    End Sub

    <Fact>
    Public Sub HashtableHelperSavesAndLoads()
        Dim file = NewFile()
        Dim helper As New ClassHashtableHelper(Of Vehicle)
        helper.Add("a", New Vehicle With {.Plate = "京A1"})
        helper.Save(file)
        Dim loaded As New ClassHashtableHelper(Of Vehicle)
        loaded.Load(file)
        Assert.Equal("京A1", loaded.GetValue("a").Plate)
        ' Loading a file that does not exist leaves the one entry already loaded in place.
        loaded.Load(NewFile())
        Assert.Equal(1, loaded.GetCount())
        ' Add refuses a Nothing value and returns False.
        Assert.False(loaded.Add("b", Nothing))
    End Sub

    <Fact>
    Public Sub HashtableHelperHashEnumeratesValuesAndRemovesOnlyPresentKeys()
        Dim helper As New ClassHashTableHelperHash(Of Integer)
        helper.Add("a", 5)
        ' GetIe walks the values, not the keys: Current is 5, not a.
        Dim ie = helper.GetIe()
        Assert.True(ie.MoveNext())
        Assert.Equal(5, ie.Current)
        Assert.False(helper.Remove("missing"))
        Assert.True(helper.Remove("a"))
    End Sub

    <Fact>
    Public Sub PropertiesOfAnyTypeAreReadAndAStructureIsSet()
        Dim v As New Vehicle With {.Points = New List(Of Integer) From {1}}
        Assert.Same(v.Points, GetDataByPropertyByName(v, "points"))
        Dim sample As New SpeedSample
        SetPropertyValue(sample, "speed", "7")
        Assert.Equal(7, sample.Speed)
    End Sub

    <Fact>
    Public Sub Int32BytesAreBigEndianBothWays()
        ' High byte first: &H1020304 gives 01 02 03 04.
        Assert.Equal(New Byte() {1, 2, 3, 4}, ConvertInt32ToArray(&H1020304))
        Assert.Equal(New Byte() {&HFF, &HFF, &HFF, &HFE}, ConvertInt32ToArray(&HFFFFFFFEUI))
        ' Reading starts at offset 1, past the 9; FF FF FF FE is -2 as a signed Int32.
        Assert.Equal(-2, GetInt32FromByteArray(New Byte() {9, &HFF, &HFF, &HFF, &HFE}, 1))
        Assert.Equal(258, GetInt32FromByteArray(ConvertInt32ToArray(258), 0))
    End Sub

    <Fact>
    Public Sub UtcMillisecondsCountFrom1970()
        Assert.Equal(New Date(1970, 1, 2), GetDateFromUtcMs(86400000))
        ' 1714979289010 ms splits into 1714979289 s, which is 2024-05-06 07:08:09 after 1970, and
        ' 10 ms.
        Assert.Equal(New Date(2024, 5, 6, 7, 8, 9, 10), GetDateFromUtcMs(1714979289010))
    End Sub
End Class
