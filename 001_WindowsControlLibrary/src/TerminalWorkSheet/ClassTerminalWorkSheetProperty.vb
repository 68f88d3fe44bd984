Namespace TerminalWorkSheet


''' <summary>
''' Splits one flag byte into fields: bits 3-4 hold the GPS state, bits 5-6 the power-off mode and
''' bit 7 the enabled state. Bits 0-2 are not touched by these properties.
''' </summary>
Public Class ClassTerminalWorkSheetProperty

    Public Sub New()
        GpsWorkState = EnumGpsWorkStateForWorkSheet.常开
        IsWorkSheetEnabled = EnumIsWorkSheetEnabled.无效
        PowerOffMod = EnumPowerOffForWorkSheet.定时
    End Sub

    ''' <summary>
    ''' 工作表标识
    ''' </summary>
    ''' <returns></returns>
    Public Property workSheetFlag As Byte

    Public Property GpsWorkState As EnumGpsWorkStateForWorkSheet
        Get
            ' For example, flag &HA8 (binary 10101000) gives 1 for bits 3-4, 1 for bits 5-6 and 1
            ' for bit 7.
            Return (workSheetFlag >> 3) And &H3
        End Get
        Set(value As EnumGpsWorkStateForWorkSheet)
            ' &HE7 clears bits 3 and 4 before the new value is shifted in. A value wider than two
            ' bits would spill into the power-off field.
            workSheetFlag = (workSheetFlag And &HE7) Or CByte(value << 3)
        End Set
    End Property

    Public Property PowerOffMod As EnumPowerOffForWorkSheet
        Get
            Return (workSheetFlag >> 5) And &H3
        End Get
        Set(value As EnumPowerOffForWorkSheet)
            ' &H9F clears bits 5 and 6, leaving the other fields intact.
            workSheetFlag = (workSheetFlag And &H9F) Or CByte(value << 5)
        End Set
    End Property

    Public Property IsWorkSheetEnabled As EnumIsWorkSheetEnabled
        Get
            Return workSheetFlag >> 7
        End Get
        Set(value As EnumIsWorkSheetEnabled)
            workSheetFlag = (workSheetFlag And &H7F) Or CByte(value << 7)
        End Set
    End Property

End Class
End Namespace
