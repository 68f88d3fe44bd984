' Manages part of a dockable map form. It exposes the map route, temporary overlay, point list and
' login flag as plain properties, keeps the status-bar online counter, and shows a main-menu map
' item only while the form is active. On closing, only shutdown of the MDI parent saves the grid
' rows to lastPosFile and disposes the map. InitAlertLable lays out the alert labels in a row,
' calling FormatLable to style each one and attach its tooltip.
Imports GMap.NET.MapProviders
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports MQTTnet.Client
Imports MQTTnet
Imports System
Imports System.Collections.Concurrent
Imports System.Drawing
Imports System.Threading
Imports System.Timers
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports Serilog.Sinks.File
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Web
Imports CommonDll

Partial Public Class FrmGisClientNew
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>
    ''' These properties only read and write backing fields, with no validation or change
    ''' notification, so setting one has no side effect.
    ''' </summary>
    Public Property NaviGMapRoute() As GMapRoute
        Get
            Return naviGMapRouteValue
        End Get
        Set(ByVal value As GMapRoute)
            naviGMapRouteValue = value
        End Set
    End Property

    Public Property navigateMapRout() As MapRoute
        Get
            Return navigateMapRoutValue
        End Get
        Set(ByVal value As MapRoute)
            navigateMapRoutValue = value
        End Set
    End Property

    ' 滚动定时器

    Public Property myTempPointLyr() As GMapOverlay
        Get
            Return myTempPointLyrValue
        End Get
        Set(ByVal value As GMapOverlay)
            myTempPointLyrValue = value
        End Set
    End Property

    Public Property MMapPoints() As List(Of PointLatLng)
        Get
            Return MMapPointsValue
        End Get
        Set(ByVal value As List(Of PointLatLng))
            MMapPointsValue = value
        End Set
    End Property

    Public Property loginOk() As Boolean
        Get
            Return loginOkValue
        End Get
        Set(ByVal value As Boolean)
            loginOkValue = value
        End Set
    End Property

    ' 定时器



    Public Sub ResetOnlineVehicleCount()
        onlineVehicleCount = 0
        ' Online count comes before the total, so with 25 grid rows the label reads "0/25".
        ToolStripStatusLabelOnline.Text = String.Format("{1}/{0}", DataGridViewDisp.RowCount, onlineVehicleCount)
    End Sub

    Private Sub FrmGisClientNew_Activated(sender As Object, e As EventArgs)
        ' Deactivate hides this item again, so it is visible only while this form is the active
        ' one.
        FrmMain.MyMenuStripMain.Items("ToolStripMenuItemMap").Visible = True
    End Sub

    Private Sub FrmGisClientNew_Deactivate(sender As Object, e As EventArgs)
        FrmMain.MyMenuStripMain.Items("ToolStripMenuItemMap").Visible = False
    End Sub

    Private Sub FrmGisClientNew_FormClosing(sender As Object, e As FormClosingEventArgs)
        Try
            ' A user close sets Cancel, so the docked form cannot be closed that way; any other
            ' close reason passes through with nothing done.
            Select Case e.CloseReason
                Case CloseReason.MdiFormClosing
                    With My.Computer.FileSystem
                        ' Both branches end in WriteLastPos, which writes the whole file itself;
                        ' an existing file is simply deleted first.
                        If .FileExists(lastPosFile) Then
                            .DeleteFile(lastPosFile)
                            WriteLastPos()
                        Else
                            WriteLastPos()
                        End If
                    End With
                    GMapMain.Dispose()
                Case CloseReason.UserClosing
                    e.Cancel = True
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FrmGisClientNew_FormClosing")
        End Try
    End Sub

    Public Sub WriteLastPos()
        Try
            Dim lastText As String = String.Empty
            For Each dr As DataGridViewRow In DataGridViewDisp.Rows
                For Each sDcell As DataGridViewCell In dr.Cells
                    ' A Nothing cell adds neither text nor separator, so the later values in that
                    ' row shift left by one position.
                    If sDcell.Value IsNot Nothing Then
                        Dim tempStr As String = CStr(sDcell.Value)
                        ' Commas and semicolons inside values become full-width so they cannot be
                        ' read as separators; a row with cells "A,B" and "C" is written as
                        ' "A，B,C,;".
                        tempStr = tempStr.Replace(",", "，")
                        tempStr = tempStr.Replace(";", "；")
                        lastText &= tempStr & ","
                    End If
                Next
                lastText &= ";"
            Next

            ' False replaces any content instead of appending; a failure is only logged, so form
            ' closing still continues.
            My.Computer.FileSystem.WriteAllText(lastPosFile, lastText, False)

        Catch ex As Exception
            Me.SystemLogWrite(ex.Message & "WriteLastPos")
        End Try
    End Sub

    Public Sub InitAlertLable()
        Try
            Dim x As Integer, y As Integer
            ' Every label is lwidth wide and placed right after the previous one on the top row,
            ' giving x offsets 0, 60, 120 up to 420 for the eight labels.
            Dim lwidth As Integer = 60
            y = 0 : x = 0
            FormatLable(LabelCutOff, x, y, Color.Red, lwidth, My.Resources.断电报警)
            x += lwidth
            FormatLable(LabelLongTimeStop, x, y, Color.Blue, lwidth, My.Resources.超时驾驶报警)
            x += lwidth
            FormatLable(LabelLowSpeed, x, y, Color.Brown, lwidth, My.Resources.怠速报警)
            x += lwidth
            FormatLable(LabelOverSpeed, x, y, Color.Green, lwidth, My.Resources.超速报警)
            x += lwidth
            FormatLable(LabelPathAway, x, y, Color.Cyan, lwidth, My.Resources.路线偏离报警)
            x += lwidth
            FormatLable(LabelPilaojiashi, x, y, Color.Black, lwidth, My.Resources.疲劳驾驶报警)
            x += lwidth
            FormatLable(LabelZoneIn, x, y, Color.Gray, lwidth, My.Resources.入区域报警)
            x += lwidth
            FormatLable(LabelZoneOut, x, y, Color.DarkCyan, lwidth, My.Resources.出区域报警)
        Catch ex As Exception
            SystemLogWrite("InitAlertLable" & ex.Message)
        End Try

    End Sub

    Public Sub FormatLable(lb As Label, x As Integer, y As Integer, color As Color, lwidth As Integer, img As Image)
        Try
            With lb
                ' Text is right-aligned and the image left-aligned inside a fixed lwidth by 20
                ' box, since AutoSize is off.
                .Text = preLabel & "无"
                .Image = img
                .TextAlign = ContentAlignment.MiddleRight
                .ImageAlign = ContentAlignment.MiddleLeft
                .AutoSize = False
                .Size = New Size(lwidth, 20)
                .Font = New Font("宋体", 10, FontStyle.Underline)
                .ForeColor = color
                .Location = New Point(x, y)
                ' Each call creates a new ToolTip whose title and text both come from
                ' ModuleLabelAlert.GetLabelAlertTips for this label, shown as a balloon.
                Dim ttTips As New ToolTip
                With ttTips
                    .ToolTipTitle = ModuleLabelAlert.GetLabelAlertTips(lb)
                    .ToolTipIcon = ToolTipIcon.Info
                    .UseFading = True
                    .UseAnimation = True
                    .IsBalloon = True
                    .SetToolTip(lb, ModuleLabelAlert.GetLabelAlertTips(lb))
                End With
            End With
        Catch ex As Exception
            SystemLogWrite("FormatLable" & ex.Message)
        End Try


    End Sub

End Class
