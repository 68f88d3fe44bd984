<Serializable()>
Public Structure StruLedTransInfo
    Public tid As String
    Public vsn As Integer
    Public data() As Byte
    Public itcp As TITCP
    Public command As Short
    Public subCmd As Short
    Public cmdSn As Integer
    Public tryCount As Integer
    Public cmdName As String
    Public Overrides Function ToString() As String
        ' data prints as hyphen-separated hex pairs, e.g. {1, 255} gives 01-FF; Nothing data
        ' prints as an empty field.
        Return tid & "," & CStr(vsn) & "," & CStr(CInt(command)) & "," & CStr(CInt(subCmd)) & "," & If(data Is Nothing, "", BitConverter.ToString(data))
    End Function
End Structure
