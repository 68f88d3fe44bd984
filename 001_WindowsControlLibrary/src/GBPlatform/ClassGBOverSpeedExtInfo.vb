' Reads and writes overspeed extra info as one type byte, followed by a four-byte region ID only
' when the type is nonzero. Both conversions catch any exception, log it as Critical, and then
' return False or Nothing.
Imports NetLibrary
Imports CommonDll

Namespace GBPlatform
Public Class ClassGBOverSpeedExtInfo

    ''' <summary>
    ''' 位置类型
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AlertPosType As EnumGBOverSpeedExtAlertType

    ''' <summary>
    ''' 区域、线路 ID
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RegionID As Integer


    ''' <summary>
    ''' An empty body throws IndexOutOfRangeException here, which is logged and gives False.
    ''' </summary>
    Public Function FromBytes(body() As Byte) As Boolean
        Try
            Dim index As Integer

            AlertPosType = body(index)
            index += 1

            ' When the type is 0, no ID is read and RegionID keeps whatever value it had before.
            If AlertPosType <> 0 Then
                RegionID = GetDWordFromByte(body, index)
            End If

            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOverSpeedExtInfo_ FromBytes")
        End Try
        Return False
    End Function

    Public Function ToBytes() As Byte()
        Try
            Dim body(0) As Byte
            Dim index As Integer
            body(index) = AlertPosType
            index += 1
            If AlertPosType <> 0 Then
                ' Grows the array from 1 to 5 bytes so the region ID fits after the type byte.
                Array.Resize(body, body.Length + 4)
                Dim tempArr As Byte() = ConvertInt32ToArray(RegionID)
                Array.Copy(tempArr, 0, body, index, tempArr.Length)
            End If
            Return body
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOverSpeedExtInfo_ ToBytes")
        End Try
        Return Nothing
    End Function

    Public Overrides Function ToString() As String
        ' Prints the region ID even when the type is 0, for example "0,0".
        Return CByte(AlertPosType) & "," & RegionID
    End Function

End Class
End Namespace
