Imports CommonDll

Public Class JsonTests
    Public Class Car
        Public Property Plate As String
        Public Property Time As Date
        Public Property Speed As Integer
    End Class

    ''' <summary>
    ''' One fixed value with non-ASCII text and a whole-second time, so the text date format loses
    ''' nothing.
    ''' </summary>
    Private Shared ReadOnly sample As New Car With {.Plate = "京A12345", .Time = New Date(2024, 5, 6, 7, 8, 9), .Speed = 60}

    Private Shared Sub AssertSame(expected As Car, actual As Car)
        Assert.Equal(expected.Plate, actual.Plate)
        Assert.Equal(expected.Time, actual.Time)
        Assert.Equal(expected.Speed, actual.Speed)
    End Sub

    <Fact>
    Public Sub JsSerializeWritesDatesAsTextAndJsDeserializeReadsThemBack()
        Dim json = ClassJSONHelper.JsSerializeShared(sample)
        ' Dates go out as quoted yyyy-MM-dd HH:mm:ss text rather than the /Date()/ form.
        Assert.Contains("""2024-05-06 07:08:09""", json)
        AssertSame(sample, ClassJSONHelper.JsDeserializeShared(Of Car)(json))
    End Sub

    <Fact>
    Public Sub DotNetDatesAreReadAsLocalTime()
        Dim back = ClassJSONHelper.JsDeserializeShared(Of Car)("{""Plate"":""x"",""Time"":""\/Date(86400000)\/""}")
        ' 86400000 ms is one day after 1970-01-01 UTC, so the value is 1970-01-02 00:00 UTC
        ' converted to local time.
        Assert.Equal(New Date(1970, 1, 2, 0, 0, 0, DateTimeKind.Utc).ToLocalTime(), back.Time)
    End Sub

    <Fact>
    Public Sub ZippedJsonRoundTrips()
        Dim helper As New ClassJSONHelper
        ' Each compressing writer is paired with its own reader; the non-generic reader takes an
        ' instance to fix the result type.
        AssertSame(sample, helper.JsonDeserializerUzipNoUrl(helper.JsonSerializerZipNoUrl(sample), New Car))
        AssertSame(sample, ClassJSONHelper.JsDeserializeZipShare(Of Car)(helper.JsSerializeZip(sample)))
        AssertSame(sample, ClassJSONHelper.JsDeserializeGZipShared(Of Car)(helper.JsSerializeGZip(sample)))
        ' The list writer's output goes through the unzip reader and still holds both elements.
        Dim list = helper.JsonDeserializerUzip(Of List(Of Car))(helper.JsonSerializerList(New List(Of Car) From {sample, sample}))
        Assert.Equal(2, list.Count)
        AssertSame(sample, list(1))
    End Sub

    <Fact>
    Public Sub TextThatIsNotZippedJsonGivesNothing()
        Dim helper As New ClassJSONHelper
        ' Text that is not compressed JSON gives Nothing or empty text instead of an exception.
        Assert.Null(ClassJSONHelper.JsDeserializeZipShare(Of Car)("not zipped"))
        Assert.Null(helper.JsonDeserializerUzip(Of Car)("not zipped"))
        Assert.Equal("", ClassJSONHelper.GZipDeCompress(Convert.ToBase64String(New Byte() {1, 2, 3})))
    End Sub
End Class
