' Shows an info text with a reply box; OK sends a comma-separated "postquery" report with the info
' ID, the cleaned reply and the interval, while Cancel only closes. Set UiInfo, UiInfoID and
' interval before showing the dialog, since OK reads them.
Imports CommonDll
Imports WindowsControlLibrary

Public Class DialogRecMsg
    Private intervalValue As Integer
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            ' The result is set before sending, so the caller still sees OK if the send throws and
            ' is only logged.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Dim strInfo As String = Trim(Me.TextBoxInfoAck.Text)
            ' Full-width replacements keep a reply like "a,b" from splitting into extra fields of
            ' the message.
            strInfo = strInfo.Replace(",", "，")
            strInfo = strInfo.Replace(";", "；")
            ' For ID 7, reply "yes" and interval 30, this sends "postquery,7,yes,30".
            SendMsgToCommReport(EnumCommCmd.CommCmdINFOQueryRep, "postquery," & UiInfoID & "," & strInfo & "," & interval)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "OK_Button_Click")
        End Try
        ' Runs after the Catch, so the dialog closes whether or not sending succeeded.
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Cancel_Button_Click")
        End Try
    End Sub

    Public Property interval() As Integer
        Get
            Return Me.intervalValue
        End Get
        Set(ByVal value As Integer)
            Me.intervalValue = value
        End Set
    End Property

    Private uiInfoValue As String
    Public Property UiInfo() As String
        Get
            Return Me.uiInfoValue
        End Get
        Set(ByVal value As String)
            Me.uiInfoValue = value
            ' Setting the text here also makes it appear on the label.
            Me.LabelInfo.Text = value
        End Set
    End Property

    Private uiInfoIDValue As Integer
    Public Property UiInfoID() As Integer
        Get
            Return Me.uiInfoIDValue
        End Get
        Set(ByVal value As Integer)
            Me.uiInfoIDValue = value
        End Set
    End Property

    Private Sub DialogRecMsg_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
End Class
