''' <summary>
''' A settings form for the oil options of the unit numbered by vsn. On load, it asks FrmMain to
''' send a list request for that vsn. DisplayComOil fills the controls from values passed in, and
''' ResetValue clears them to zero. The save button reads the controls back into numbers and sends
''' them as one comma-separated save message. vsn must be set before the form loads, because Load
''' sends it at once.
''' </summary>
Public Class FormComOilSet

    Private vsnValue As Integer

    Private Sub FormComOilSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If vsn was never set, the request carries "0".
        FrmMain.SendMsgToComm("cmdcomoilset,list", CStr(vsn))
        Return

    End Sub

    Public Property vsn As Integer
        Get
            Return vsnValue
        End Get
        Set(ByVal value As Integer)
            vsnValue = value
        End Set
    End Property

    Private Sub ButtonComOilSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonComOilSet.Click
        Dim IsOilEnable, IsRoll As Byte
        Dim ComType As Integer
        Dim oilBoxHeight As Single
        Dim oilBoxFull As Integer
        Dim VolArg1 As Single

        ' If any text box or the combo box does not parse as a number, CSng or CInt throws. The
        ' error is logged and a message box is shown, and nothing is sent.
        Try
            IsRoll = ConvertBooleanToByte(CheckBoxIsRoll.Checked)
            IsOilEnable = ConvertBooleanToByte(CheckBoxEnableComOil.Checked)
            oilBoxHeight = CSng(TextBoxOilBoxHeight.Text)
            oilBoxFull = CInt(TextBoxOilBox.Text)
            VolArg1 = CSng(TextBoxSensorLen.Text)

            ComType = CInt(ComboBoxComType.Text)

            ' The field order is vsn, enable, roll, full, height, sensor length, type. For
            ' example, vsn 3 with enable checked, roll unchecked, full 100, height 250, length 12
            ' and type 1 sends "3,1,0,100,250,12,1".
            FrmMain.SendMsgToComm("cmdcomoilset,save", CStr(vsn) & "," & CStr(IsOilEnable) & "," & CStr(IsRoll) & "," & CStr(oilBoxFull) & "," & CStr(oilBoxHeight) & "," & CStr(VolArg1) & "," & CStr(ComType))

            Return
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonComOilSet_Click")
            MsgBox("格式错误！", MsgBoxStyle.Critical, GetDisplayTitle)
        End Try
    End Sub

    ''' <summary>
    ''' The parameters take roll before enable, which is the reverse of the order the save message
    ''' uses.
    ''' </summary>
    Sub DisplayComOil(ByVal isRoll As Byte, ByVal isOilEnable As Byte, ByVal oilBoxHeight As Single, ByVal oilBoxFull As Integer, ByVal sensorLen As Single, ByVal comType As Integer)
        Try
            TextBoxOilBox.Text = CStr(oilBoxFull)
            TextBoxOilBoxHeight.Text = CStr(oilBoxHeight)
            TextBoxSensorLen.Text = CStr(sensorLen)
            CheckBoxEnableComOil.Checked = ConvertByteToBoolean(isOilEnable)
            CheckBoxIsRoll.Checked = ConvertByteToBoolean(isRoll)
            ComboBoxComType.Text = CStr(comType)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DisplayComOil")
        End Try
    End Sub

    Sub ResetValue()
        Try
            TextBoxOilBox.Text = CStr(0)
            TextBoxOilBoxHeight.Text = CStr(0)
            TextBoxSensorLen.Text = CStr(0)
            CheckBoxEnableComOil.Checked = False
            CheckBoxIsRoll.Checked = False
            ComboBoxComType.Text = CStr(0)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DisplayComOil")
        End Try
    End Sub

    Private Sub ButtonComOilSetClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonComOilSetClose.Click
        Me.Close()
    End Sub
End Class
