Namespace GBPlatform


    ''' <summary>
    ''' 车辆控制命令
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumVehicleControlTypeId As UInt16
        车门 = &H1
    End Enum
End Namespace
