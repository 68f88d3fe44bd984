Imports CommonDll

Public Class ZipTests
    ' Chinese and ASCII text, long enough to span several deflate blocks.
    Private Shared ReadOnly sample As String = String.Concat(Enumerable.Range(0, 3000).Select(Function(i) $"车辆{i},位置 lat={i * 7 Mod 90}.123456;"))

    <Fact>
    Public Sub EachFormatRoundTrips()
        Dim hasError As Boolean
        ' One hasError is shared across the calls and checked once at the end, so an error in any
        ' pair fails the test.
        Assert.Equal(sample, UnZipNs(ZipNs(sample, Base64FormattingOptions.None), hasError))
        Assert.Equal(sample, UnZipNsUnicode(ZipNsUnicode(sample, Base64FormattingOptions.InsertLineBreaks), hasError))
        Assert.Equal(sample, UnZip(Zip(sample), hasError))
        Assert.Equal(sample, UnZipGBKGZip(ZipGBKGZip(sample, hasError), hasError))
        Assert.Equal(sample, UnZipNoHeadFromBase64(ZipNoHeadToBase64(sample, Base64FormattingOptions.None), hasError))
        Assert.Equal(sample, UnZipNoHeadFromBase64(ZipNoHeadToBase64Lib(sample, Base64FormattingOptions.None), hasError))
        Dim gbk = Text.Encoding.GetEncoding("gbk").GetBytes(sample)
        ' ZipGBKGZipBase64 takes GBK bytes and returns URL-escaped Base64, so it is unescaped
        ' before decoding.
        Dim b64 = Uri.UnescapeDataString(ZipGBKGZipBase64(gbk, hasError))
        Assert.Equal(sample, UnZipGBKGZip(Convert.FromBase64String(b64), hasError))
        Assert.False(hasError)
    End Sub

    <Fact>
    Public Sub NsPrefixIsTheBigEndianUtf8ByteCount()
        Dim packed = Convert.FromBase64String(ZipNs("中a", Base64FormattingOptions.None))
        ' 中 is three UTF-8 bytes and a is one, so the prefix is 4, high byte first.
        Assert.Equal(New Byte() {0, 0, 0, 4}, packed.Take(4).ToArray())
    End Sub

    <Fact>
    Public Sub BadInputSetsHasErrorAndGivesEmptyText()
        Dim hasError As Boolean
        ' Input that is not Base64 gives empty text and sets hasError.
        Assert.Equal("", UnZipNs("not base64!", hasError))
        Assert.True(hasError)
        ' Cleared so the next assertion reflects only UnZip's result.
        hasError = False
        ' Seven bytes that are not valid compressed data must set hasError.
        Assert.Equal("", UnZip(Convert.ToBase64String(New Byte() {5, 0, 0, 0, 1, 2, 3}), hasError))
        Assert.True(hasError)
    End Sub
End Class
