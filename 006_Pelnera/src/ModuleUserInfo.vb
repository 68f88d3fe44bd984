' Maps each user right named by the EnumUserRightsList enum onto the matching Boolean property of
' a ClassUserInfo, in both directions. GetRightsStr turns a right into its enum name and reads
' that user's flag for it. SetUserInfoRight takes such a name back, resolves it through
' GetRightEnum, and writes a flag that can only be True where a second user already holds the
' right. Both Select blocks cover the same rights, so a right added to the enum needs a case in
' each.
Imports WindowsControlLibrary

Module ModuleUserInfo
    ''' <summary>
    ''' Returns the enum name of r as the label and hands the user's current flag back through the
    ''' ByRef argument right. If r matches no case, right keeps whatever value the caller passed in.
    ''' </summary>
    Function GetRightsStr(ByVal r As EnumUserRightsList, ByRef right As Boolean, ByVal u As ClassUserInfo)
        Dim returnstr As String = String.Empty
        With u
            ' The name is read before the Select, so it is returned even when no case below
            ' matches. For a value that is not defined in the enum, GetName yields Nothing.
            returnstr = System.Enum.GetName(GetType(EnumUserRightsList), r)
            ' Each case copies exactly one property of u, the one with the same name as the enum
            ' member.
            Select Case r
                Case EnumUserRightsList.AddUser
                    right = .AddUser
                Case EnumUserRightsList.AddVehicle
                    right = .AddVehicle
                Case EnumUserRightsList.AllowCut
                    right = .AllowCut
                Case EnumUserRightsList.AllowListen
                    right = .AllowListen
                Case EnumUserRightsList.ArrVehicle
                    right = .ArrVehicle
                Case EnumUserRightsList.DeleteUser
                    right = .DeleteUser
                Case EnumUserRightsList.DelVehicle
                    right = .DelVehicle
                Case EnumUserRightsList.ModifyEndServerDate
                    right = .ModifyEndServerDate
                Case EnumUserRightsList.ModifyEndVehicleServerDate
                    right = .ModifyEndVehicleServerDate
                Case EnumUserRightsList.ModifyId
                    right = .ModifyId
                Case EnumUserRightsList.ModifyIP
                    right = .ModifyIP
                Case EnumUserRightsList.ModifyUser
                    right = .ModifyUser
                Case EnumUserRightsList.ModifyVehicle
                    right = .ModifyVehicle
                Case EnumUserRightsList.SetOilOM
                    right = .SetOilOM
                Case EnumUserRightsList.SetInterval
                    right = .SetInterval
                Case EnumUserRightsList.SetDistanceTip
                    right = .SetDistanceTip
                Case EnumUserRightsList.BatchGpsLiXian
                    right = .BatchGpsLiXian

                Case EnumUserRightsList.BatchAlert
                    right = .BatchAlert

                Case EnumUserRightsList.ManualTakePhoto
                    right = .ManualTakePhoto
                Case EnumUserRightsList.AutoTakePhoto
                    right = .AutoTakePhoto

                Case EnumUserRightsList.MultiReport
                    right = .MultiReport

                Case EnumUserRightsList.OilReport
                    right = .OilReport
                Case EnumUserRightsList.ExtendReport
                    right = .ExtendReport
                Case EnumUserRightsList.NormalReport
                    right = .NormalReport

                Case EnumUserRightsList.TerminalDistanceReport
                    right = .TerminalDistanceReport
            End Select
        End With

        Return returnstr
    End Function

    ''' <summary>
    ''' Resolves a right's name, as produced by GetRightsStr, back to its enum value. Enum.Parse is
    ''' case-sensitive here and throws for a string that is neither a member name nor a number, so
    ''' callers must pass exact names.
    ''' </summary>
    Function GetRightEnum(ByVal s As String)
        Return System.Enum.Parse(GetType(EnumUserRightsList), s)
    End Function

    Sub SetUserInfoRight(ByRef u As ClassUserInfo, ByVal s As String, ByVal oriUserInfo As ClassUserInfo, ByVal checked As Boolean)
        ' A bad name fails here, before u is touched, so a failed call leaves the user unchanged.
        Dim e As EnumUserRightsList = CType(GetRightEnum(s), EnumUserRightsList)
        With u
            ' Only the one property named by s is written, and every other right on u stays as it
            ' was. A name that parses but has no case leaves u unchanged.
            Select Case e
                Case EnumUserRightsList.AddUser
                    ' The new value is the checked state combined with the same right on
                    ' oriUserInfo, so a right can be granted only where that user already has it.
                    ' For example, checked True with oriUserInfo.AddUser False stores False, and
                    ' checked False always stores False.
                    .AddUser = checked And oriUserInfo.AddUser
                Case EnumUserRightsList.ModifyUser
                    .ModifyUser = checked And oriUserInfo.ModifyUser
                Case EnumUserRightsList.DeleteUser
                    .DeleteUser = checked And oriUserInfo.DeleteUser
                Case EnumUserRightsList.AddVehicle
                    .AddVehicle = checked And oriUserInfo.AddVehicle
                Case EnumUserRightsList.ArrVehicle
                    .ArrVehicle = checked And oriUserInfo.ArrVehicle
                Case EnumUserRightsList.DelVehicle
                    .DelVehicle = checked And oriUserInfo.DelVehicle
                Case EnumUserRightsList.SetInterval
                    .SetInterval = checked And oriUserInfo.SetInterval
                Case EnumUserRightsList.AllowCut
                    .AllowCut = checked And oriUserInfo.AllowCut
                Case EnumUserRightsList.AllowListen
                    .AllowListen = checked And oriUserInfo.AllowListen
                Case EnumUserRightsList.ModifyId
                    .ModifyId = checked And oriUserInfo.ModifyId
                Case EnumUserRightsList.ModifyIP
                    .ModifyIP = checked And oriUserInfo.ModifyIP
                Case EnumUserRightsList.ModifyEndVehicleServerDate
                    .ModifyEndVehicleServerDate = checked And oriUserInfo.ModifyEndVehicleServerDate
                Case EnumUserRightsList.ModifyEndServerDate
                    .ModifyEndServerDate = checked And oriUserInfo.ModifyEndServerDate
                Case EnumUserRightsList.ModifyVehicle
                    .ModifyVehicle = checked And oriUserInfo.ModifyVehicle
                Case EnumUserRightsList.SetOilOM
                    .SetOilOM = checked And oriUserInfo.SetOilOM
                Case EnumUserRightsList.SetDistanceTip
                    .SetDistanceTip = checked And oriUserInfo.SetDistanceTip
                Case EnumUserRightsList.BatchGpsLiXian
                    .BatchGpsLiXian = checked And oriUserInfo.BatchGpsLiXian
                Case EnumUserRightsList.BatchAlert
                    .BatchAlert = checked And oriUserInfo.BatchAlert
                Case EnumUserRightsList.ManualTakePhoto
                    .ManualTakePhoto = checked And oriUserInfo.ManualTakePhoto
                Case EnumUserRightsList.AutoTakePhoto
                    .AutoTakePhoto = checked And oriUserInfo.AutoTakePhoto
                Case EnumUserRightsList.OilReport
                    .OilReport = checked And oriUserInfo.OilReport
                Case EnumUserRightsList.ExtendReport
                    .ExtendReport = checked And oriUserInfo.ExtendReport
                Case EnumUserRightsList.NormalReport
                    .NormalReport = checked And oriUserInfo.NormalReport
                Case EnumUserRightsList.TerminalDistanceReport
                    .TerminalDistanceReport = checked And oriUserInfo.TerminalDistanceReport
                Case EnumUserRightsList.MultiReport
                    .MultiReport = checked And oriUserInfo.MultiReport
            End Select
        End With
    End Sub
End Module
