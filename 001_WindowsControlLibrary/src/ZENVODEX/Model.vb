' Holds one snapshot of device readings and settings as a serializable data object with no
' behaviour of its own. The derived class adds a text identifier. Other code fills these objects
' and passes or stores them whole.
Imports WindowsControlLibrary.GBPlatform

Namespace ZENVODEX
    <Serializable()>
    Public Class ClassZENVODEXState
        Public Property powerStatus As Boolean
        Public Property powerInputStatus As Boolean
        Public Property ad As UInt16
        Public Property wMeter As Decimal
        Public Property temp As Decimal
        Public Property controlTemp As Decimal
        Public Property tempControlMode As EnumZenvodexTempControlMode
        Public Property humidity As UInt16
        Public Property pm20 As UInt16
        Public Property pm10 As UInt16
        Public Property so2 As UInt16
        Public Property no2 As UInt16
        Public Property co As UInt16
        Public Property o3 As UInt16
        Public Property eMeter As Decimal
        Public Property signal As Byte
        Public Property pVol As Byte
        Public Property cutWaitInterval As UInt32
        Public Property cutDaily As String = ""
        Public Property notCutWaitInterval As UInt32
        ''' <summary>
        ''' Defaults to the moment the object is constructed, so a snapshot has a timestamp even if
        ''' nothing sets it.
        ''' </summary>
        Public Property recDate As Date = Now
    End Class

    <Serializable()>
    Public Class ClassZENVODEXStateExt
        Inherits ClassZENVODEXState
        ''' <summary>
        ''' Starts as an empty string rather than Nothing, as cutDaily does, so string operations
        ''' need no null check.
        ''' </summary>
        Public Property tid As String = ""
    End Class
End Namespace
