' Provides a serial-port settings control: combo boxes for port name, baud rate, parity, data
' bits, stop bits and handshake each copy their value into a field through a change handler, and
' one toggle button opens or closes a SerialPort built from those fields. Received bytes are
' framed by a 100 ms timer. The DataReceived handler starts the timer, and when it elapses all
' pending bytes are read and raised as portDataReceived. The port's other events are re-raised
' with the port name added, and errors from UI handlers are reported through RecError instead of
' being thrown.
#Region "Option"
Option Explicit On
Option Strict On
#End Region

#Region "Import"
Imports System.IO.Ports
Imports CommonDll.ClassMyLog
Imports WindowsControlLibrary.UserControlComList

#End Region


Public Class UserControlComList

    ''' <summary>
    ''' Each member's value equals the rate it names, so converting a member to Integer gives the
    ''' baud rate directly.
    ''' </summary>
    Public Enum EnumBaudrates
        _2400 = 2400
        _4800 = 4800
        _9600 = 9600
        _19200 = 19200
        _38400 = 38400
        _57600 = 57600
        _115200 = 115200
    End Enum
#Region "COM-属性"

    ''' <summary>
    ''' Stays Nothing until ComboBoxComList_TextChanged accepts a listed name; while it is Nothing,
    ''' the open branch in ButtonOC_Click does nothing.
    ''' </summary>
    Private portNameValue As String = Nothing
    Public Property PortName() As String
        Get
            Return portNameValue
        End Get
        Set(ByVal value As String)
            portNameValue = value
        End Set
    End Property

    ''' <summary>
    ''' Declared WithEvents, so the Handles clauses below follow whatever instance is stored here;
    ''' reassigning it in ButtonOC_Click moves those handlers to the new port.
    ''' </summary>
    Private WithEvents portValue As New SerialPort
    ''' <summary>
    ''' Returns the current instance only; each reopen replaces it, so a caller holding an earlier
    ''' result keeps the old, closed port.
    ''' </summary>
    Public Function Port() As SerialPort
        Return portValue
    End Function

    Public Event RecError(ByVal o As Object, ByVal errorStr As String)

    ''' <summary>
    ''' Setting the data sources and selected indexes changes the combo boxes' text, which fires the
    ''' TextChanged handlers that fill the parity, stop-bit and data-bit fields.
    ''' </summary>
    Private Sub UserControlComList_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            With My.Computer.Ports
                ComboBoxComList.DataSource = .SerialPortNames
                If .SerialPortNames.Count > 0 Then
                    ComboBoxComList.SelectedIndex = 0
                End If
            End With
            ComboBoxCrcBit.DataSource = System.Enum.GetValues(GetType(System.IO.Ports.Parity))
            ComboBoxCrcBit.SelectedIndex = 0

            ComboBoxDataBits.Text = CStr(8)

            ComboBoxStopBit.DataSource = System.Enum.GetValues(GetType(System.IO.Ports.StopBits))
            ' Enum.GetValues returns StopBits sorted by value, so index 1 is StopBits.One rather
            ' than None.
            ComboBoxStopBit.SelectedIndex = 1

            ' The quiet period used to group incoming bytes into one frame.
            th.Interval = 100
        Catch ex As Exception
            RaiseEvent RecError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Used when the baud combo box text never parses; a failed parse keeps the previous value.
    ''' </summary>
    Private baudRate As Integer = 9600
    Public Property PortParity() As System.IO.Ports.Parity
        Get
            Return portParityValue
        End Get
        Set(ByVal value As System.IO.Ports.Parity)
            portParityValue = value
        End Set
    End Property
    Private portParityValue As System.IO.Ports.Parity

    Public Property PortStopBits() As System.IO.Ports.StopBits
        Get
            Return portStopBitsValue
        End Get
        Set(ByVal value As System.IO.Ports.StopBits)
            portStopBitsValue = value
        End Set
    End Property
    Private portStopBitsValue As System.IO.Ports.StopBits

    Public Property DataBits() As Integer
        Get
            Return dataBitsValue
        End Get
        Set(ByVal value As Integer)
            dataBitsValue = value
        End Set
    End Property
    Private dataBitsValue As Integer

    Public Event HandShake(ByVal sender As Object, ByVal hsStr As String)
    Public Sub New()
        InitializeComponent()
        ' The handshake list holds enum names as strings, so ButtonOC_Click parses the selected
        ' name back into a Handshake value when opening.
        ComboBoxHs.DataSource = System.Enum.GetNames(GetType(System.IO.Ports.Handshake))
    End Sub

#End Region

#Region "COM-控制按钮"
    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a thread-pool thread, so portDataReceived handlers
    ''' do not run on the UI thread.
    ''' </summary>
    Dim WithEvents th As New System.Timers.Timer
    Private Sub ButtonOC_Click(sender As Object, e As EventArgs) Handles ButtonOC.Click
        Try
            ' The button caption chooses the action, and SetButtonText keeps it in step with the
            ' port state.
            Select Case ButtonOC.Text
                Case "打开"
                    With My.Computer.Ports
                        If PortName IsNot Nothing Then
                            ' The current port is closed before the field is replaced, so its
                            ' handle is released before the new port opens.
                            portValue.Close()
                            portValue = New SerialPort(PortName, baudRate, PortParity, DataBits, PortStopBits)

                            portValue.Handshake = CType(System.Enum.Parse(GetType(System.IO.Ports.Handshake), CStr(ComboBoxHs.SelectedItem)), System.IO.Ports.Handshake)
                            ' Raised before Open, so listeners get the handshake name even when
                            ' Open then throws.
                            RaiseEvent HandShake(sender, CStr(ComboBoxHs.SelectedItem))

                            portValue.Open()
                            RaiseEvent portOpened(sender)
                        End If

                    End With
                Case "关闭"
                    With My.Computer.Ports
                        portValue.Close()
                    End With
            End Select
            SetButtonText()
            ' Raised after either branch, including when PortName is Nothing and nothing was
            ' opened.
            RaiseEvent portStatusChanged(New Object, PortName, portValue.IsOpen, portValue)
        Catch ex As Exception
            RaiseEvent RecError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Flag is True, so the first case matches an open port: the caption becomes the close label
    ''' and the settings are locked.
    ''' </summary>
    Public Sub SetButtonText()
        Dim flag As Boolean = True
        Try
            If portValue Is Nothing Then
                Return
            End If
            Select Case portValue.IsOpen
                Case flag
                    ButtonOC.Text = "关闭"
                    SetComponetState(False)
                Case Else
                    ButtonOC.Text = "打开"
                    SetComponetState(True)
            End Select
        Catch ex As Exception
            RaiseEvent RecError(New Object, ex.Message)

        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Only the six combo boxes are toggled; the open/close button stays usable.
    ''' </summary>
    Public Sub SetComponetState(b As Boolean)
        ComboBoxBaudrate.Enabled = b
        ComboBoxComList.Enabled = b
        ComboBoxCrcBit.Enabled = b
        ComboBoxDataBits.Enabled = b
        ComboBoxStopBit.Enabled = b
        ComboBoxHs.Enabled = b
    End Sub

    Private Sub portValue_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles portValue.DataReceived
        '收到数据后启动计时，计时结束时一次性读取缓冲区中的数据（组帧）

        Try
            ' Bytes that arrive before the timer elapses stay in the driver buffer and are read
            ' together in th_Elapsed.
            th.Start()
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "portValue_DataReceived")
        End Try

    End Sub
    Private Sub th_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles th.Elapsed
        Try
            ' Stopping first lets the next DataReceived start a fresh cycle for the following
            ' frame.
            th.Stop()
            ' A local reference keeps BytesToRead and Read on the same instance even if the field
            ' is replaced meanwhile.
            Dim sp As SerialPort = portValue
            Dim buff(sp.BytesToRead - 1) As Byte
            ' Read returns only the bytes actually copied, and the resize trims buff to that
            ' count, so an empty burst yields an empty array. buff is sized to all pending
            ' bytes, so the whole burst is read at once.
            Dim length As Integer = sp.Read(buff, 0, buff.Length)
            Array.Resize(buff, length)

            ' No SerialDataReceivedEventArgs is passed; subscribers get only the bytes and the
            ' port name.
            RaiseEvent portDataReceived(New Object, Nothing, buff, PortName)
            sp = Nothing
        Catch ex As Exception
            MsgBox("serila:" & ex.Message)
        End Try
    End Sub
    Sub BatchReadThread()
    End Sub

    ''' <summary>
    ''' The Disposed, ErrorReceived and PinChanged handlers pass the port's arguments through and
    ''' add PortName.
    ''' </summary>
    Private Sub portValue_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles portValue.Disposed
        RaiseEvent portDisposed(sender, e, PortName)
    End Sub

    Private Sub portValue_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles portValue.ErrorReceived
        RaiseEvent portErrorReceived(sender, e, PortName)
    End Sub

    Private Sub portValue_PinChanged(ByVal sender As Object, ByVal e As System.IO.Ports.SerialPinChangedEventArgs) Handles portValue.PinChanged
        RaiseEvent portPinChanged(sender, e, PortName)
    End Sub

    Public Event portOpened(ByVal sender As Object)
    Public Event portDataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs, ByVal buff As Byte(), ByVal portName As String)
    Public Event portDisposed(ByVal sender As Object, ByVal e As System.EventArgs, ByVal portName As String)
    Public Event portErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs, ByVal portName As String)
    Public Event portPinChanged(ByVal sender As Object, ByVal e As System.IO.Ports.SerialPinChangedEventArgs, ByVal portName As String)
    Public Event portStatusChanged(ByVal sender As Object, ByVal portName As String, ByVal status As Boolean, ByVal sp As SerialPort)


    Private Sub ComboBoxComList_TextChanged(sender As Object, e As EventArgs) Handles ComboBoxComList.TextChanged
        Try
            ' Typing fires this handler for each character, so a partial name is rejected with a
            ' message box and PortName keeps its last valid value.
            Dim portNamel As String = ComboBoxComList.Text
            With My.Computer.Ports
                If .SerialPortNames.Count = 0 Then
                    MsgBox("没有串口?", MsgBoxStyle.Critical)
                Else
                    If Not .SerialPortNames.Contains(portNamel) Then
                        MsgBox("必须选择一个，不能修改名称", MsgBoxStyle.Critical)
                    Else
                        PortName = portNamel
                    End If
                End If
            End With
        Catch ex As Exception
            RaiseEvent RecError(sender, ex.Message)
        End Try

    End Sub

    Private Sub ComboBoxBaudrate_TextChanged(sender As Object, e As EventArgs) Handles ComboBoxBaudrate.TextChanged
        Try
            ' For example, "115200" becomes 115200, while empty or non-numeric text makes CInt
            ' throw, leaving baudRate unchanged.
            baudRate = CInt(ComboBoxBaudrate.Text)
        Catch ex As Exception
            RaiseEvent RecError(sender, ex.Message)
        End Try
    End Sub

    Private Sub ComboBoxCrcBit_TextChanged(sender As Object, e As EventArgs) Handles ComboBoxCrcBit.TextChanged
        Try
            ' The text is an enum name from the data source, such as "Even"; Enum.Parse throws on
            ' any other text, and PortParity then keeps its old value.
            PortParity = CType(System.Enum.Parse(GetType(System.IO.Ports.Parity), ComboBoxCrcBit.Text), System.IO.Ports.Parity)
        Catch ex As Exception
            RaiseEvent RecError(sender, ex.Message)
        End Try
    End Sub

    Private Sub ComboBoxDataBits_TextChanged(sender As Object, e As EventArgs) Handles ComboBoxDataBits.TextChanged
        Try
            ' The default "8" set in the Load handler gives 8; text that is not a number throws
            ' and is reported through RecError.
            DataBits = CType(ComboBoxDataBits.Text, Integer)
        Catch ex As Exception
            RaiseEvent RecError(sender, ex.Message)
        End Try
    End Sub

    Private Sub ComboBoxStopBit_TextChanged(sender As Object, e As EventArgs) Handles ComboBoxStopBit.TextChanged
        Try
            PortStopBits = CType(System.Enum.Parse(GetType(System.IO.Ports.StopBits), ComboBoxStopBit.Text), System.IO.Ports.StopBits)
        Catch ex As Exception
            RaiseEvent RecError(sender, ex.Message)
        End Try
    End Sub

    Private Sub ComboBoxHs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxHs.SelectedIndexChanged

    End Sub


    Private Sub ComboBoxHs_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBoxHs.SelectionChangeCommitted

    End Sub
End Class
