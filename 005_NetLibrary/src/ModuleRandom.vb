Imports System.Security.Cryptography

''' <summary>
''' Supplies random values from two sources: a shared System.Random for plain integers, bytes, digit
''' strings and HHmmss times, and a cryptographic generator that only GenerateRandomString reaches
''' through GetSecureInt. Ranges follow Random.Next, with the lower bound included and the upper
''' bound excluded.
''' </summary>
Public Module ModuleRandom

    Private randomGenerator As New Random

    ''' <summary>
    ''' GetBytes runs under a lock on this instance so concurrent callers do not share it unguarded.
    ''' </summary>
    Private ReadOnly secureRandom As RandomNumberGenerator = RandomNumberGenerator.Create()

    Private Function GetSecureInt(minValue As Integer, maxValue As Integer) As Integer
        Dim buffer(3) As Byte
        SyncLock secureRandom
            secureRandom.GetBytes(buffer)
        End SyncLock
        Dim value = BitConverter.ToUInt32(buffer, 0)
        ' Four random bytes form a UInt32, reduced modulo the range width and offset, giving
        ' minValue up to maxValue - 1; maxValue must exceed minValue, since equal bounds divide by
        ' zero.
        Return minValue + CInt(value Mod CUInt(maxValue - minValue))
    End Function

    Public Function GetRandomInt() As Integer
        ' Returns 0 to Integer.MaxValue - 1.
        Return randomGenerator.Next(Integer.MaxValue)
    End Function

    Public Function GetRandomBytes(len As Integer) As Byte()
        Dim i As Integer = 0
        ' A length of 0 gives an empty array.
        Dim ret As Byte() = New Byte(len - 1) {}
        While i < len
            ret(i) = randomGenerator.Next(256)
            i += 1
        End While
        Return ret
    End Function

    Public Function GetRandomByte() As Byte
        Return CByte(randomGenerator.Next(256))
    End Function

    Public Function GetRandomInt(maxValue As Integer) As Integer
        Return randomGenerator.Next(maxValue)
    End Function

    Public Function GetRandomInt(minValue As Integer, maxValue As Integer) As Integer
        Return randomGenerator.Next(minValue, maxValue)
    End Function

    ''' <summary>
    ''' 固定长度的随机数
    ''' </summary>
    ''' <param name="len"></param>
    ''' <returns></returns>
    Public Function GetRandomNumFixLen(len As Long) As String
        Dim i As Integer = 0
        Dim sb As New Text.StringBuilder()
        While i < len
            ' Each step appends one digit 0–9, so leading zeros are kept in the string.
            sb.Append(randomGenerator.Next(0, 10))
            i += 1
        End While
        Return sb.ToString
    End Function

    ''' <summary>
    ''' 得到随机数的时分秒
    ''' </summary>
    ''' <returns></returns>
    Public Function GetRandomHHmmss() As String
        ' Hours fall in 00–23 and minutes and seconds in 00–59, giving six characters such as
        ' "071509".
        Return String.Format("{0}{1}{2}", randomGenerator.Next(0, 24).ToString("d2"), randomGenerator.Next(0, 60).ToString("d2"), randomGenerator.Next(0, 60).ToString("d2"))
    End Function

    Public Function GenerateRandomString(pwdLen As Integer) As String
        Dim i As Integer = 0
        Dim sb As New Text.StringBuilder()
        While i < pwdLen
            Dim t = 1
            ' Picks one of three classes with equal chance, then a code within it: 97–122 is a–z,
            ' 65–90 is A–Z, and 48–57 is 0–9.
            Select Case GetSecureInt(1, 4)
                Case 1
                    t = GetSecureInt(97, 123)
                Case 2
                    t = GetSecureInt(65, 91)
                Case 3
                    t = GetSecureInt(48, 58)
            End Select
            sb.Append(Chr(t))
            i += 1
        End While
        Return sb.ToString()
    End Function

End Module
