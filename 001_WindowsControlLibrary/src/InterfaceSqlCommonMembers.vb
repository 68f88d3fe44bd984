Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' do not hold. Nothing calls them through the interface; each gives the plain empty result
''' (Nothing, or 0 rows).
''' </summary>
' ClassAdvInfo.vb
Partial Public Class ClassAdvInfoManager
    Public Function ISqlCommon_GetClassByFlag(dbStr As String, flag As String) As ClassAdvInfo Implements InterfaceSqlCommon(Of ClassAdvInfo).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommon_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassAdvInfo Implements InterfaceSqlCommon(Of ClassAdvInfo).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommon_GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassAdvInfo) Implements InterfaceSqlCommon(Of ClassAdvInfo).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommon_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassAdvInfo) Implements InterfaceSqlCommon(Of ClassAdvInfo).GetListByFlag
        Return Nothing
    End Function
End Class
' ClassBusRoadManager.vb
Partial Public Class ClassBusRoadManager
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassBusRoad).DeleteByFlag
        Return 0
    End Function
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassBusRoad Implements InterfaceSqlCommonNew(Of ClassBusRoad).GetClassByFlag
        Return Nothing
    End Function
End Class
' ClassBusRoadStation.vb
Partial Public Class ClassBusRoadStationManager
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).DeleteByFlag
        Return 0
    End Function
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassBusRoadStation Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassBusRoadStation Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).GetLast
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassBusRoadStation) Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassBusRoadStation) Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).GetListByFlag
        Return Nothing
    End Function
End Class
' ClassBusRoadVehicleManager.vb
Partial Public Class ClassBusRoadVehicleManager
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassBusRoadVehicle Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassBusRoadVehicle Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).GetLast
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassBusRoadVehicle) Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).GetListByFlag
        Return Nothing
    End Function
End Class
' ClassBusStation.vb
Partial Public Class ClassBusStationGroupManager
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassBusStationGroup Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassBusStationGroup Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassBusStationGroup Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetLast
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassBusStationGroup) Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassBusStationGroup) Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetListByFlag
        Return Nothing
    End Function
End Class
' ClassBusStation.vb
Partial Public Class ClassBusStationManager
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStation).DeleteByFlag
        Return 0
    End Function
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassBusStation Implements InterfaceSqlCommonNew(Of ClassBusStation).GetClassByFlag
        Return Nothing
    End Function
End Class
' ClassBusStation.vb
Partial Public Class ClassBusStationVehicleManager
    Public Function ISqlCommonNew_Delete(sqlCon As IDbConnection, t As ClassBusStationVehicle) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).Delete
        Return 0
    End Function
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).DeleteByFlag
        Return 0
    End Function
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassBusStationVehicle Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassBusStationVehicle Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassBusStationVehicle Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).GetLast
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassBusStationVehicle) Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_Insert(sqlCon As IDbConnection, t As ClassBusStationVehicle) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).Insert
        Return 0
    End Function
    Public Function ISqlCommonNew_Update(sqlCon As IDbConnection, t As ClassBusStationVehicle) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).Update
        Return 0
    End Function
End Class
' ClassCardIdManager.vb
Partial Public Class ClassCardIdManager
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassCardId).DeleteByFlag
        Return 0
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassCardId) Implements InterfaceSqlCommonNew(Of ClassCardId).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassCardId) Implements InterfaceSqlCommonNew(Of ClassCardId).GetListByFlag
        Return Nothing
    End Function
End Class
' ClassDriverManagerNew.vb
Partial Public Class ClassDriverManagerNew
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassDriver).DeleteByFlag
        Return 0
    End Function
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassDriver Implements InterfaceSqlCommonNew(Of ClassDriver).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassDriver) Implements InterfaceSqlCommonNew(Of ClassDriver).GetListByFlag
        Return Nothing
    End Function
End Class
' Manager_ClassDriverQCCard.vb
Partial Public Class ClassDriverQCCardManager
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).DeleteByFlag
        Return 0
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassDriverQCCard) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassDriverQCCard) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).GetListByFlag
        Return Nothing
    End Function
