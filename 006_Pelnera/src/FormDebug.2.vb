' Debug form that shows timestamped received and sent data in one rich text box and sends typed
' text out through SendMsgToComm. BatchRec can be called from any thread and uses BeginInvoke to
' move the work onto the form thread, where BatchRecInvoke decodes the hex and appends it. The
' send button turns the three combo box selections back into byte values, echoes the text through
' BatchSend and then sends a comma-separated payload with tid.
Imports WindowsControlLibrary
Imports NetLibrary.ModuleHex
Imports WindowsControlLibrary.GBPlatform

Partial Public Class FormDebug
    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

    Private Sub FormDebug_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        With Me.ComboBoxTransDataMode
            ' The lists hold enum names as strings, so the send handler must parse SelectedItem
            ' back into an enum value.
            .DataSource = [Enum].GetNames(GetType(EnumTransDataMode))
        End With
        With Me.ComboBoxTransDataFormat
            .DataSource = [Enum].GetNames(GetType(NetLibrary.ModuleEnum.EnumTransDataFormat))
        End With
        With Me.ComboBoxDataTransType
            .DataSource = [Enum].GetNames(GetType(EnumGBDataTransType))
        End With
    End Sub

    Public Property tid As String
        Get
            Return tidValue
        End Get
        Set(value As String)
            tidValue = value
        End Set
    End Property

    Public Property vno As String
        Get
            Return vnoValue
        End Get
        Set(value As String)
            vnoValue = value
        End Set
    End Property

    ''' <summary>
    ''' 批量接收数据
    ''' </summary>
    ''' <param name="srcHex"></param>
    Public Sub BatchRec(ByVal srcHex As String)
        '必须在非窗体线程中使用Begininvoke方法来调用代理为InvokeDelegate的函数
        If Me.InvokeRequired Then
            ' BeginInvoke returns without waiting, so the text is appended later on the form
            ' thread.
            Me.BeginInvoke(New DelegateBatchRec(AddressOf BatchRecInvoke), New Object() {srcHex})
        Else  '在窗体线程上则直接调用
            BatchRecInvoke(srcHex)
        End If
    End Sub

    Public Sub BatchRecInvoke(ByVal srcHex As String)
        ' Empty input returns early and adds no line.
        If srcHex.Length = 0 Then Return
        With Me.RichTextBoxRec
            Dim bytes As Byte() = NetLibrary.ModuleHex.ConvertHexStringToArray(srcHex)
            ' Each line shows the time, "---", the dash-separated hex, then the same bytes decoded
            ' with the system default encoding, e.g. "41-42AB".
            .AppendText($"{Now.ToString("yyyy-MM-dd HH:mm:ss")}---{BitConverter.ToString(bytes)}{System.Text.Encoding.Default.GetString(bytes)}{vbCrLf}")
            .ScrollToCaret()
        End With
    End Sub

    ''' <summary>
    ''' 批量显示发送
    ''' </summary>
    ''' <param name="sendStr"></param>
    Public Sub BatchSend(ByVal sendStr As String)
        If sendStr.Length = 0 Then Return
        With Me.RichTextBoxRec
            .AppendText($"{Now.ToString("yyyy-MM-dd HH:mm:ss")}---{sendStr}{vbCrLf}")
            .ScrollToCaret()
        End With
    End Sub

    Private Sub YnButtonSend_Click(sender As Object, e As EventArgs) Handles YnButtonSend.Click
        ' Each name is parsed back to its enum value and narrowed to a Byte for the payload.
        Dim mode As Byte = CByte([Enum].Parse(GetType(EnumTransDataMode), CStr(Me.ComboBoxTransDataMode.SelectedItem)))
        Dim dataFormat As Byte = CByte([Enum].Parse(GetType(NetLibrary.ModuleEnum.EnumTransDataFormat), CStr(Me.ComboBoxTransDataFormat.SelectedItem)))
        Dim dataTransType As Byte = CByte([Enum].Parse(GetType(EnumGBDataTransType), CStr(Me.ComboBoxDataTransType.SelectedItem)))

        ' Trimming means text that is only whitespace sends and echoes nothing.
        Dim sendString As String = Trim(Me.TextBoxSend.Text)
        If sendString.Length = 0 Then Return
        Me.BatchSend(sendString)
        Dim srcStrBytes As Byte() = System.Text.Encoding.GetEncoding("gbk").GetBytes(sendString)
        ' Text "AB" gives GBK bytes 41 42, so the payload reads tid,4142, followed by the three
        ' numeric selections.
        SendMsgToComm(EnumCommCmd.TID_CMD_2C0, $"{Me.tid},{BitConverter.ToString(srcStrBytes).Replace("-", "")},{mode},{dataFormat},{dataTransType}")
    End Sub

    Private Sub YnButtonClear_Click(sender As Object, e As EventArgs) Handles YnButtonClear.Click
        With Me.RichTextBoxRec
            .Clear()
        End With
    End Sub

    Public Delegate Sub DelegateBatchRec(ByVal srcHex As String)
End Class
