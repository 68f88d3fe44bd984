''' <summary>
''' Shows a received message in a label and, on OK, sends a postquery reply built from the message
''' ID and the typed acknowledgement; Cancel only closes the dialog.
''' </summary>
Public Class DialogRecMsg
    Inherits WindowsControlLibrary.MyControls.YWinForm

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            ' DialogResult is set before sending, so it stays OK even if the send throws. Example:
            ' with UiInfoID 7 and text " ok ", the payload is "postquery,7,ok".
            SendMsgToCommReport(WindowsControlLibrary.EnumCommCmd.SendPostqueryMsg, "postquery," & CStr(UiInfoID) & "," & Trim(TextBoxInfoAck.Text))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "OK_Button_Click")
        End Try
        ' Close sits outside the Try, so the dialog closes even when sending fails.
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Cancel_Button_Click")
        End Try
    End Sub

    Private uiInfoValue As String
    Private uiInfoIDValue As Integer

    Public Property UiInfo() As String
        Get
            Return uiInfoValue
        End Get
        Set(ByVal value As String)
            uiInfoValue = value
            ' The setter also updates the label, so setting UiInfo before showing the dialog
            ' displays the message.
            Me.LabelInfo.Text = value
        End Set
    End Property
    Public Property UiInfoID() As Integer
        Get
            Return uiInfoIDValue
        End Get
        Set(ByVal value As Integer)
            ' Set this before OK is pressed, or the reply carries the default ID 0.
            uiInfoIDValue = value
        End Set
    End Property
    Private Sub DialogRecMsg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
End Class