End Class
' ClassDriverVehicleLicenseManager.vb
Partial Public Class ClassDriverVehicleLicenseManager
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassDriverVehicleLicense).DeleteByFlag
        Return 0
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassDriverVehicleLicense) Implements InterfaceSqlCommonNew(Of ClassDriverVehicleLicense).GetListByFlag
        Return Nothing
    End Function
End Class
' ClassFeeBuyCarManager.vb
Partial Public Class ClassFeeBuyCarManager
    Public Function ISqlCommon_GetClassByFlag(dbStr As String, flag As String) As ClassFeeBuyCar Implements InterfaceSqlCommon(Of ClassFeeBuyCar).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommon_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassFeeBuyCar Implements InterfaceSqlCommon(Of ClassFeeBuyCar).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommon_GetListByFlag(dbStr As String, flag As String) As List(Of ClassFeeBuyCar) Implements InterfaceSqlCommon(Of ClassFeeBuyCar).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommon_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassFeeBuyCar) Implements InterfaceSqlCommon(Of ClassFeeBuyCar).GetListByFlag
        Return Nothing
    End Function
End Class
' ClassFeeDriverCardReviewManager.vb
Partial Public Class ClassFeeDriverCardReviewManager
    Public Function ISqlCommon_GetClassByFlag(dbStr As String, flag As String) As ClassFeeDriverCardReview Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview).GetClassByFlag
        Return Nothing
    End Function
End Class
' ClassFeeDriverManager.vb
Partial Public Class ClassFeeDriverManager
    Public Function ISqlCommon_GetClassByFlag(dbStr As String, flag As String) As ClassFeeDriver Implements InterfaceSqlCommon(Of ClassFeeDriver).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommon_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassFeeDriver Implements InterfaceSqlCommon(Of ClassFeeDriver).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommon_GetListByFlag(dbStr As String, flag As String) As List(Of ClassFeeDriver) Implements InterfaceSqlCommon(Of ClassFeeDriver).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommon_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassFeeDriver) Implements InterfaceSqlCommon(Of ClassFeeDriver).GetListByFlag
        Return Nothing
    End Function
End Class
' ClassFeeRoadBridgeManager.vb
Partial Public Class ClassFeeRoadBridgeManager
    Public Function ISqlCommon_GetClassByFlag(dbStr As String, flag As String) As ClassFeeRoadBridge Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).GetClassByFlag
        Return Nothing
    End Function
End Class
' ClassFeeViolationManager.vb
Partial Public Class ClassFeeViolationManager
    Public Function ISqlCommon_GetClassByFlag(dbStr As String, flag As String) As ClassFeeViolation Implements InterfaceSqlCommon(Of ClassFeeViolation).GetClassByFlag
        Return Nothing
    End Function
End Class
' ClassFeeYingYunZhengManager.vb
Partial Public Class ClassFeeYingYunZhengManager
    Public Function ISqlCommon_GetClassByFlag(dbStr As String, flag As String) As ClassFeeYingYunZheng Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommon_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassFeeYingYunZheng Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommon_GetListByFlag(dbStr As String, flag As String) As List(Of ClassFeeYingYunZheng) Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommon_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassFeeYingYunZheng) Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).GetListByFlag
        Return Nothing
    End Function
End Class
' ClassRoadPoint.vb
Partial Public Class ClassRoadPointManager
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassRoadPoint Implements NetLibrary.InterfaceSqlCommonNew(Of WindowsControlLibrary.ClassRoadPoint).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassRoadPoint) Implements NetLibrary.InterfaceSqlCommonNew(Of WindowsControlLibrary.ClassRoadPoint).GetListByFlag
        Return Nothing
    End Function
End Class
' ClassRoadSpeedSetting.vb
Partial Public Class ClassRoadSpeedSettingManager
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassRoadSpeedSetting Implements InterfaceSqlCommonNew(Of ClassRoadSpeedSetting).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassRoadSpeedSetting) Implements InterfaceSqlCommonNew(Of ClassRoadSpeedSetting).GetListByFlag
        Return Nothing
    End Function
