' Holds one cell-location record (subarea and cell numbers, coordinates, a timestamp, an operation
' code, a Tid string, MCC and mnc) and converts it to and from a flat byte buffer. ToBytes writes
' the fields in a fixed order, and FromBytes reads them back in the same order, so the two methods
' must change together. The Tid is stored as a one-byte length followed by its UTF-8 bytes.
' Dispose clears most fields and leaves Tid as Nothing.
Imports System.Text
Imports NetLibrary.ModuleSql
Imports NetLibrary.ModuleString
Imports System.Data.SqlClient
Imports CommonDll.ClassMyLog
''' <summary>
''' 基站定位信息
''' </summary>
''' <remarks></remarks>
<Serializable>
Public Class ClassLocInfo
    Implements IDisposable

    ''' <summary>
    ''' Tid starts empty rather than Nothing, so TidLen and ToBytes work on a fresh instance.
    ''' </summary>
    Sub New()
        Tid = String.Empty
    End Sub
    Public Property MCC As Integer

    Public Property mnc As EnumChinaTelcom

    Public Property ILocSub As UInt32

    Public Property ILocCell As UInt32

    Public Property Lat As Single

    Public Property Lng As Single

    Public Property CurrentTime As DateTime


    ''' <summary>
    ''' Counts characters, not UTF-8 bytes, so for a non-ASCII Tid it differs from the length byte
    ''' that ToBytes writes. It throws OverflowException above 255 characters.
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
            Dim tidBytes As Byte() = Encoding.UTF8.GetBytes(Tid)
            ' The size is 31 plus the Tid byte count: 24 bytes of fixed numbers, LocOpr, the
            ' length byte, the Tid, a 4-byte MCC and a 1-byte mnc. For Tid "AB" the buffer is 33
            ' bytes, indices 0 to 32.
            Dim bt(24 + tidBytes.Length + 1 + 4 + 1 + 1 - 1) As Byte
            ' Values are written in platform byte order: ILocSub at 0, ILocCell at 4, Lng at 8,
            ' Lat at 12, CurrentTime as an OLE Automation double at 16, and LocOpr at 24.
            Dim temp As Byte() = BitConverter.GetBytes(ILocSub)
            Array.Copy(temp, 0, bt, index, temp.Length)
            index += temp.Length
            temp = BitConverter.GetBytes(ILocCell)
            Array.Copy(temp, 0, bt, index, temp.Length)
            index += temp.Length
            temp = BitConverter.GetBytes(Lng)
            Array.Copy(temp, 0, bt, index, temp.Length)
            index += temp.Length
            temp = BitConverter.GetBytes(Lat)
            Array.Copy(temp, 0, bt, index, temp.Length)
            index += temp.Length
            temp = BitConverter.GetBytes(CurrentTime.ToOADate)
            Array.Copy(temp, 0, bt, index, temp.Length)
            index += temp.Length

            bt(index) = CByte(LocOpr)
            index += 1
            ' A Tid over 255 UTF-8 bytes throws here. The exception is logged and Nothing is
            ' returned.
            bt(index) = CByte(tidBytes.Length)
            index += 1
            temp = Encoding.UTF8.GetBytes(Tid)
            Array.Copy(temp, 0, bt, index, temp.Length)
            index += temp.Length
            temp = BitConverter.GetBytes(MCC)
            Array.Copy(temp, 0, bt, index, temp.Length)
            index += 4

            bt(index) = CByte([mnc])
            index += 1
            index = 0

            temp = Nothing
            Return bt
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ToBytes")
        End Try

        Return Nothing
    End Function
    Public Function FromBytes(ByVal b As Byte()) As Boolean
        Try
            Dim index As Integer = 0
            ' The minimum length is computed from the Tid this instance already holds, before the
            ' new Tid is read.
            If b.Length < 25 + Tid.Length Then
                Return False
            End If

            ' The first value goes to ILocSub and the second to ILocCell, which matches ToBytes
            ' despite the local names. Properties are set as they are read, so a failure part-way
            ' leaves the earlier ones changed.
            Dim ilc As UInt32 = BitConverter.ToUInt32(b, index)
            index += 4

            Dim ics As UInt32 = BitConverter.ToUInt32(b, index)
            ILocSub = ilc
            ILocCell = ics
            ics = 0
            ilc = 0
            index += 4

            Lng = BitConverter.ToSingle(b, index)
            index += 4

            Lat = BitConverter.ToSingle(b, index)
            index += 4
            Dim tmpDate As Double = BitConverter.ToDouble(b, index)
            CurrentTime = DateTime.FromOADate(tmpDate)
            index += 8
            LocOpr = CType(b(index), EnumLocOpr)
            index += 1

            Dim tmpi As Byte = b(index)
            index += 1
            ' A length byte that runs past the end of the buffer raises an exception. That
            ' exception is logged with a hex dump of b, and the method returns False.
            Tid = Encoding.UTF8.GetString(b, index, tmpi)
            index += tmpi
            ' The MCC and mnc trailer is read only when at least five bytes remain after the Tid.
            ' A buffer that ends at the Tid gets MCC 460 and EnumChinaTelcom.移动 instead.
            If b.Length > (index + 4) Then
                MCC = BitConverter.ToInt32(b, index)
                index += 4

                [mnc] = CType(b(index), EnumChinaTelcom)
            Else
                MCC = 460
                mnc = EnumChinaTelcom.移动
            End If

            index = 0
            Return True
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "FromBytesLoc:" & BitConverter.ToString(b))
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Fields are comma-separated in the binary order, with TidLen (a character count) before Tid,
    ''' and LocOpr and mnc shown as numbers.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim bRxTmp As Byte = CByte(LocOpr)
        Return ILocSub & "," & ILocCell & "," & Lng & "," & Lat & "," & CurrentTime & "," & TidLen & "," & Tid & "," & bRxTmp & "," & MCC & "," & CByte(mnc)
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' 检测冗余的调用

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        ' Only the first Dispose(True) clears fields, and MCC and mnc are not reset. Tid becomes
        ' Nothing, so a later ToBytes logs an exception and returns Nothing.
        If Not Me.disposedValue Then
            If disposing Then
                Me.CurrentTime = DateTime.MinValue
                Me.Lat = 0
                Me.Lng = 0
                Me.LocOpr = EnumLocOpr.无
                Me.ILocCell = 0
                Me.ILocSub = 0
                Me.Tid = Nothing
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

Public Structure StruLocInfo
    Public Property rx As Integer
    Public Property cell As Integer
    Public Property loc As Integer
End Structure
