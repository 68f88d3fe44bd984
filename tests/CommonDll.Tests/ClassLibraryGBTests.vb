''' <summary>
''' Checks that encrypt with one key undoes itself when applied twice to the same bytes, and that
''' CheckSum returns the byte that brings a buffer's byte sum to zero modulo 256.
''' </summary>
Public Class ClassLibraryGBTests

    <Fact>
    Public Sub EncryptTwiceWithTheSameKeyGivesBackTheBody()
        Dim body As Byte() = {1, 2, 3, 250, 0, 77}
        Dim work = CType(body.Clone(), Byte())
        ClassLibraryGB.ModulePublic.encrypt(123456UI, work)
        Assert.NotEqual(body, work)
        ClassLibraryGB.ModulePublic.encrypt(123456UI, work)
        Assert.Equal(body, work)
    End Sub

    <Fact>
    Public Sub CheckSumMakesTheSumZero()
        Dim buf As Byte() = {&H10, &H20, &HF0, 0}
        buf(3) = ClassLibraryGB.ModulePublic.CheckSum(buf, 3)
        Assert.Equal(0, buf.Sum(Function(b) CInt(b)) Mod 256)
    End Sub
End Class
