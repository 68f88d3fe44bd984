' Holds one Wi-Fi location record and converts it to and from a compact byte form. ToBytes writes
' a tag, length-prefixed UTF-8 strings, two 4-byte floats and a one-byte operation code. FromBytes
' reads the same sequence back, so the two methods must change together. Dispose only clears the
' fields.
Imports System.Text
Imports NetLibrary.ModuleSql
Imports NetLibrary.ModuleString
Imports System.Data.SqlClient
Imports CommonDll.ClassMyLog
''' <summary>
''' wifi信息
''' </summary>
''' <remarks>定位使用</remarks>
Public Class ClassWifiInfo
    Implements IDisposable

    Public Sub New()
        Me.Tid = String.Empty
        wifi = ""
        addr = ""
        createDate = Now
    End Sub

    Public Property addr As String
    Public Property createDate As DateTime
    Public Property lat As Single
    Public Property lng As Single
    Public Property wifi As String
    Public Property sn As Int32

    ''' <summary>
    ''' Counts characters, not UTF-8 bytes, so for a non-ASCII Tid it can differ from the length
    ''' byte that ToBytes writes.
    ''' </summary>
    Public ReadOnly Property TidLen As Byte
        Get
            Return CByte(Tid.Length)
        End Get
    End Property

    Public Property Tid As String
    Public Property LocOpr As EnumLocOpr


    Public Function ToBytes() As Byte()
        Try
            Dim index As Integer = 0
            Dim bAddr As Byte() = Encoding.UTF8.GetBytes(addr)
            Dim bTid As Byte() = Encoding.UTF8.GetBytes(Tid)
            Dim bWifi As Byte() = Encoding.UTF8.GetBytes(wifi)
            ' Layout: 4-byte "wifi" tag, wifi length byte, wifi, lng, lat (4 bytes each), Tid
            ' length byte, Tid, addr length byte, addr UTF-8 bytes, LocOpr. The size is 16 plus
            ' the three UTF-8 byte lengths, so a 17-character ASCII wifi with empty Tid and addr
            ' gives 33 bytes.
            Dim bt(4 + bWifi.Length + 4 + 4 + 1 + bTid.Length + 1 + bAddr.Length + 1 - 1 + 1) As Byte
            Dim temp As Byte() = Encoding.UTF8.GetBytes("wifi")
            Array.Copy(temp, 0, bt, index, temp.Length)
            index += temp.Length

            ' Each length must fit in one byte. A string longer than 255 UTF-8 bytes makes CByte
            ' throw, which the handler logs before the method returns Nothing.
            bt(index) = CByte(bWifi.Length)
            index += 1
            temp = bWifi
            Array.Copy(temp, 0, bt, index, temp.Length)
            index += temp.Length
            ' BitConverter uses the machine's byte order, so FromBytes must run on a platform with
            ' the same order to read the floats back.
            temp = BitConverter.GetBytes(lng)
            Array.Copy(temp, 0, bt, index, temp.Length)
            index += temp.Length
            temp = BitConverter.GetBytes(lat)
            Array.Copy(temp, 0, bt, index, temp.Length)
            index += temp.Length
            bt(index) = CByte(bTid.Length)
            index += 1
            temp = bTid
            Array.Copy(temp, 0, bt, index, temp.Length)
            index += temp.Length

            bt(index) = CByte(bAddr.Length)
            index += 1
            Array.Copy(bAddr, 0, bt, index, bAddr.Length)
            index += bAddr.Length

            bt(index) = CByte(LocOpr)
            index += 1
            Return bt
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ToBytes")
        End Try
        Return Nothing
    End Function

    Public Function FromBytes(ByVal b As Byte()) As Boolean
        Try
            ' Starts at 4 to skip the tag, without checking what the tag contains.
            Dim index As Integer = 4
            ' Only buffers under 12 bytes are rejected here. A buffer that ends early in a later
            ' field makes a read throw, which is logged with the bytes in hex and gives False.
            If b.Length < 3 + 8 + 1 Then
                Return False
            End If
            Dim iLen As Integer = b(index)
            index += 1
            Me.wifi = Encoding.UTF8.GetString(b, index, iLen)
            index += iLen

            Me.lng = BitConverter.ToSingle(b, index)
            index += 4
            Me.lat = BitConverter.ToSingle(b, index)
            index += 4

            iLen = b(index)
            index += 1
            Me.Tid = Encoding.UTF8.GetString(b, index, iLen)
            index += iLen

            iLen = b(index)
            index += 1
            Me.addr = Encoding.UTF8.GetString(b, index, iLen)
            index += iLen

            ' The last byte is cast to LocOpr as it is, with no check that it names a defined
            ' member.
            Me.LocOpr = CType(b(index), EnumLocOpr)
            Return True
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "FromBytesLoc:" & BitConverter.ToString(b))
        End Try
        Return False
    End Function
    Public Overrides Function ToString() As String
        Return String.Format("sn:{0},Tid:{1},wifi:{2},addr:{3},lng:{4},lat:{5},createDate:{6},LocOpr:{7}", Me.sn, Me.Tid, Me.wifi, Me.addr, Me.lng, Me.lat, Me.createDate, Me.LocOpr)
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' 检测冗余的调用

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        ' Clears the fields only on the first call made with disposing True. Any call marks the
        ' object disposed.
        If Not Me.disposedValue Then
            If disposing Then
                Me.lat = 0
                Me.lng = 0
                Me.LocOpr = EnumLocOpr.无
                Me.Tid = Nothing
                Me.addr = Nothing
                Me.createDate = Nothing
                Me.sn = 0
                Me.wifi = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub
#Region " IDisposable Support "
    ' Visual Basic 添加此代码是为了正确实现可处置模式。
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' 不要更改此代码。请将清理代码放入上面的 Dispose(disposing As Boolean) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
