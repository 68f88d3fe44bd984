' Converts a raw oil-sensor reading for a terminal into the filled fraction of its tank, using
' per-terminal tank geometry loaded from the ComOil and Vehicle tables. ReadOilTerminalConfig
' fills a synchronized Hashtable of ClassOilTerminal objects keyed by TerminalID, either for all
' enabled rows or for one vehicle. BatchOilCompute looks the terminal up through
' IsContainsOilTerminal before computing, so configuration must be loaded first; an unknown
' terminal yields -1. Failures are logged through My.Application.Log rather than thrown.
Imports System.Data.SqlClient
Public Class ClassCR6061OilManager
    ''' <summary>
    ''' Keyed by terminal ID string; values are ClassOilTerminal entries read from the database.
    ''' </summary>
    Private oilTerminalList As Hashtable
    Private DatabaseConnectionString As String
    ''' <summary>
    ''' Returns the filled fraction for an upright or horizontal cylindrical tank, 0 when the
    ''' arithmetic ends in NaN or infinity, and -1 when the terminal is unknown or an exception
    ''' occurs.
    ''' </summary>
    Public Function BatchOilCompute(ByVal oilValue As Single, ByVal tid As String) As Single
        Try

            Dim cot As ClassOilTerminal = IsContainsOilTerminal(tid)
            If cot Is Nothing Then
                Return -1
            End If

            ' The result line below divides by this and then by 100, so the reading is effectively
            ' multiplied by sensorLen; a zero sensorLen makes this infinite and the reading term
            ' 0.
            Dim oilPerCm As Single = 1 / (cot.sensorLen * 100)
            ' Solves fullOil = pi * r^2 * height (with the scale factors shown) for the radius of
            ' a cylinder holding fullOil at oilBoxHeight; only the horizontal-tank branch uses it.
            Dim radius As Single = Math.Sqrt(cot.fullOil / (Math.PI * cot.oilBoxHeight * 10)) / 10
            ' The sensor is measured up from the tank bottom, so the part of the box height it
            ' does not cover is added as a fixed offset.
            Dim offsetHeight As Single = cot.oilBoxHeight - cot.sensorLen

            ' Example: sensorLen 0.8, oilBoxHeight 1.0, oilValue 0.5 gives 0.5 * 0.8 + 0.2 = 0.6,
            ' and the upright branch returns 0.6 / 1.0 = 0.6. The result is not clamped, so
            ' readings outside the sensor range can give values below 0 or above 1.
            Dim result As Single = oilValue / oilPerCm / 100 + offsetHeight
            If cot.isRoll Then
                ' For a horizontal tank the height is the diameter 2 * radius, so the offset is
                ' recomputed from it instead of oilBoxHeight.
                offsetHeight = 2 * radius - cot.sensorLen
                result = oilValue / oilPerCm / 100 + offsetHeight
                ' Circular-segment area at liquid depth h: r^2 * acos(1 - h/r) - (r - h) *
                ' sqrt(2rh - h^2). Acos yields NaN when h is outside 0..2r.
                Dim height As Single = Math.Acos(1 - result / radius) * radius ^ 2 - (radius - result) * Math.Sqrt((2 * radius - result) * result)
                ' Dividing by the full circle area gives the filled fraction; e.g. h = r gives
                ' acos(0) * r^2 = pi * r^2 / 2, so 0.5.
                result = height / (Math.PI * radius ^ 2)
            Else
                result = result / cot.oilBoxHeight
            End If
            ' NaN comes from an out-of-range acos or sqrt argument, and infinities from a zero
            ' radius or box height; all three map to 0 so callers never see a non-finite value.
            If Single.IsNaN(result) Then
                result = 0
            End If
            If Single.IsNegativeInfinity(result) Then
                result = 0
            End If
            If Single.IsPositiveInfinity(result) Then
                result = 0
            End If
            Return result

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchOilCompute")
        End Try
        ' Reached only after an exception; the lookup-failure path returns -1 earlier.
        Return -1
    End Function
    Public Sub New(ByVal dbStr As String)
        ' The synchronized wrapper serializes individual Hashtable calls, so lookups can run while
        ' a reload writes.
        oilTerminalList = Hashtable.Synchronized(New Hashtable)
        DatabaseConnectionString = dbStr
    End Sub
    ''' <summary>
    ''' Full reload: clears the table and rebuilds it from every enabled ComOil row joined to its
    ''' vehicle. Until it finishes, lookups for terminals not yet re-added return Nothing, so
    ''' BatchOilCompute returns -1 for them.
    ''' </summary>
    Public Sub ReadOilTerminalConfig()
        Try
            oilTerminalList.Clear()
            Using conn As New SqlConnection(DatabaseConnectionString)
                conn.Open()
                Dim str As String = "SELECT Vehicle.TerminalID, ComOil.vsn, ComOil.comType, ComOil.fullOil, ComOil.oilBoxHeight, ComOil.oilSensorLen,  ComOil.isRoll, ComOil.isEnable " &
                    "FROM  ComOil INNER JOIN Vehicle ON ComOil.vsn = Vehicle.VehicleSN and ComOil.isEnable='true'"
                Dim dr As SqlDataReader = SqlGetReader(conn, str, "ReadOilTerminalConfig")
                While dr.Read
                    Try
                        Dim cot As New ClassOilTerminal
                        With cot
                            ' Each row is converted inside its own Try, so a bad value or
                            ' duplicate key only skips that row and the rest still load.
                            .isOilEnable = ConvertByteToBoolean(dr("isEnable"))
                            .isRoll = dr("isRoll")
                            .fullOil = dr("fullOil")
                            .oilBoxHeight = dr("oilBoxHeight")
                            .sensorLen = dr("oilSensorLen")
                            .comType = dr("comType")
                            .tid = dr("TerminalID")
                            .VSN = dr("vsn")
                        End With
                        ' Hashtable.Add throws on a TerminalID already present, so with duplicate
                        ' IDs the first row read is kept and later ones are logged and dropped.
                        oilTerminalList.Add(cot.tid, cot)
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadOilTerminalConfig1")
                    End Try
                End While
            End Using
            My.Application.Log.WriteEntry("油耗配置读取完成")
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadOilTerminalConfig")
        End Try
    End Sub
    ''' <summary>
    ''' Partial refresh for one vehicle serial number: matching rows are inserted or replace
    ''' existing entries, but nothing is cleared, so entries for that vehicle that the query no
    ''' longer returns stay in the table.
    ''' </summary>
    Public Sub ReadOilTerminalConfig(ByVal vsn As Integer)
        Try
            Using conn As New SqlConnection(DatabaseConnectionString)
                conn.Open()
                Dim str As String = "SELECT Vehicle.TerminalID, ComOil.vsn, ComOil.comType, ComOil.fullOil, ComOil.oilBoxHeight, ComOil.oilSensorLen, ComOil.isRoll ,ComOil.isEnable " &
                    "FROM  ComOil INNER JOIN Vehicle ON ComOil.vsn = Vehicle.VehicleSN where ComOil.isEnable='true' and  ComOil.vsn=" & vsn
                Dim dr As SqlDataReader = SqlGetReader(conn, str, "ReadOilTerminalConfig")
                While dr.Read
                    Try
                        Dim cot As New ClassOilTerminal
                        With cot
                            .isOilEnable = ConvertByteToBoolean(dr("isEnable"))
                            .isRoll = ConvertByteToBoolean(dr("isRoll"))
                            .fullOil = dr("fullOil")
                            .oilBoxHeight = dr("oilBoxHeight")
                            .sensorLen = dr("oilSensorLen")
                            .comType = dr("comType")
                            .tid = dr("TerminalID")
                            .VSN = dr("vsn")
                        End With
                        ' Upsert instead of Add, since the table is not cleared here and the
                        ' terminal is usually already present.
                        Dim o As ClassOilTerminal = IsContainsOilTerminal(cot.tid)
                        If o Is Nothing Then
                            oilTerminalList.Add(cot.tid, cot)
                        Else
                            oilTerminalList.Item(cot.tid) = cot
                        End If
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadOilTerminalConfig2")
                    End Try
                End While
            End Using
            My.Application.Log.WriteEntry("油耗配置读取完成")
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadOilTerminalConfig3")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the configured terminal for tid, or Nothing when it is absent or the lookup throws.
    ''' </summary>
    Public Function IsContainsOilTerminal(ByVal tid As String) As ClassOilTerminal
        Try
            If oilTerminalList.ContainsKey(tid) Then
                Return oilTerminalList.Item(tid)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsOilTerminal")
        End Try
        Return Nothing
    End Function
End Class
''' <summary>
''' Property bag for one terminal's oil configuration. isRoll selects the horizontal-cylinder
''' formula in BatchOilCompute, which uses sensorLen, oilBoxHeight and fullOil as the tank geometry.
''' </summary>
Public Class ClassOilTerminal
    Private comTypeValue As Integer
    Private sensorLenValue As Single
    Private oilBoxHeightValue As Single
    Private fullOilValue As Integer
    Private isRollValue As Boolean
    Private isOilEnableValue As Boolean
    Private vsnValue As Integer
    Private tidValue As String
    Public Property comType As Integer
        Get
            Return comTypeValue
        End Get
        Set(ByVal value As Integer)
            comTypeValue = value
        End Set
    End Property
    Public Property sensorLen As Single
        Get
            Return sensorLenValue
        End Get
        Set(ByVal value As Single)
            sensorLenValue = value
        End Set
    End Property
    Public Property oilBoxHeight As Single
        Get
            Return oilBoxHeightValue
        End Get
        Set(ByVal value As Single)
            oilBoxHeightValue = value
        End Set
    End Property
    Public Property fullOil As Integer
        Get
            Return fullOilValue
        End Get
        Set(ByVal value As Integer)
            fullOilValue = value
        End Set
    End Property
    Public Property isRoll As Boolean
        Get
            Return isRollValue
        End Get
        Set(ByVal value As Boolean)
            isRollValue = value
        End Set
    End Property
    Public Property isOilEnable As Boolean
        Get
            Return isOilEnableValue
        End Get
        Set(ByVal value As Boolean)
            isOilEnableValue = value
        End Set
    End Property
    Public Property VSN As Integer
        Get
            Return vsnValue
        End Get
        Set(ByVal value As Integer)
            vsnValue = value
        End Set
    End Property
    Public Property tid As String
        Get
            Return tidValue
        End Get
        Set(ByVal value As String)
            tidValue = value
        End Set
    End Property
End Class