End Class
' ClassRunningRoadLogManager.vb
Partial Public Class ClassRunningRoadLogManager
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassRunningRoadLog Implements InterfaceSqlCommonNew(Of ClassRunningRoadLog).GetLast
        Return Nothing
    End Function
End Class
' ClassRunningRoad.vb
Partial Public Class ClassRunningRoadManager
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassRunningRoad) Implements InterfaceSqlCommonNew(Of ClassRunningRoad).GetListByFlag
        Return Nothing
    End Function
End Class
' ClassRunningRoadOrderManager.vb
Partial Public Class ClassRunningRoadOrderManager
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassRunningRoadOrder Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassRunningRoadOrder Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetClassFromReader
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassRunningRoadOrder Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetLast
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassRunningRoadOrder) Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassRunningRoadOrder) Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetListFromReader
        Return Nothing
    End Function
End Class
' ClassRunningRoadSubCacheManager.vb
Partial Public Class ClassRunningRoadSubCacheManager
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassRunningRoadSubCache Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadSubCache).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassRunningRoadSubCache) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadSubCache).GetListByFlag
        Return Nothing
    End Function
End Class
' ClassRunningRoadTaskManager.vb
Partial Public Class ClassRunningRoadTaskManager
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassRunningRoadTask Implements InterfaceSqlCommonNew(Of ClassRunningRoadTask).GetLast
        Return Nothing
    End Function
End Class
' ClassServiceEvalInfoManager.vb
Partial Public Class ClassServiceEvalInfoManager
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassServiceEvalInfo Implements InterfaceSqlCommonNew(Of ClassServiceEvalInfo).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassServiceEvalInfo) Implements InterfaceSqlCommonNew(Of ClassServiceEvalInfo).GetListByFlag
        Return Nothing
    End Function
End Class
' ClassTaxiMsgManager.vb
Partial Public Class ClassTaxiMsgManager
    Public Function ISqlCommonNew_Delete(sqlCon As IDbConnection, t As ClassTaxiMsg) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).Delete
        Return 0
    End Function
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).DeleteByFlag
        Return 0
    End Function
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassTaxiMsg Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassTaxiMsg) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassTaxiMsg) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_Insert(sqlCon As IDbConnection, t As ClassTaxiMsg) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).Insert
        Return 0
    End Function
    Public Function ISqlCommonNew_Update(sqlCon As IDbConnection, t As ClassTaxiMsg) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).Update
        Return 0
    End Function
End Class
' ClassToolsBoxDal.vb
Partial Public Class ClassToolsBoxManager
    Public Function ISqlCommon_GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassToolsBox) Implements InterfaceSqlCommon(Of ClassToolsBox).GetListByFlag
        Return Nothing
    End Function
End Class
' ClassUserRoleManager.vb
Partial Public Class ClassUserRoleManager
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassUserRole Implements InterfaceSqlCommonNew(Of ClassUserRole).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassUserRole Implements InterfaceSqlCommonNew(Of ClassUserRole).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassUserRole Implements InterfaceSqlCommonNew(Of ClassUserRole).GetLast
        Return Nothing
    End Function
End Class
' ClassVehicleBaoXian.vb
Partial Public Class ClassVehicleBaoXianManager
    Public Function ISqlCommonNew_GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassVehicleBaoXian Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian).GetClassFromReader
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassVehicleBaoXian Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian).GetLast
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassVehicleBaoXian) Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassVehicleBaoXian) Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian).GetListFromReader
        Return Nothing
    End Function
End Class
' ClassdriverLicenseManager.vb
Partial Public Class ClassdriverLicenseManager
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassDriverLicense).DeleteByFlag
        Return 0
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassDriverLicense) Implements InterfaceSqlCommonNew(Of ClassDriverLicense).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassDriverLicense) Implements InterfaceSqlCommonNew(Of ClassDriverLicense).GetListByFlag
        Return Nothing
    End Function
End Class
' runningRoadSubCacheReviewLogManager.vb
Partial Public Class runningRoadSubCacheReviewLogManager
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As runningRoadSubCacheReviewLog Implements NetLibrary.InterfaceSqlCommonNew(Of runningRoadSubCacheReviewLog).GetClassByFlag
        Return Nothing
    End Function
End Class
