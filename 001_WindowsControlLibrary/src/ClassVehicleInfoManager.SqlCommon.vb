Imports NetLibrary
''' <summary>
''' The InterfaceSqlCommonNew members that ClassVehicleInfoManager names in its Implements line and
''' holds here. They go through the class's own queries.
''' </summary>
Partial Public Class ClassVehicleInfoManager

    ''' <summary>删除车辆（按 vehiclesn）</summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassVehicleInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassVehicleInfo).Delete
        ' Only vehiclesn of t is used; the other fields play no part, and a Nothing t throws here
        ' uncaught.
        Return DeleteByFlag(sqlCon, t.vehiclesn)
    End Function

    ''' <summary>按终端ID取车辆</summary>
    Public Function GetClassByFlag(sqlCon As IDbConnection, tid As String) As ClassVehicleInfo Implements InterfaceSqlCommonNew(Of ClassVehicleInfo).GetClassByFlag
        Return GetVehicleInfoFromDB(sqlCon, tid, False, -1, "classVehicleInfoManager_ GetClassByFlag")
    End Function

    ''' <summary>按登记时间取车辆，flag 0:1小时,1:1天,2:1星期,3:1月,4:1年以内</summary>
    Public Function GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassVehicleInfo) Implements InterfaceSqlCommonNew(Of ClassVehicleInfo).GetListByFlag
        Dim startDate As Date
        ' Any flag outside 0 to 3, negatives included, falls to one year; for example flag 2 lists
        ' vehicles registered in the last 7 days up to Now.
        Select Case flag
            Case 0
                startDate = Now.AddHours(-1)
            Case 1
                startDate = Now.AddDays(-1)
            Case 2
                startDate = Now.AddDays(-7)
            Case 3
                ' AddMonths clamps to the last day of the shorter month when the same day does not
                ' exist there.
                startDate = Now.AddMonths(-1)
            Case Else
                startDate = Now.AddYears(-1)
        End Select
        Return GetVehicleInfoListByRegDate(sqlCon, startDate, Now)
    End Function

    ''' <summary>中心最后加入的车辆</summary>
    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassVehicleInfo Implements InterfaceSqlCommonNew(Of ClassVehicleInfo).GetLast
        Try
            ' The newest vehicle is taken as the highest VehicleSN among the center's _Grouping
            ' rows; a center with none gives a NULL MAX, no row matches, and Nothing is returned.
            Dim rList = GetListWithParameters(sqlCon, "SELECT Vehicle.* FROM Vehicle WHERE VehicleSN = (SELECT MAX(VehicleSN) FROM _Grouping WHERE CenterSN = @p0)", "classVehicleInfoManager_ GetLast", centersn)
            If rList.Count > 0 Then
                Return rList(0)
            End If
        Catch ex As Exception
            ' Nothing therefore means either no vehicle or a logged failure.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetLast")
        End Try
        Return Nothing
    End Function
End Class
