' Builds and refreshes the per-vehicle rows of the monitoring grid from incoming vehicle messages.
' DataGridDispAddDoInvoke takes a vehicle and its latest message and derives the direction,
' positioning, online, load, ignition and interval texts. It then finds or creates the vehicle's
' row through dataGridDispManager and writes everything with SetRowValues. GetExtendDisplay
' supplies the multi-line extended column text, which is filled only for existing rows while
' showDailyReport is off. Form-level switches such as the col*Enable, appInterval* and oilPercent
' flags decide which values appear and how they are formatted.
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.Convert
Imports CommonDll
Imports NetLibrary
Imports WindowsControlLibrary
Imports System.Runtime.InteropServices
Imports WeifenLuo.WinFormsUI.Docking
Imports MQTTnet
Imports Serilog

Partial Public Class FrmGisClientNew
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>
    ''' Each section is appended only when its col*Enable switch is on, but the acceleration,
    ''' ignition, load and data-usage sections are always appended. Any exception returns an empty
    ''' string rather than partial text.
    ''' </summary>
    Public Function GetExtendDisplay(sm As ClassSendMsg, oilPercent As Boolean, vi As ClassVehicleInfo) As String
        Try
            ' Integer division drops the remainder, so a Distance of 12345 shows as 12KM.
            Dim MyRecDistance As ULong = CLng(sm.Distance) \ 1000
            ' Integer division by 1 turns the altitude into a whole number before it is shown and
            ' passed to GetAltitudeDisplay.
            Dim MyRecAltitude As Integer = sm.altitude \ 1

            ' Int floors the value, so two decimals are kept without rounding: 23.456 becomes
            ' 23.45.
            Dim myRectemp As Double = Int(sm.temp * 100) / 100
            ' The voltage is treated as a fraction and shown as a percentage with two decimals:
            ' 0.8765 becomes 87.65.
            Dim myRecVoltage As Double = Int(sm.voltage * 10000) / 100
            Dim MyRecOil As Double
            ' In percent mode Oil is treated as a fraction, like the voltage. Otherwise it is
            ' multiplied by the vehicle's fullCostOil and rounded to two decimals through the "f2"
            ' text. If Oil is not numeric, MyRecOil stays 0.
            If oilPercent Then
                MyRecOil = Int(sm.Oil * 10000) / 100
            Else
                If IsNumeric(sm.Oil) Then
                    MyRecOil = CDbl((sm.Oil * CSng(vi.fullCostOil)).ToString("f2"))
                End If

            End If

            Dim sShow As String = String.Empty
            If colDistanceEnable Then
                sShow = sShow & String.Format("里程:{0}KM ", MyRecDistance)
            End If
            If colOilEnable Then
                If oilPercent Then
                    ' The oil and voltage entries end with a line break, while the other entries
                    ' are separated only by spaces.
                    sShow = sShow & String.Format("油量:{0}% ", MyRecOil.ToString("f2")) + vbCrLf
                Else
                    sShow = sShow & String.Format("油量:{0}升 ", MyRecOil.ToString("f2")) + vbCrLf
                End If
            End If

            If colAltitudeEnable Then
                ' GetAltitudeDisplay receives the default text, the numeric value and the user's
                ' altitude display settings, and its result is appended in place of the plain
                ' text.
                sShow = sShow & Functions.GetAltitudeDisplay(String.Format("海拔:{0}米 ", MyRecAltitude), MyRecAltitude, True, appUserConfigAltitudeEnabled, appUserConfigAltitudeTrueStr, appUserConfigAltitudeZeroStr, appUserConfigAltitudeFalseStr, appUserConfigAltitudeHeaderStr)
            End If
            If colTempEnable Then
                sShow = sShow & String.Format("温度:{0}度 ", myRectemp.ToString("f2"))
            End If

            If colVoltageEnable Then
                sShow = sShow & Functions.GetVoltageDisplay(String.Format("电量:{0}% ", myRecVoltage.ToString("f2")), myRecVoltage, True, appUserConfigVoltageEnable, appUserConfigVoltageTrue, appUserConfigVoltageZero, appUserConfigVoltageFalse, appUserConfigVoltageHeader) + vbCrLf
            End If

            If colPresureEnable Then
                sShow = sShow & String.Format(" 压力:{0}", sm.presure)
            End If

            If colWeightEnable Then
                sShow = sShow & String.Format(" 重量:{0}", sm.weight)
            End If

            sShow = sShow & String.Format("纵向加速度:{0}G 横向加速度:{1}G 垂直加速度:{2}G", sm.AccX.ToString("f2"), sm.AccY.ToString("f2"), sm.AccZ.ToString("f2"))

            sShow = sShow & "点火：" + vbCrLf
            ' The previous ignition state is taken as the opposite of the current one: while the
            ' ignition is on, the earlier period is reported as off, and the reverse.
            sShow = sShow & String.Format("上次{0}{1}秒", IIf(sm.IsPowerOn = EnumIsPowerOn.点火, EnumIsPowerOn.熄火, EnumIsPowerOn.点火), ConvertSecondToHourStr(sm.LastAccStateTime)) + vbCrLf
            sShow = sShow & String.Format("本次{0}{1}秒", sm.IsPowerOn, ConvertSecondToHourStr(sm.CurAccStateTime)) + vbCrLf
            sShow = sShow & appLoadOnHeader & ":" + vbCrLf
            sShow = sShow & String.Format("上次{0}{1}秒", sm.LastLoadOnState, ConvertSecondToHourStr(sm.LastLoadOnTime)) + vbCrLf
            sShow = sShow & String.Format("本次{0}{1}秒", sm.IsLoadOn, ConvertSecondToHourStr(sm.CurLoadOnTime)) + vbCrLf
            ' DataUsage is divided by 1024 and shown with one decimal, so 2048 becomes 2.0K.
            sShow = sShow & String.Format("本月流量：{0}K", (sm.DataUsage / 1024).ToString("f1"))
            Return sShow
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' o is read by late binding as an indexable pair, with element 0 the ClassVehicleInfo and
    ''' element 1 the ClassSendMsg. An object of any other shape raises an exception, which the
    ''' catch below logs.
    ''' </summary>
    Public Sub DataGridDispAddDoInvoke(o As Object)
        Try

            Dim sm As ClassSendMsg = o(1)
            Dim vi As ClassVehicleInfo = o(0)
            Dim fangxiang = GetFangXiang(sm.MyRecAngel)
            Dim validestr = GetValideStr(sm.IsValideGpsInfo)
            Dim isonlinestr = "在线"
            ' DateDiff counts minute boundaries, so for a message dated 12:00 the vehicle shows as
            ' offline from 12:11 on.
            If DateDiff(DateInterval.Minute, sm.MyRecDate, Now) > 10 Then
                isonlinestr = "离线"
            End If
            Dim amperestr = Functions.GetLoadOnStr(sm.IsLoadOn, appLoadOnFalseStr, appLoadOnTrueStr, appLoadOnStopStr)
            Dim powerstr = Functions.GetPowerOnStr(sm.IsPowerOn)
            Dim intervalstr As String = String.Empty

            ' The three interval modes are checked in order, and each later one overwrites the
            ' earlier ones: appIntervalOri wins over appIntervalDisable, which wins over
            ' appIntervalBoolean. In boolean mode only a value of 1 gives 是.
            If appIntervalBoolean Then
                Select Case sm.MyRecInterval
                    Case 1
                        intervalstr = "是"
                    Case 0
                        intervalstr = "否"
                    Case Else
                        intervalstr = "否"
                End Select
            End If

            If appIntervalDisable Then
                intervalstr = ReturnInterval(vi.VehicleNO)
            End If
            If appIntervalOri Then
                intervalstr = sm.MyRecInterval
            End If

            Dim r As Integer
            Dim dgv As WindowsControlLibrary.MyControls.YDataGridView = DataGridViewDisp
            ' A negative row number means the vehicle has no row yet, and the adding branch below
            ' handles it.
            r = dataGridDispManager.GetRowNum(vi.TerminalID)

            Dim vNo As String = sm.Tag

            If r >= 0 Then
                Dim row As DataGridViewRow = DataGridViewDisp.Rows.Item(r)

                If appZeroRefresh Then

                ElseIf sm.MyRecSpeed > 0 Then

                ElseIf vNo.Length < 5 Then

                End If

                ' While showDailyReport is on, the extended column is written as an empty string
                ' and GetExtendDisplay is not called.
                If Not showDailyReport Then

                    Dim eDisplay As String = String.Empty
                    eDisplay = GetExtendDisplay(sm, oilPercent, vi)

                    ' For the 其他 and 固定 states, a position of exactly 0,0 is replaced by the
                    ' coordinates already in the row, so the vehicle keeps its last shown
                    ' position. These coordinates are also written back into sm. The other two
                    ' states pass the received coordinates through unchanged.
                    Select Case sm.IsValideGpsInfo
                        Case EnumIsValideGps.未定位
                        Case EnumIsValideGps.其他
                            If sm.MyRecLongtitude = 0 And sm.MyRecLatitude = 0 Then
                                sm.MyRecLongtitude = row.Cells("colLongtitude").Value
                                sm.MyRecLatitude = row.Cells("colLatitude").Value
                            End If
                        Case EnumIsValideGps.已定位
                        Case EnumIsValideGps.固定
                            If sm.MyRecLongtitude = 0 And sm.MyRecLatitude = 0 Then
                                sm.MyRecLongtitude = row.Cells("colLongtitude").Value
                                sm.MyRecLatitude = row.Cells("colLatitude").Value
                            End If
                    End Select

                    SetRowValues(row, True, vi.groupName, vi.VehicleNO, sm.MyRecSpeed, sm.MyRecLongtitude, sm.MyRecLatitude, fangxiang, vNo, intervalstr, sm.MyRecDate, validestr, isonlinestr, amperestr, powerstr, eDisplay,
                                 sm.weight, Nothing, Nothing)
                Else

                    ' This repeats the same 0,0 position fallback for the daily-report case.
                    Select Case sm.IsValideGpsInfo
                        Case EnumIsValideGps.未定位
                        Case EnumIsValideGps.其他
                            If sm.MyRecLongtitude = 0 And sm.MyRecLatitude = 0 Then
                                sm.MyRecLongtitude = row.Cells("colLongtitude").Value
                                sm.MyRecLatitude = row.Cells("colLatitude").Value
                            End If
                        Case EnumIsValideGps.已定位
                        Case EnumIsValideGps.固定
                            If sm.MyRecLongtitude = 0 And sm.MyRecLatitude = 0 Then
                                sm.MyRecLongtitude = row.Cells("colLongtitude").Value
                                sm.MyRecLatitude = row.Cells("colLatitude").Value
                            End If
                    End Select

                    SetRowValues(row, True, vi.groupName, vi.VehicleNO, sm.MyRecSpeed, sm.MyRecLongtitude, sm.MyRecLatitude, fangxiang, vNo, intervalstr, sm.MyRecDate, validestr, isonlinestr, amperestr, powerstr, "", sm.weight, Nothing, Nothing)
                End If

            Else
                ' No row yet: AddVehicleToDisp gives the vehicle its row, which then takes this position.
                AddVehicleToDisp(vi)
                r = dataGridDispManager.GetRowNum(vi.TerminalID)
                ' A newly added row takes the received coordinates as they are, with no 0,0
                ' fallback and no extended text.
                SetRowValues(dgv.Rows(r), True, vi.groupName, vi.VehicleNO, sm.MyRecSpeed, sm.MyRecLongtitude, sm.MyRecLatitude, fangxiang, vNo, intervalstr, sm.MyRecDate, validestr, isonlinestr, amperestr, powerstr, "", sm.weight, Nothing, Nothing)
            End If
            fangxiang = Nothing
            validestr = Nothing
            isonlinestr = Nothing
            amperestr = Nothing
            powerstr = Nothing
            intervalstr = Nothing
            dgv = Nothing
        Catch ex As Exception
            ' Errors are only logged with their message, so the caller never receives an exception
            ' from this update.
            SystemLogWrite("表增加错误:" & ex.Message)
        End Try
    End Sub

End Class
