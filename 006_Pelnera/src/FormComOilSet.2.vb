' Shows and edits one unit's ComOil settings, which travel as comma-separated commands through
' FrmMain.SendMsgToComm. On load the form asks for the current settings of the unit in vsn.
' DisplayComOil fills the controls from returned values, and ResetValue zeroes them. The save
' button reads the controls back and sends them in a fixed field order, so vsn must be set before
' the form is shown.
Imports Serilog
Imports System.Security.Cryptography
Imports CommonDll
Imports System.Math

Public Class FormComOilSet

    Private Sub FormComOilSet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' vsn is sent as the command argument. If it was never set, the Integer default of 0 is
        ' sent.
        FrmMain.SendMsgToComm("cmdcomoilset,list", vsn)
    End Sub

    Private vsnValue As Integer
    Property vsn() As Integer
        Get
            Return vsnValue
        End Get
        Set(ByVal value As Integer)
            vsnValue = value
        End Set
    End Property

    Private Sub ButtonComOilSet_Click(sender As Object, e As EventArgs) Handles ButtonComOilSet.Click
        Try
            Dim isRoll As Byte = ConvertBooleanToByte(Me.CheckBoxIsRoll.Checked)
            Dim isOilEnable As Byte = ConvertBooleanToByte(Me.CheckBoxEnableComOil.Checked)
            ' CSng and CInt throw on empty or non-numeric text, which the handler below reports as
            ' a format error. CInt also rounds, so "2.5" becomes 2.
            Dim oilBoxHeight As Single = CSng(TextBoxOilBoxHeight.Text)
            Dim oilBoxFull As Integer = CInt(TextBoxOilBox.Text)
            Dim sensorLen As Single = CSng(TextBoxSensorLen.Text)
            Dim comType As Integer = CInt(ComboBoxComType.Text)

            ' Field order is vsn, enable, roll, full, height, sensor length, type. This differs
            ' from DisplayComOil's parameter order, so keep both in step when changing either.
            FrmMain.SendMsgToComm("cmdcomoilset,save", CStr(vsn) & "," & isOilEnable & "," & isRoll & "," & oilBoxFull & "," & oilBoxHeight & "," & sensorLen & "," & comType)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonComOilSet_Click")
            MsgBox("格式错误！", MsgBoxStyle.Critical, appDisplayTitle)
        End Try
    End Sub
    ''' <summary>
    ''' Numbers are assigned straight to Text through implicit conversion.
    ''' </summary>
    Public Sub DisplayComOil(isRoll As Byte, isOilEnable As Byte, oilBoxHeight As Single, oilBoxFull As Integer, sensorLen As Single, comType As Integer)
        Try
            TextBoxOilBox.Text = oilBoxFull
            TextBoxOilBoxHeight.Text = oilBoxHeight
            TextBoxSensorLen.Text = sensorLen
            CheckBoxEnableComOil.Checked = ConvertByteToBoolean(isOilEnable)
            CheckBoxIsRoll.Checked = ConvertByteToBoolean(isRoll)
            ComboBoxComType.Text = comType
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DisplayComOil")
        End Try
    End Sub
    Public Sub ResetValue()
        Try

            TextBoxOilBox.Text = 0
            TextBoxOilBoxHeight.Text = 0
            TextBoxSensorLen.Text = 0
            CheckBoxEnableComOil.Checked = False
            CheckBoxIsRoll.Checked = False
            ComboBoxComType.Text = 0
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DisplayComOil")
        End Try
    End Sub

    Private Sub ButtonComOilSetClose_Click(sender As Object, e As EventArgs) Handles ButtonComOilSetClose.Click
        Me.Close()
    End Sub
End Class
