' Lets the user choose which map points, lines or zones an alert report should cover, and for
' zones which alert types apply. MyShowType must be set before the form loads, because it selects
' which FrmMain manager's list Load passes into Pts. The Pts setter fills the checkbox list, and
' the OK button turns the checked names and alert options into one string for FormAlertReport.
Imports WindowsControlLibrary.Mapx

Public Class FormZoneAlertSelect
    Private plzManager As New WindowsControlLibrary.ClassPLZManager


    Private Sub FormZoneAlertSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Any other object type leaves Pts unset, so the list stays empty.
            Select Case MyShowType
                Case EnumMapxObjectType.miMapxPoint
                    Me.GroupBoxAlertType.Visible = False
                    Pts = FrmMain.PntManager.Pts
                Case EnumMapxObjectType.miMapxLine
                    Me.GroupBoxAlertType.Visible = False
                    Pts = FrmMain.LnManager.Pts
                Case EnumMapxObjectType.miMapxZone
                    Pts = FrmMain.ZoneManager.Pts
                    Me.GroupBoxAlertType.Visible = True
                Case Else

            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormZoneAlertSelect_Load")
        End Try

    End Sub
    Private showTypeValue As EnumMapxObjectType
    Property MyShowType() As EnumMapxObjectType
        Get
            Return Me.showTypeValue
        End Get
        Set(ByVal value As EnumMapxObjectType)
            Me.showTypeValue = value
            Dim strShowType As String
            ' The caption becomes the type text followed by "选择" (select).
            strShowType = plzManager.GetShowTypeStr(value)
            Me.Text = strShowType & "选择"
        End Set
    End Property


    Private ptsValue As List(Of MMapPoint)
    Property Pts() As List(Of MMapPoint)
        Get
            Return Me.ptsValue

        End Get
        Set(ByVal value As List(Of MMapPoint))
            Me.ptsValue = value
            With ListViewPointList

                ' Clear also removes the columns, so the single name column is added back on each
                ' assignment.
                .Clear()
                Dim p As New MMapPoint
                .Columns.Add("名称")
                Me.ListViewPointList.CheckBoxes = True

                ' Items follow the list's order, one per point, with duplicate names kept.
                For Each p In value

                    .Items.Add(p.PtName)

                Next
            End With

        End Set
    End Property

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim i As ListViewItem
        If MyShowType = EnumMapxObjectType.miMapxZone Then
            ' Only zones require at least one alert type; for points and lines the hidden
            ' checkboxes are still read below.
            If Me.CheckBoxInZone.Checked = False And Me.CheckBoxOutZone.Checked = False And Me.CheckBoxOverSpeed.Checked = False Then
                MsgBox("必须选择一项报警类型！", MsgBoxStyle.Critical, My.Settings.appTitle)
                Exit Sub
            End If
        End If
        Dim eventDetail As String = String.Empty

        ' With names "A" and "C" checked, eventDetail becomes "#A#C"; with none checked it stays
        ' empty.
        For Each i In Me.ListViewPointList.Items
            If i.Checked Then
                eventDetail = eventDetail & "#" & i.Text
            End If
        Next
        Dim SelectedForAlert As String
        ' The names and the three checkbox results are split by "//", and the checkbox results are
        ' joined by "#".
        SelectedForAlert = eventDetail & "//" & _
        Functions.IsCheckBoxChecked(Me.CheckBoxInZone) & "#" & _
        Functions.IsCheckBoxChecked(Me.CheckBoxOutZone) & "#" & _
        Functions.IsCheckBoxChecked(Me.CheckBoxOverSpeed)

        ' The form closes whether or not any item was checked.
        FormAlertReport.DownloadSelectedStr = SelectedForAlert
        Me.Close()

    End Sub


End Class
