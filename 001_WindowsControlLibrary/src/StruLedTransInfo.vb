Imports NetLibrary

''' <summary>
''' ToString prints tid, vsn, command, subCmd and data as dash-separated hex, for example "01-A2".
''' </summary>
<Serializable>
Public Structure StruLedTransInfo
    Public tid As String '发送对象
    Public vsn As Integer '发送对象sn
    Public data As Byte()
    Public itcp As TITCP
    Public command As Short
    Public subCmd As Short
    Public cmdSn As Integer
    Public tryCount As Integer
    Public cmdName As String

    Public Overrides Function ToString() As String
        ' Data that was never set prints as an empty last field.
        Return Me.tid & "," & Me.vsn & "," & Me.command & "," & Me.subCmd & "," & If(Me.data Is Nothing, "", BitConverter.ToString(Me.data))
    End Function
End Structure
