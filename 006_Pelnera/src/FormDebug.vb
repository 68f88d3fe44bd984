' A debug window that logs device traffic in a rich text box and sends typed text to a device
' through the communication server. On load, the combo boxes are filled with enum names. On send,
' the selected names are parsed back to byte codes and joined with tid and the GBK hex of the text
' into one comma-separated command. Incoming hex arrives through BatchRec, which moves the work
' onto the UI thread before it is logged.
Imports WindowsControlLibrary
Imports WindowsControlLibrary.GBPlatform
Public Class FormDebug
    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    Private Sub FormDebug_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        With ComboBoxTransDataMode
            ' DataSource holds plain name strings, so SelectedItem is later a String that
            ' Enum.Parse can turn back into the enum value.
            .DataSource = System.Enum.GetNames(GetType(EnumTransDataMode))
        End With
        With ComboBoxTransDataFormat
            .DataSource = System.Enum.GetNames(GetType(EnumTransDataFormat))
        End With
        With ComboBoxDataTransType
            .DataSource = System.Enum.GetNames(GetType(EnumGBDataTransType))
        End With
    End Sub
    ''' <summary>
    ''' tid is sent as the first field of every command and stays empty unless a caller sets it.
    ''' </summary>
    Dim tidValue As String = ""
    Public Property tid() As String
        Get
            Return tidValue
        End Get
        Set(ByVal value As String)
            tidValue = value
        End Set
    End Property
    Dim vnoValue As String = ""
    Public Property vno() As String
        Get
            Return vnoValue
        End Get
        Set(ByVal value As String)
            vnoValue = value
        End Set
    End Property

    '处理GPRS/TCP端口数据
    Public Delegate Sub DelegateBatchRec(ByVal srcHex As String)
    ''' <summary>
    ''' 批量添加，收到数据
    ''' </summary>
    ''' <param name="srcHex"></param>
    ''' <remarks></remarks>
    Sub BatchRec(ByVal srcHex As String)
        ' Calls from another thread queue BatchRecInvoke on the UI thread with BeginInvoke, so the
        ' caller does not wait for the text box update.
        If Me.InvokeRequired Then
            BeginInvoke(New DelegateBatchRec(AddressOf BatchRecInvoke), New Object() {srcHex})
            Exit Sub
        End If
        BatchRecInvoke(srcHex)
    End Sub
    Sub BatchRecInvoke(ByVal srcHex As String)
        If srcHex.Length = 0 Then Exit Sub
        Dim srcBytes() As Byte
        With RichTextBoxRec
            srcBytes = NetLibrary.ModuleHex.ConvertHexStringToArray1(srcHex)
            ' Each entry shows the time, the dash-separated bytes, then those bytes decoded with
            ' the system default encoding, e.g. hex "4142" gives "41-42AB".
            .AppendText(String.Format("{0}---{1}{2}{3}", Now.ToString("yyyy-MM-dd HH:mm:ss"), BitConverter.ToString(srcBytes), System.Text.Encoding.Default.GetString(srcBytes), vbCrLf))
            .ScrollToCaret()
        End With
    End Sub

#Region "调试发送与接收"
    Sub BatchSend(ByVal sendStr As String)
        If sendStr.Length = 0 Then Exit Sub
        With RichTextBoxRec
            .AppendText(String.Format("{0}---{1}{2}", Now.ToString("yyyy-MM-dd HH:mm:ss"), sendStr, vbCrLf))
            '移动插入符号到末尾。ScrollToCaret方法是将光标移动到当前插入点位置。  
            .ScrollToCaret()
        End With
    End Sub
    Private Sub YnButtonSend_Click(sender As Object, e As EventArgs) Handles YnButtonSend.Click
        ' Each selection is parsed by its name and narrowed to a byte so it can go into the
        ' command as a number.
        Dim transDataMode As Byte = CByte(System.Enum.Parse(GetType(EnumTransDataMode), CStr(ComboBoxTransDataMode.SelectedItem)))   '传输模式
        Dim transDataFormat As Byte = CByte(System.Enum.Parse(GetType(EnumTransDataFormat), CStr(ComboBoxTransDataFormat.SelectedItem))) '传输协议
        Dim dataTransType As Byte = CByte(System.Enum.Parse(GetType(EnumGBDataTransType), CStr(ComboBoxDataTransType.SelectedItem)))     '数传类型

        Dim sendStr As String = Trim(Me.TextBoxSend.Text)
        If sendStr.Length = 0 Then Exit Sub
        BatchSend(sendStr)
        Dim txbuf() As Byte = System.Text.Encoding.GetEncoding("gbk").GetBytes(sendStr)
        ' Example: tid "T1" and text "AB" give "T1,4142,m,f,t", where m, f and t are the numeric
        ' codes of the three selections.
        SendMsgToComm(EnumCommCmd.CmdSendDataByTranData, String.Format("{0},{1},{2},{3},{4}", tid, BitConverter.ToString(txbuf).Replace("-", ""), transDataMode, transDataFormat, dataTransType))  '通过通讯服务器发送指令到MCU，可用,可通过串口/GSM/GPRS
    End Sub

    Private Sub YnButtonClear_Click(sender As Object, e As EventArgs) Handles YnButtonClear.Click
        Me.RichTextBoxRec.Clear()
    End Sub

#End Region

End Class
