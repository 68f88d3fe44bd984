' Holds the settings of one oil sensor on a vehicle, keyed by Vsn, and converts them to and from a
' comma-separated text form. ToString writes seven fields in a fixed order, and FromStr reads the
' same seven fields back in that order from a chosen start index. Booleans go through
' ConvertBooleanToByte and ConvertByteToBoolean in both directions.
Imports NetLibrary
Imports CommonDll
Imports CommonDll.ClassMyLog

Public Class ClassComOil
    Property DbOprState As EnumDatabaseOprState

    Property isEnable As Boolean

    ''' <summary>
    ''' 是否滚轮
    ''' </summary>
    ''' <returns></returns>
    Property isRoll As Boolean

    ''' <summary>
    ''' 剩余油量
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property remainLen As Single
        Get
            ' Derived on every read and never stored. For example, oilBoxHeight 80 and
            ' oilSensorLen 60 give 20.
            Return Me.oilBoxHeight - Me.oilSensorLen
        End Get
    End Property


    ''' <summary>
    ''' 油箱探头长度
    ''' </summary>
    ''' <returns></returns>
    Property oilSensorLen As Single

    ''' <summary>
    ''' 油箱高度
    ''' </summary>
    ''' <returns></returns>
    Property oilBoxHeight As Single

    ''' <summary>
    ''' 满油量
    ''' </summary>
    ''' <returns></returns>
    Property fullOil As Integer

    Property ComType As Integer

    ''' <summary>
    ''' 主键
    ''' </summary>
    Property Vsn As Integer

    ''' <summary>
    ''' Field order is Vsn, isEnable, isRoll, fullOil, oilBoxHeight, oilSensorLen, ComType. FromStr
    ''' expects exactly this order, so the two must change together.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return CStr(Me.Vsn) & "," & CStr(ConvertBooleanToByte(Me.isEnable)) & "," & CStr(ConvertBooleanToByte(Me.isRoll)) & "," & CStr(Me.fullOil) & "," & CStr(Me.oilBoxHeight) & "," & CStr(Me.oilSensorLen) & "," & CStr(Me.ComType)
    End Function

    Function FromStr(ByVal recStr As String, Optional ByVal j As Integer = 3) As Boolean
        Dim recStrArray() As String = recStr.Split(","c)
        Return FromStr(recStrArray, j)
    End Function

    Function FromStr(ByVal myStr As String(), Optional ByVal j As Integer = 3) As Boolean

        Try
            ' The seven fields start at index j, which defaults to 3, skipping any leading fields.
            ' With j = 3 the array needs at least 10 items. If a conversion fails, fields already
            ' assigned keep their new values, but False is returned.
            If myStr.Length < 7 + j Then
                Return False
            End If
            Me.Vsn = CInt(myStr(j)) : j += 1
            Me.isEnable = ConvertByteToBoolean(CByte(myStr(j))) : j += 1
            Me.isRoll = ConvertByteToBoolean(CByte(myStr(j))) : j += 1
            Me.fullOil = CInt(myStr(j)) : j += 1
            Me.oilBoxHeight = CSng(myStr(j)) : j += 1
            Me.oilSensorLen = CSng(myStr(j)) : j += 1

            Me.ComType = CInt(myStr(j))

            Return True
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ComOil_FromStr")
        End Try
        Return False
    End Function


End Class
