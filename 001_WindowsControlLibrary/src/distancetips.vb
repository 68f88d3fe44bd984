' Describes one distance tip for a terminal and turns it into a comma-separated line and back.
' ToString writes 13 fields in a fixed order. FromStr reads the same 13 fields in that same order,
' starting at a given offset in a split array. Dates travel as UTC milliseconds, and enums and
' booleans travel as bytes.
Imports System.ServiceProcess
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports NetLibrary
Imports CommonDll
Imports CommonDll.ModulePublic
Public Class DistanceTips
    Public Property displayCount As Integer

    Public Property basicTerminalDistance As Double
    ''' <summary>
    ''' Terminal distance minus the base distance. For example, 1050.5 - 1000 gives 50.5.
    ''' </summary>
    Public ReadOnly Property distanceCorrect As Double
        Get
            Return basicTerminalDistance - basicDistance
        End Get
    End Property

    Public Property VehicleNo As String

    Public Property oprState As EnumDatabaseOprState
    Public Property batchType As EnumDistanceTipsType
    Public Property intervalTime As Double
    Public Property basicDate As Date = Nothing
    Public Property isPhoneTips As Boolean

    Public Property batchTime As Date = Now

    Public Property sn As Integer
    Public Property displayInfo As String
    Public Property batched As EnumIsBatched

    Public Property intervalDistance As Double
    Public Property basicDistance As Double

    Public Property terminalID As String
    ''' <summary>
    ''' The field order here must match FromStr exactly. Enums are cast to Byte so they are written
    ''' as numbers, not names. If displayInfo contains a comma, the field positions shift when the
    ''' line is parsed.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim isBatch As Byte = batched
        Dim batchtp As Byte = batchType
        Dim oprSt As Byte = oprState

        Return (ConvertDateToUtcMs(basicDate)) & "," &
                basicDistance & "," &
                isBatch & "," &
                (ConvertDateToUtcMs(batchTime)) & "," &
                batchtp & "," &
                displayInfo & "," &
                intervalDistance & "," &
                intervalTime & "," &
                (ModuleConvert.ConvertBooleanToByte(isPhoneTips)) & "," &
                oprSt & "," &
                sn & "," &
                terminalID & "," &
                basicTerminalDistance
    End Function
    ''' <summary>
    ''' Reads 13 fields starting at index i. With i = 2, the array needs at least 15 entries. Fields
    ''' are assigned one at a time, so a failed conversion partway through leaves the earlier fields
    ''' already changed. Returns False when the array is too short, or when a conversion throws, in
    ''' which case the error is logged.
    ''' </summary>
    Public Function FromStr(myStr() As String, ByVal i As Integer) As Boolean
        Try
            If myStr.Length < 13 + i Then Return False
            basicDate = GetDateFromUtcMs(CLng(myStr(i)))
            i += 1
            basicDistance = CDbl(myStr(i))
            i += 1
            ' The string is converted implicitly to the enum, which needs a numeric value such as
            ' the one ToString writes.
            batched = myStr(i)
            i += 1
            batchTime = GetDateFromUtcMs(CLng(myStr(i)))

            i += 1
            batchType = CByte(myStr(i))
            i += 1
            displayInfo = myStr(i)
            i += 1
            intervalDistance = CDbl(myStr(i))
            i += 1
            intervalTime = CDbl(myStr(i))
            i += 1
            isPhoneTips = ModuleConvert.ConvertByteToBoolean(CByte(myStr(i)))
            i += 1
            oprState = myStr(i)
            i += 1
            sn = CInt(myStr(i))
            i += 1
            terminalID = myStr(i)
            i += 1
            ' This is the last field, read through an implicit string-to-Double conversion.
            basicTerminalDistance = myStr(i)

            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "DistanceTips_FromStr")
        End Try

        Return False
    End Function
End Class
