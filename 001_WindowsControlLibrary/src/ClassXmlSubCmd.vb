' Pairs a sub-command code with a text value and converts the pair to and from a "code~value"
' string, so ToString output can be read back by FromStr.
Imports CommonDll
Public Class ClassXmlSubCmd

    Private CmdValueValue As String
    Private subCmdValue As EnumXMLSubCommand

    Public Sub New()
    End Sub
    Public Sub New(ByVal cmd As EnumXMLSubCommand, ByVal value As String)
        CmdValue = value
        SubCmd = cmd
    End Sub

    Public Property CmdValue() As String
        Get
            Return CmdValueValue
        End Get
        Set(ByVal value As String)
            CmdValueValue = value
        End Set
    End Property
    Public Property SubCmd() As EnumXMLSubCommand
        Get
            Return subCmdValue
        End Get
        Set(ByVal value As EnumXMLSubCommand)
            subCmdValue = value
        End Set
    End Property

    ''' <summary>
    ''' The enum is written as its integer, so code 3 with value "abc" gives "3~abc".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return CStr(CInt(SubCmd)) & "~" & CmdValue
    End Function
    Public Function FromStr(ByVal recStr As String) As Boolean
        Try
            If Not recStr.Contains("~") Then
                Return False
            End If
            ' Only the first two pieces are used, so "3~a~b" sets CmdValue to "a" and drops "b".
            Dim ss() As String = recStr.Split("~"c)
            If ss.Length < 2 Then
                Return False
            Else
                ' A non-numeric code throws here, before CmdValue is touched; the catch logs it
                ' and the method returns False.
                SubCmd = CType(CInt(ss(0)), EnumXMLSubCommand)
                CmdValue = ss(1)
                Return True
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "XMLSubCmd_FromStr")
        End Try
        Return False
    End Function
End Class
