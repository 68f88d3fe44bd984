''' <summary>
''' Represents a heartbeat message as the text "cmdhrt,&lt;connect type&gt;,&lt;name&gt;;" and as
''' its bytes, and can refill its fields from a split line. Dispose only clears the fields.
''' </summary>
Public Class ClassHeart
  Implements IDisposable
  Private cmdName As String = "cmdhrt"
  Private nameValue As String
  Public Property Name As String
    Get
      Return nameValue
    End Get
    Set(value As String)
      nameValue = value
    End Set
  End Property
  Private connectTypeValue As EnumConnectType
  Public Property ConnectType As EnumConnectType
    Get
      Return connectTypeValue
    End Get
    Set(value As EnumConnectType)
      connectTypeValue = value
    End Set
  End Property

  Public Function ToBytes() As Byte()
    ' Encoding.Default is the system's ANSI code page, so a non-ASCII name gives bytes that depend
    ' on the machine.
    Return System.Text.Encoding.Default.GetBytes(Me.ToString)
  End Function

  Public Overrides Function ToString() As String
    ' Concatenating the enum writes its numeric value, which FromStr reads back through a Byte
    ' conversion.
    Return cmdName & "," & ConnectType & "," & Name & ";"
  End Function

  Public Function FromStr(ByVal myStr As String()) As Boolean
    Try
      '0,cmdName 1,ct, 2,Name
      If myStr.Length < 3 Then
        Return False
      End If
      ' FromStr overwrites cmdName too, so later ToString output uses whatever first field was
      ' read. Any conversion error is swallowed and gives False.
      cmdName = myStr(0)
      Me.ConnectType = CType(myStr(1), Byte)
      Me.Name = myStr(2)
      Return True
    Catch ex As Exception
    End Try
    Return False
  End Function
#Region "IDisposable Support"
  Private disposedValue As Boolean ' 检测冗余的调用

  ' IDisposable
  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not Me.disposedValue Then
      If disposing Then
        Me.cmdName = Nothing
        Me.ConnectType = Nothing
        Me.Name = Nothing
      End If
    End If
    Me.disposedValue = True
  End Sub


  Public Sub Dispose() Implements IDisposable.Dispose
    ' 请勿更改此代码。将清理代码放入以上 Dispose(disposing As Boolean) 中。
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region
End Class
