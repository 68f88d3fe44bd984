' Builds and parses terminal control command bodies: a one-byte command followed by GBK text
' holding semicolon-separated parameters. Every parameter setter both stores its value and appends
' it to cmdParameterList, so the order of setter calls becomes the order of parameters on the
' wire. GetTerminalControlCmd refills the list as a side effect of assigning properties while
' parsing. The list is never cleared inside the class, so setting a property twice or reusing an
' instance adds further entries.
Imports NetLibrary.ModuleEnum
Imports CommonDll
Imports NetLibrary
Imports CommonDll.ModulePublic
Namespace GBPlatform
Public Class ClassGBTerminalControl
    ''' <summary>
    ''' Holds the parameters as text. Numeric setters append their values through VB's implicit
    ''' conversion to String.
    ''' </summary>
    Private cmdParameterListValue As New List(Of String)

    ''' <summary>
    ''' The result is the command byte followed by every parameter, each with a trailing ';'. For
    ''' example, the list {"1", "abc"} becomes "1;abc;", which is 6 GBK bytes, for 7 bytes in total.
    ''' Returns Nothing if anything throws.
    ''' </summary>
    Public Function ToBytes(cmd As EnumGBTerminalControlCmd) As Byte()
        Try
            Dim parameterStr As String = String.Empty
            For Each item As String In cmdParameterList
                ' A Nothing entry still emits its ';', which keeps the positions of later
                ' parameters unchanged.
                If item Is Nothing = False Then
                    If IsNumeric(item) Then
                        If item.Length = 0 Then
                            parameterStr &= String.Empty & ";"
                        Else
                            ' The value is turned into bytes with the system default encoding and
                            ' those bytes are read back as GBK. The text is thus reinterpreted,
                            ' not transcoded, before the final GBK encoding.
                            parameterStr &= System.Text.Encoding.GetEncoding("GBK").GetString(System.Text.Encoding.Default.GetBytes(item)) & ";"

                        End If
                    Else
                        parameterStr &= System.Text.Encoding.GetEncoding("GBK").GetString(System.Text.Encoding.Default.GetBytes(item)) & ";"

                    End If
                Else
                    parameterStr &= String.Empty & ";"
                End If
            Next item
            Dim para As Byte() = System.Text.Encoding.GetEncoding("GBK").GetBytes(parameterStr)
            ' VB treats para.Length as the upper bound, which gives para.Length + 1 elements: one
            ' for the command and the rest for the text.
            Dim datas(para.Length) As Byte
            Dim struct As Integer = 0
            ' The command occupies byte 0.
            datas(struct) = cmd
            struct += 1
            Array.Copy(para, 0, datas, struct, para.Length)
            Return datas
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetCmdArray")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the command from byte 0 and splits the GBK text after it on ';'. For the
    ''' server-connect command the fields are taken in a fixed order, and each assignment also
    ''' appends to cmdParameterList. Any other command only sets the ByRef output and returns True.
    ''' </summary>
    Public Function GetTerminalControlCmd(body As Byte(), ByRef terminalControlCmd As EnumGBTerminalControlCmd) As Boolean
        Try
            Dim struct As Integer = 0
            terminalControlCmd = body(struct)
            struct += 1
            ' body.Length - 1 is the number of text bytes after the command byte. A trailing ';'
            ' produces an empty last element, and an empty body throws at body(0).
            Dim msgStrArray As String() = System.Text.Encoding.GetEncoding("GBK").GetString(body, struct, body.Length - 1).Split(";"c)
            struct = 0
            Select Case terminalControlCmd
                Case EnumGBTerminalControlCmd.控制终端连接指定服务器
                    连接控制 = CByte(msgStrArray(struct))
                    struct += 1
                    监控平台鉴权码 = msgStrArray(struct)
                    struct += 1
                    拨号点名称 = msgStrArray(struct)
                    struct += 1
                    拨号用户名 = msgStrArray(struct)
                    struct += 1
                    拨号密码 = msgStrArray(struct)
                    struct += 1
                    地址 = msgStrArray(struct)
                    struct += 1
                    ' The string is converted implicitly to UInt16, so non-numeric or out-of-range
                    ' text throws. A message with fewer than nine fields throws
                    ' IndexOutOfRangeException. In both cases the catch returns False, and the
                    ' fields assigned earlier keep their values.
                    TCP端口 = msgStrArray(struct)
                    struct += 1
                    UDP端口 = msgStrArray(struct)
                    struct += 1
                    连接到指定服务器时限 = msgStrArray(struct)
                    Exit Select
                Case Else
                    Exit Select
            End Select
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTerminalControlCmd")
        End Try
        Return False
    End Function


    ''' <summary>
    ''' The members take the default values 0 and 1, and these are what the setter writes into the
    ''' parameter list.
    ''' </summary>
    Public Enum 连接控制Enum As Byte
        切换到指定监控平台服务器
        切换到原缺省平台服务器
    End Enum

    Public Property cmdParameterList As List(Of String)
        Get
            Return cmdParameterListValue
        End Get
        Set(value As List(Of String))
            cmdParameterListValue = value
        End Set
    End Property
    Dim 连接控制Value As 连接控制Enum

    Public Property 连接控制 As 连接控制Enum
        Get
            Return 连接控制Value
        End Get
        Set(value As 连接控制Enum)
            连接控制Value = value
            ' The Byte is appended as its decimal text; for example, the second member appends
            ' "1".
            Me.cmdParameterList.Add(CByte(value))
        End Set
    End Property

    Dim 拨号点名称Value As String
    Public Property 拨号点名称 As String
        Get
            Return 拨号点名称Value
        End Get
        Set(value As String)
            拨号点名称Value = value
            Me.cmdParameterList.Add(value)

        End Set
    End Property

    Dim 拨号用户名Value As String
    Public Property 拨号用户名 As String
        Get
            Return 拨号用户名Value
        End Get
        Set(value As String)
            拨号用户名Value = value
            Me.cmdParameterList.Add(value)
        End Set
    End Property

    Dim 拨号密码Value As String
    Public Property 拨号密码 As String
        Get
            Return 拨号密码Value
        End Get
        Set(value As String)
            拨号密码Value = value
            Me.cmdParameterList.Add(value)
        End Set
    End Property

    Dim 地址Value As String

    Public Property 地址 As String
        Get
            Return 地址Value
        End Get
        Set(value As String)
            地址Value = value
            Me.cmdParameterList.Add(value)
        End Set
    End Property

    Dim TCP端口Value As UInt16

    Public Property TCP端口 As UInt16
        Get
            Return TCP端口Value
        End Get
        Set(value As UInt16)
            TCP端口Value = value
            ' The port is appended as decimal text, so 8080 becomes "8080".
            Me.cmdParameterList.Add(value)
        End Set
    End Property

    Dim UDP端口Value As UInt16

    Public Property UDP端口 As UInt16
        Get
            Return UDP端口Value
        End Get
        Set(value As UInt16)
            UDP端口Value = value
            Me.cmdParameterList.Add(value)
        End Set
    End Property

    Dim 制造商IDValue As String

    Public Property 制造商ID As String
        Get
            Return 制造商IDValue
        End Get
        Set(value As String)
            制造商IDValue = value
            Me.cmdParameterList.Add(value)
        End Set
    End Property

    Dim 监控平台鉴权码Value As String

    Public Property 监控平台鉴权码 As String
        Get
            Return 监控平台鉴权码Value
        End Get
        Set(value As String)
            监控平台鉴权码Value = value
            Me.cmdParameterList.Add(value)
        End Set
    End Property

    Dim 硬件版本Value As String

    Public Property 硬件版本 As String
        Get
            Return 硬件版本Value
        End Get
        Set(value As String)
            硬件版本Value = value
            Me.cmdParameterList.Add(value)
        End Set
    End Property

    Dim 固件版本Value As String

    Public Property 固件版本 As String
        Get
            Return 固件版本Value
        End Get
        Set(value As String)
            固件版本Value = value
            Me.cmdParameterList.Add(value)
        End Set
    End Property

    Dim URL地址Value As String

    Public Property URL地址 As String
        Get
            Return URL地址Value
        End Get
        Set(value As String)
            URL地址Value = value
            Me.cmdParameterList.Add(value)
        End Set
    End Property

    Dim 连接到指定服务器时限Value As UInt16

    Public Property 连接到指定服务器时限 As UInt16
        Get
            Return 连接到指定服务器时限Value
        End Get
        Set(value As UInt16)
            连接到指定服务器时限Value = value
            Me.cmdParameterList.Add(value)
        End Set
    End Property

    Dim 连接到指定服务器结束时间Value As Long

    Public Property 连接到指定服务器结束时间 As Long
        Get
            Return 连接到指定服务器结束时间Value
        End Get
        Set(value As Long)
            连接到指定服务器结束时间Value = value
            ' The Long is appended as plain decimal text, with no date formatting applied.
            Me.cmdParameterList.Add(value)
        End Set
    End Property

    Dim ftpPassValue As String
    Public Property FtpPass As String
        Get
            Return ftpPassValue
        End Get
        Set(value As String)
            ftpPassValue = value
            Me.cmdParameterList.Add(value)
        End Set
    End Property

    Dim ftpUsernameValue As String
    Public Property FtpUserName As String
        Get
            Return ftpUsernameValue
        End Get
        Set(ByVal value As String)
            ftpUsernameValue = value
            Me.cmdParameterList.Add(value)
        End Set
    End Property

End Class
End Namespace
