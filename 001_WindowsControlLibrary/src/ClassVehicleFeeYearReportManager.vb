Imports System.Data
Imports CommonDll.ClassMyLog
Imports NetLibrary.ModuleSql


Public Class ClassVehicleFeeYearReportManager
    Dim viManager As New ClassVehicleInfoManager
    Dim baoXianManager As New ClassFeeBaoXianManager
    Dim driverCardReviewManager As New ClassFeeDriverCardReviewManager
    Dim nianJianManager As New ClassFeeNianJianManager
    Dim buyCarManager As New ClassFeeBuyCarManager
    Dim carDiscardManager As New ClassFeeVehicleDiscardManager
    Dim feeWeiXiuManager As New ClassFeeWeiXiuManager

    Public Function BatchReport(sqlCon As IDbConnection, ByVal centerSn As Integer, ByVal vehicleNoList As List(Of String), ByVal reportDate As DateTime) As List(Of ClassVehicleFeeYearReport)
        Try
            Dim resultList As New List(Of ClassVehicleFeeYearReport)
            ' The window is the calendar year of reportDate, from 00:00:01 on 1 January to
            ' 23:59:59 on 31 December; the time of day in reportDate doesn't matter.
            Dim sDate As New DateTime(reportDate.Year, 1, 1, 0, 0, 1)
            Dim eDate As New DateTime(reportDate.Year, 12, 31, 23, 59, 59)
            For Each vehicleNo As String In vehicleNoList
                '取得该车辆的信息
                Dim viInfo = viManager.GetVehicleInfoByVno(vehicleNo, sqlCon, True, False, -1)
                ' Vehicles not found are skipped, so the result can be shorter than vehicleNoList
                ' and isn't index-aligned with it.
                If viInfo Is Nothing Then
                    Continue For
                End If
                Dim ite As New ClassVehicleFeeYearReport
                ite.reportDate = reportDate
                ite.vehicleno = vehicleNo
                With ite
                    Dim list1 As List(Of ClassFeeBaoXian) = baoXianManager.GetListBy(sqlCon, centerSn, sDate, eDate, "", vehicleNo, "")
                    ' A Nothing or empty list leaves the fee at 0; otherwise the fee is the sum
                    ' over records, e.g. records of 100 and 250 give 350. The other four fees
                    ' follow the same pattern.
                    If list1 IsNot Nothing AndAlso list1.Count > 0 Then
                        .feeBx = (From other In list1 Select other.totalFee).Sum
                    Else
                        .feeBx = 0
                    End If
                    Dim list2 As List(Of ClassFeeNianJian) = nianJianManager.GetListBy(sqlCon, centerSn, sDate, eDate, "", vehicleNo)
                    If list2 IsNot Nothing AndAlso list2.Count > 0 Then
                        ' Each record contributes njFee plus otherFee.
                        .feeNianJian = (From other In list2 Select other.njFee + other.otherFee).Sum
                    Else
                        .feeNianJian = 0
                    End If
                    ' Called with EnumYingYunStatus.已报废 and EnumCarTypeCn.全部; each returned record
                    ' contributes carFee plus extFee.
                    Dim list3 As List(Of ClassFeeBuyCar) = buyCarManager.GetListBy(sqlCon, centerSn, sDate, eDate, "", vehicleNo, "", "", EnumYingYunStatus.已报废, NetLibrary.ModuleEnum.EnumCarTypeCn.全部, "")
                    If list3 IsNot Nothing AndAlso list3.Count > 0 Then
                        .feeBuyCar = (From other In list3 Select other.carFee + other.extFee).Sum
                    Else
                        .feeBuyCar = 0
                    End If
                    Dim list4 As List(Of ClassFeeVehicleDiscard) = carDiscardManager.GetListBy(sqlCon, centerSn, sDate, eDate, vehicleNo, "")
                    If list4 IsNot Nothing AndAlso list4.Count > 0 Then
                        ' Each record contributes otherFee plus subsidiesFee.
                        .feeCarDiscard = (From other In list4 Select other.otherFee + other.subsidiesFee).Sum
                    Else
                        .feeCarDiscard = 0
                    End If
                    ' Called with EnumWeiXiuType.保养; each returned record contributes wxFee.
                    Dim list5 As List(Of ClassFeeWeiXiu) = feeWeiXiuManager.GetListBy(sqlCon, centerSn, sDate, eDate, vehicleNo, "", "", "", EnumWeiXiuType.保养)
                    If list5 IsNot Nothing AndAlso list5.Count > 0 Then
                        .feeBaoYang = (From other In list5 Select other.wxFee).Sum
                    Else
                        .feeBaoYang = 0
                    End If
                End With
                resultList.Add(ite)
            Next
            Return resultList
        Catch ex As Exception
            ' Any failure drops the rows built so far: the exception is logged and Nothing is
            ' returned, so callers must check for Nothing.
            WriteException(ex, TraceEventType.Critical, "ClassVehicleFeeYearReportManager_  BatchReport")
        End Try
        Return Nothing
    End Function

    Public Function BatchReport(ByVal dbStr As String, ByVal centerSn As Integer, ByVal vehicleNoList As List(Of String), ByVal rDate As DateTime) As List(Of ClassVehicleFeeYearReport)
        Try
            ' The connection is opened before the inner overload receives it, and Using disposes
            ' it whether that call returns or throws.
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return BatchReport(sqlCon, centerSn, vehicleNoList, rDate)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassVehicleFeeYearReportManager_  BatchReport")
        End Try
        Return Nothing
    End Function
End Class

Public Class ClassVehicleFeeYearReport
    Private totalFeeValue As Decimal
    Property feeBaoYang As Decimal = 0
    Property feeCarDiscard As Decimal = 0
    Property feeBuyCar As Decimal = 0
    Property feeNianJian As Decimal = 0
    Property feeBx As Decimal = 0
    ''' <summary>
    ''' Defaults to the construction time; BatchReport overwrites it with the requested date.
    ''' </summary>
    Property reportDate As DateTime = Now
    Property vehicleno As String = ""
    Property totalFee As Decimal
        Get
            ' Recomputed on every read from the five fees, e.g. feeBx 100 and feeNianJian 50 with
            ' the rest at 0 give 150.
            Return feeBaoYang + feeBuyCar + feeBx + feeCarDiscard + feeNianJian
        End Get
        Set(value As Decimal)
            totalFeeValue = value
        End Set
    End Property
End Class
