' Keeps fuel calibration tables in the database and in memory, and converts a raw sensor reading
' into a fill fraction. The database methods come in pairs: the overload taking a connection
' string opens and disposes its own connection and delegates to the overload taking an open
' IDbConnection, which builds the SQL text and runs it through ModuleSql. SynOilOm and
' SynOilOmByVsn read OilOm rows and pass each table to BatchSynOilOm. BatchSynOilOm sorts the
' table and stores it in the shared oilOm Hashtable under a (vsn, sensor type) key. GetOil and
' GetSensorConfig then read from that cache, so a sync must run before any lookup can succeed.
' Failures are logged and returned as -1 or Nothing rather than thrown.
Imports NetLibrary
Imports CommonDll
Imports System.Data

Public Class ClassOilOmManager
    ''' <summary>
    ''' Cache of calibration tables, keyed by KeyValuePair(Of Integer, Byte)(vsn, sensor type) and
    ''' holding ClassOilOm values. KeyValuePair is a structure, so two keys match when both vsn and
    ''' the byte value of the sensor type are equal. Hashtable.Synchronized serializes each single
    ''' call made from different threads.
    ''' </summary>
    Dim oilOm As Hashtable
    Sub New()
        oilOm = Hashtable.Synchronized(New Hashtable)
    End Sub
    ''' <summary>
    ''' On failure this returns -1, so a failure is told apart from no rows deleted.
    ''' </summary>
    Public Function DeleteOilType(ByVal dbStr As String, ByVal ot As ClassOilOm) As Integer
        Try
            ' The string overload opens the connection, delegates to the IDbConnection overload
            ' and disposes the connection when the Using block ends. A connection that cannot be
            ' built or opened is logged and yields -1, the same as a failed statement.
            Using sqlcon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return DeleteOilType(sqlcon, ot)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteOilType")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes every OilOmType row whose vehicleType equals the trimmed ot.VehicleType. A null ot
    ''' or VehicleType throws inside the Try and yields -1.
    ''' </summary>
    Public Function DeleteOilType(ByVal sqlCon As IDbConnection, ByVal ot As ClassOilOm) As Integer
        Try

            Dim cmdText As String

            ' Doubling each single quote keeps the value inside its SQL string literal; for
            ' example O'Neil becomes 'O''Neil'.
            cmdText = "delete from  OilOmType  where  vehicleType ='" & Replace(Trim(ot.VehicleType), "'", "''") & "'"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdText)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteOilType")
        End Try
        Return -1
    End Function
    Public Function UpdateOilType(ByVal dbStr As String, ByVal ot As ClassOilOm) As Integer
        Try
            Using sqlcon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return UpdateOilType(sqlcon, ot)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateOilType")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Rewrites the stored string of an existing vehicle type. A vehicle type that has no row is
    ''' not inserted; the count is simply whatever SqlExecuteNonQuery reports.
    ''' </summary>
    Public Function UpdateOilType(ByVal sqlCon As IDbConnection, ByVal ot As ClassOilOm) As Integer
        Try
            ' Empty vehicle type or table text returns -1 before any SQL is sent. A Nothing value
            ' throws on .Length and is logged, which also gives -1.
            If ot.VehicleType.Length = 0 Then Return -1
            If ot.OilOmStr.Length = 0 Then Return -1
            Dim cmdText As String
            ' oilOm and oilOm1 are both trimmed, as InsertOilType does.
            cmdText = "UPDATE OilOmType SET oilOm ='" & Replace(Trim(ot.OilOmStr), "'", "''") & "', oilOm1 ='" & Replace(Trim(ot.OilOmStr), "'", "''") & "' where  vehicleType ='" & Replace(Trim(ot.VehicleType), "'", "''") & "'"

            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdText)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateOilType")
        End Try
        Return -1
    End Function

    Public Function InsertOilType(ByVal dbStr As String, ByVal ot As ClassOilOm) As Integer
        Try
            Using sqlcon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return InsertOilType(sqlcon, ot)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertOilType")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Adds one OilOmType row, writing the same trimmed table text into both oilOm and oilOm1. The
    ''' same empty-input checks as UpdateOilType apply.
    ''' </summary>
    Public Function InsertOilType(ByVal sqlCon As IDbConnection, ByVal ot As ClassOilOm) As Integer
        Try
            If ot.VehicleType.Length = 0 Then Return -1
            If ot.OilOmStr.Length = 0 Then Return -1
            Dim cmdText As String
            cmdText = "INSERT INTO OilOmType (oilOm, vehicleType, oilOm1)  VALUES ('" & Replace(Trim(ot.OilOmStr), "'", "''") & "','" & Replace(Trim(ot.VehicleType), "'", "''") & "','" & Replace(Trim(ot.OilOmStr), "'", "''") & "')"

            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdText)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertOilType")
        End Try
        Return -1
    End Function

    Public Function GetOilTypeList(ByVal dbStr As String, ByVal ot As String) As ClassOilOm
        Try
            Using sqlcon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetOilTypeList(sqlcon, ot)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOilTypeList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first OilOmType row for the vehicle type that converts into a ClassOilOm, or
    ''' Nothing when no row matches, no row converts, or the query fails.
    ''' </summary>
    Public Function GetOilTypeList(ByVal sqlCon As IDbConnection, ByVal ot As String) As ClassOilOm
        Try
            Dim cmdText As String
            ' The argument is not trimmed here, unlike the write methods, which store the trimmed
            ' value.
            cmdText = "select * from OilOmType where vehicleType='" & Replace(ot, "'", "''") & "'"
            Using datareader As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdText, "GetOilTypeList")

                ' Rows that GetOilOmTypeFromDataReader cannot convert come back as Nothing and are
                ' skipped, so the loop moves on to the next row.
                While datareader.Read
                    Dim oillist As ClassOilOm = GetOilOmTypeFromDataReader(datareader)
                    If oillist IsNot Nothing Then
                        Return oillist
                    End If
                End While
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOilTypeList")
        End Try
        Return Nothing
    End Function
    Public Function GetOilTypeList(ByVal dbStr As String) As List(Of ClassOilOm)
        Try
            Using sqlcon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetOilTypeList(sqlcon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOilTypeList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Loads every OilOmType row. A table with no rows gives an empty list, while any exception
    ''' gives Nothing, so callers can tell the two apart.
    ''' </summary>
    Public Function GetOilTypeList(ByVal sqlCon As IDbConnection) As List(Of ClassOilOm)

        Try
            Dim cmdText As String
            cmdText = "select * from OilOmType"
            Dim ol As New List(Of ClassOilOm)
            Using datareader As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdText, "GetOilTypeList")

                While datareader.Read
                    Dim oillist As ClassOilOm = GetOilOmTypeFromDataReader(datareader)
                    If oillist IsNot Nothing Then
                        ol.Add(oillist)
                    End If
                End While
            End Using
            Return ol
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOilTypeList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Fills only OilOmStr, VehicleType and sensorType; oilOm1 is not read. A missing column, or a
    ''' DBNull that cannot convert to the property type, is logged and returns Nothing.
    ''' </summary>
    Public Function GetOilOmTypeFromDataReader(ByVal r As IDataReader) As ClassOilOm
        Try
            Dim oom As New ClassOilOm
            oom.OilOmStr = r("oilOm")
            oom.VehicleType = r("vehicleType")
            oom.sensorType = r("sensorType")
            Return oom
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOilOmTypeFromDataReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Counts the (vsn, sensor type) entries loaded by BatchSynOilOm, not the database rows.
    ''' </summary>
    Public Function GetOilOmCount() As Integer
        Return oilOm.Count
    End Function

    ''' <summary>
    ''' Returns the cached table for this vehicle and sensor, or Nothing when no sync has stored
    ''' that key, because a Hashtable lookup of an absent key gives Nothing.
    ''' </summary>
    Public Function GetSensorConfig(ByVal vsn As Integer, ByVal sensorType As EnumSensorType) As ClassOilOm
        Try
            Dim k As New KeyValuePair(Of Integer, Byte)(vsn, sensorType)
            Return oilOm(k)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetSensorConfig")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Converts reading om into a fraction of the table's largest value, rounded to four places.
    ''' Inside the table's key range it interpolates linearly and sets maxOil and minOil. Outside
    ''' the range it returns 1 or 0 by the direction of the curve and leaves maxOil and minOil
    ''' unchanged. It returns -1 when there is no table or the calculation fails.
    ''' </summary>
    Public Function GetOil(ByVal vsn As Integer, ByVal om As Decimal, ByVal sensorType As EnumSensorType, ByRef minOil As Decimal, ByRef maxOil As Decimal) As Decimal

        Try
            Dim k As New KeyValuePair(Of Integer, Byte)(vsn, sensorType)
            Dim oom As ClassOilOm = oilOm(k)
            If oom Is Nothing Then
                Return -1
            End If
            With oom
                ' GetNearPoint relies on OilOmList being sorted by key, which BatchSynOilOm does
                ' before caching.
                Dim nearpoint As Integer = GetNearPoint(.OilOmList, om)
                If nearpoint = -1 Then

                    Dim maxOilOm As New KeyValuePair(Of Decimal, Decimal)
                    Dim minOilOm As New KeyValuePair(Of Decimal, Decimal)
                    ' GetMinMaxOm's second parameter receives the smallest-key point and its third
                    ' the largest. Passed in this order, the local maxOilOm holds the lowest key
                    ' and minOilOm the highest, and the tests below are written against that.
                    GetMinMaxOm(.OilOmList, maxOilOm, minOilOm)
                    ' The sign of the slope between the lowest-key and highest-key points picks
                    ' the direction. With fewer than two distinct keys the division is by zero;
                    ' Decimal division then throws, and the method returns -1.
                    If (maxOilOm.Value - minOilOm.Value) / (maxOilOm.Key - minOilOm.Key) >= 0 Then
                        ' Rising curve, e.g. keys 100..300: om 350 is above the highest key and
                        ' gives 1 (full); om 50 is below the lowest key and gives 0.
                        If om > minOilOm.Key Then
                            Return 1
                        ElseIf om < maxOilOm.Key Then
                            Return 0
                        Else
                            Return -1
                        End If
                    End If

                    ' Falling curve: a reading above the highest key gives 0 and one below the
                    ' lowest gives 1. The -1 branch covers a reading equal to a lone key.
                    If om > minOilOm.Key Then
                        Return 0
                    ElseIf om < maxOilOm.Key Then
                        Return 1
                    Else
                        Return -1
                    End If

                End If
                ' Slope of the bracketing segment. For points (100,0),(200,50),(300,120) and om
                ' 250, nearpoint is 1 and rate is (50-120)/(200-300) = 0.7. Equal adjacent keys
                ' make this divide by zero, and the method returns -1.
                Dim rate As Decimal = (.OilOmList(nearpoint).Value - .OilOmList(nearpoint + 1).Value) / (.OilOmList(nearpoint).Key - .OilOmList(nearpoint + 1).Key)
                ' This is the segment's value at om, v_i + rate*(om - k_i); in the example it is
                ' 50 + 0.7*50 = 85.
                Dim tmpOil As Decimal = .OilOmList(nearpoint).Value - rate * .OilOmList(nearpoint).Key + rate * om

                ' The largest value in the whole table is the divisor, here 120. GetMaxOil also
                ' sets minOil to the smallest value, here 0.
                maxOil = GetMaxOil(.OilOmList, minOil)
                Dim oilDeci As Decimal = 0D
                ' When the largest value is not positive, the fraction stays 0 instead of dividing
                ' by zero or by a negative number.
                If maxOil > 0 Then
                    oilDeci = tmpOil / maxOil
                End If
                ' 85/120 = 0.708333..., times 10000 is 7083.33, and ToInt64 gives 7083, so the
                ' result is 0.7083. Convert.ToInt64 on a Decimal sends an exact .5 to the even
                ' integer, so 1234.5 becomes 1234.
                oilDeci = Convert.ToInt64(oilDeci * 10000) / 10000            '四舍五入
                Return oilDeci

            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOil" & ex.Message & "-" & vsn & "-" & om)
        End Try

        Return -1

    End Function
    ''' <summary>
    ''' Returns the largest value, starting from 0, so a table whose values are all negative gives
    ''' 0. minOil is reset from the first entry only when the list is non-empty; otherwise the
    ''' caller's value stays. The error path returns the Function's default of 0.
    ''' </summary>
    Private Function GetMaxOil(ByVal omList As List(Of KeyValuePair(Of Decimal, Decimal)), ByRef minOil As Decimal) As Decimal
        Try
            Dim max As Decimal = 0D
            If omList.Count > 0 Then minOil = omList.Item(0).Value
            For Each p As KeyValuePair(Of Decimal, Decimal) In omList
                If p.Value > max Then max = p.Value
                If p.Value < minOil Then minOil = p.Value
            Next
            Return max
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetMaxOil" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Scans keys, not values, and returns the whole pairs. An empty list throws on Item(0), which
    ''' is logged, and both ByRef arguments stay as passed.
    ''' </summary>
    Private Sub GetMinMaxOm(ByVal omList As List(Of KeyValuePair(Of Decimal, Decimal)), ByRef minOilOm As KeyValuePair(Of Decimal, Decimal), ByRef maxOilOm As KeyValuePair(Of Decimal, Decimal))
        Try
            maxOilOm = omList.Item(0)
            minOilOm = omList.Item(0)
            For Each p As KeyValuePair(Of Decimal, Decimal) In omList
                If p.Key > maxOilOm.Key Then maxOilOm = p
                If p.Key < minOilOm.Key Then minOilOm = p
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetMaxOil" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first index i with key(i) &lt;= om &lt;= key(i+1), so a reading equal to a
    ''' shared key uses the earlier segment. A list of fewer than two points, or a reading outside
    ''' the key range, gives -1.
    ''' </summary>
    Private Function GetNearPoint(ByVal omList As List(Of KeyValuePair(Of Decimal, Decimal)), ByVal om As Decimal) As Integer
        Try
            For i As Integer = 0 To omList.Count - 2
                If omList.Item(i).Key <= om And omList.Item(i + 1).Key >= om Then
                    Return i
                End If
            Next
            Return -1
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetNearPoint" & ex.Message)
        End Try

        Return -1

    End Function
    ''' <summary>
    ''' Reloads only this vehicle's OilOm rows into the cache, one entry per sensor type row. Keys
    ''' of other vehicles are left untouched.
    ''' </summary>
    Public Sub SynOilOmByVsn(ByVal sqlCon As IDbConnection, ByVal vsn As Integer)
        Try

            Dim oOlist As List(Of ClassOilOm) = GetOilOmFromDBByVsn(sqlCon, vsn)
            If oOlist Is Nothing Then Exit Sub
            For Each oo As ClassOilOm In oOlist
                BatchSynOilOm(oo.Vsn, oo.OilOmList, oo.sensorType)
            Next

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SynOilOm4")
        End Try
    End Sub
    Public Function InsertOilOmByVsn(ByVal dbStr As String, ByVal vsn As Integer, ByVal oilOm As String, ByVal VehicleType As String, Optional ByVal sensorType As EnumSensorType = EnumSensorType.一路油量传感器) As Integer
        Try
            Using sqlcon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return InsertOilOmByVsn(sqlcon, vsn, oilOm, VehicleType, sensorType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertOilOmByVsn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Stores the table text untrimmed while VehicleType is trimmed. sensorType is written as its
    ''' numeric enum value.
    ''' </summary>
    Public Function InsertOilOmByVsn(ByVal sqlCon As IDbConnection, ByVal vsn As Integer, ByVal oilOm As String, ByVal VehicleType As String, Optional ByVal sensorType As EnumSensorType = EnumSensorType.一路油量传感器) As Integer


        Try
            Dim cmdText As String = "INSERT INTO OilOm (vsn, oilOm, VehicleType, sensorType) VALUES (" & vsn & ",'" & Replace(oilOm, "'", "''") & "', '" & Replace(Trim(VehicleType), "'", "''") & "'," & sensorType & ")"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdText)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertOilOmByVsn")
        End Try
        Return -1
    End Function
    Public Function GetOilOmByVsn(ByVal dbStr As String, ByVal vsn As Integer, ByVal sensorType As EnumSensorType) As ClassOilOm
        Try
            Using sqlcon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetOilOmByVsn(sqlcon, vsn, sensorType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOilOmByVsn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first row for the vehicle and sensor type; the Return inside the While makes it
    ''' act as a single If. No rows, or any failure, gives Nothing.
    ''' </summary>
    Public Function GetOilOmByVsn(ByVal sqlCon As IDbConnection, ByVal vsn As Integer, ByVal sensorType As EnumSensorType) As ClassOilOm


        Try


            Dim cmdText As String = "select * from  OilOm  WHERE  vsn = " & vsn & " and sensorType=" & sensorType
            Using datareader As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdText, "GetOilOmByVsn")

                While datareader.Read
                    Return GetOilOmFromReader(datareader)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOilOmByVsn")
        End Try
        Return Nothing
    End Function

    Public Function DeleteOilOmByVsn(ByVal dbStr As String, ByVal vsn As Integer, ByVal sensorType As EnumSensorType) As Integer
        Try
            Using sqlcon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return DeleteOilOmByVsn(sqlcon, vsn, sensorType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteOilOmByVsn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Removes the stored row for this vehicle and sensor only; a cached entry under the same key
    ''' stays until the cache is replaced.
    ''' </summary>
    Public Function DeleteOilOmByVsn(ByVal sqlCon As IDbConnection, ByVal vsn As Integer, ByVal sensorType As EnumSensorType) As Integer
        Try
            Dim cmdText As String = "delete from  OilOm  WHERE  vsn = " & vsn & " and sensorType=" & sensorType
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdText)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteOilOmByVsn")
        End Try
        Return -1
    End Function
    Public Function UpdateOilOmByVsn(ByVal dbStr As String, ByVal vsn As Integer, ByVal oilOm As String, Optional ByVal VehicleType As String = "", Optional ByVal sensorType As EnumSensorType = EnumSensorType.一路油量传感器) As Integer
        Try
            Using sqlcon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return UpdateOilOmByVsn(sqlcon, vsn, oilOm, VehicleType, sensorType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateOilOmByVsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Updates the row for this vehicle and sensor type; neither overload inserts a missing row.
    ''' </summary>
    Public Function UpdateOilOmByVsn(ByVal sqlCon As IDbConnection, ByVal vsn As Integer, ByVal oilOm As String, Optional ByVal VehicleType As String = "", Optional ByVal sensorType As EnumSensorType = EnumSensorType.一路油量传感器) As Integer
        Try
            Dim cmdText As String = "UPDATE OilOm SET  oilOm = '" & Replace(oilOm, "'", "''") & "', VehicleType='" & Replace(Trim(VehicleType), "'", "''") & "' WHERE  vsn = " & vsn & " and sensorType=" & sensorType
            ' With an empty VehicleType the statement is rebuilt without that column, so the
            ' stored vehicle type is kept rather than blanked.
            If VehicleType.Length = 0 Then cmdText = "UPDATE OilOm SET  oilOm = '" & Replace(oilOm, "'", "''") & "' WHERE  vsn = " & vsn & " and sensorType=" & sensorType
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdText)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateOilOmByVsn")
        End Try
        Return -1
    End Function
    Public Function DeleteOilOmFromDBTmp(ByVal dbStr As String) As Integer
        Try
            Using sqlcon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return DeleteOilOmFromDBTmp(sqlcon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteOilOmFromDBTmp")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' TRUNCATE removes every row of oilOmTmp in one statement, with no filter.
    ''' </summary>
    Public Function DeleteOilOmFromDBTmp(ByVal sqlCon As IDbConnection) As Integer

        Try


            Dim cmdText As String = "truncate table oilOmTmp "
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdText)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteOilOmFromDBTmp")
        End Try
        Return -1
    End Function
    Public Function GetOilOmFromDBTmp(ByVal dbStr As String) As List(Of ClassOilOm)
        Try
            Using sqlcon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetOilOmFromDBTmp(sqlcon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOilOmFromDBTmp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads the staging rows, each carrying its oprState in DBOprState. VehicleType and createDate
    ''' are not selected, so GetOilOmTmpFromReader is used instead of GetOilOmFromReader.
    ''' </summary>
    Public Function GetOilOmFromDBTmp(ByVal sqlCon As IDbConnection) As List(Of ClassOilOm)
        Try
            Dim cmdText As String = "SELECT vsn, oilOm, oprState, sensorType FROM oilOmTmp "

            Using datareader As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdText, "GetOilOmFromDBTmp")
                If datareader Is Nothing Then Return Nothing
                Dim oilOmList As New List(Of ClassOilOm)
                While datareader.Read
                    Dim omTmp As ClassOilOm = GetOilOmTmpFromReader(datareader)
                    If omTmp IsNot Nothing Then
                        ' A failed conversion of oprState is caught outside the loop, so one bad
                        ' row makes the whole call return Nothing instead of skipping that row.
                        omTmp.DBOprState = datareader("oprState")
                        oilOmList.Add(omTmp)
                    End If
                End While
                Return oilOmList
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOilOmFromDBTmp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads only the three columns the staging query selects; a missing or unconvertible column
    ''' gives Nothing, and the row is skipped.
    ''' </summary>
    Public Function GetOilOmTmpFromReader(ByVal r As IDataReader) As ClassOilOm
        Try
            Dim co As New ClassOilOm
            co.OilOmStr = r("oilOm")
            co.Vsn = r("vsn")
            co.sensorType = r("sensorType")
            Return co
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOilOmFromReader")

        End Try
        Return Nothing
    End Function
    Public Function GetOilOmFromDBByVsn(ByVal dbStr As String, ByVal vsn As Integer) As List(Of ClassOilOm)
        Try
            Using sqlcon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetOilOmFromDBByVsn(sqlcon, vsn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOilOmFromDBByVsn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Loads every sensor type row for one vehicle. An empty result is an empty list, while a null
    ''' reader or an exception gives Nothing.
    ''' </summary>
    Public Function GetOilOmFromDBByVsn(ByVal sqlCon As IDbConnection, ByVal vsn As Integer) As List(Of ClassOilOm)


        Try


            Dim cmdText As String = "SELECT * FROM OilOm where vsn=" & vsn

            Using datareader As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdText, "GetOilOmFromDBByVsn")
                If datareader Is Nothing Then Return Nothing
                Dim oilOmList As New List(Of ClassOilOm)
                While datareader.Read
                    Dim omTmp As ClassOilOm = GetOilOmFromReader(datareader)
                    If omTmp IsNot Nothing Then
                        oilOmList.Add(omTmp)
                    End If
                End While
                Return oilOmList
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SynOilOm4")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Used for OilOm rows and needs all five columns, including createDate; any conversion failure
    ''' gives Nothing.
    ''' </summary>
    Public Function GetOilOmFromReader(ByVal r As IDataReader) As ClassOilOm
        Try
            Dim co As New ClassOilOm
            co.OilOmStr = r("oilOm")
            co.Vsn = r("vsn")
            co.VehicleType = r("VehicleType")
            co.sensorType = r("sensorType")
            co.createDate = r("createDate")
            Return co
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOilOmFromReader")

        End Try
        Return Nothing
    End Function
    Public Function GetAllOilOmFromDB(ByVal dbStr As String) As List(Of ClassOilOm)
        Try
            Using sqlcon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetAllOilOmFromDB(sqlcon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllOilOmFromDB")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Loads every OilOm row. SynOilOm relies on the Nothing-versus-empty-list distinction to skip
    ''' syncing after a failure.
    ''' </summary>
    Public Function GetAllOilOmFromDB(ByVal sqlCon As IDbConnection) As List(Of ClassOilOm)
        Try

            Dim cmdText As String = "SELECT * FROM OilOm"

            Using datareader As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdText, "GetAllOilOmFromDB")
                If datareader Is Nothing Then Return Nothing
                Dim oilOmList As New List(Of ClassOilOm)
                While datareader.Read
                    Dim omTmp As ClassOilOm = GetOilOmFromReader(datareader)
                    If omTmp IsNot Nothing Then
                        oilOmList.Add(omTmp)
                    End If
                End While
                Return oilOmList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllOilOmFromDB")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Rebuilds cache entries for every stored table. Keys with no row in the result are not
    ''' removed, so entries for deleted rows stay cached.
    ''' </summary>
    Public Sub SynOilOm(ByVal sqlCon As IDbConnection)
        Try
            Dim oOlist As List(Of ClassOilOm) = GetAllOilOmFromDB(sqlCon)
            If oOlist Is Nothing Then Exit Sub
            For Each oo As ClassOilOm In oOlist
                BatchSynOilOm(oo.Vsn, oo.OilOmList, oo.sensorType)
                oo = Nothing
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "synOilOm" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a fresh ClassOilOm from the given points and stores it under (vsn, SensorType). When
    ''' SensorType is omitted, the key uses 所有油量传感器 rather than the sensor of any row. A Nothing
    ''' list throws at Sort and is logged, and nothing is stored.
    ''' </summary>
    Public Sub BatchSynOilOm(ByVal vsn As Integer, ByVal oOlist As List(Of KeyValuePair(Of Decimal, Decimal)), Optional ByVal SensorType As EnumSensorType = EnumSensorType.所有油量传感器)
        Try

            Dim oo As New ClassOilOm
            oo.Vsn = vsn
            ' Sort works in place on the caller's list, which the cached object then shares, so
            ' the caller's list is reordered too. Sorting by key ascending is what GetNearPoint
            ' needs.
            oOlist.Sort(Function(a, b) a.Key.CompareTo(b.Key))
            oo.OilOmList = oOlist
            oo.sensorType = SensorType

            ' The sensor type is narrowed to a Byte here, the same way GetOil and GetSensorConfig
            ' build their lookup keys.
            Dim k As New KeyValuePair(Of Integer, Byte)(vsn, SensorType)
            ' An existing table is replaced whole, never merged. The synchronized Item setter adds
            ' or replaces in one call.
            If oilOm.ContainsKey(k) Then
                oilOm.Item(k) = oo
            Else
                oilOm.Item(k) = oo
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SynOilOm2" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Parsing is handed to ClassOilOm.BatchFromTxt, and unformatStr is passed through by reference
    ''' for it to fill.
    ''' </summary>
    Public Function GetFromStreamReader(ByVal sr As IO.StreamReader, ByRef unformatStr As String) As List(Of ClassOilOm)
        Try
            Dim co As New ClassOilOm
            Return co.BatchFromTxt(sr, unformatStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetFromStreamReader")
        End Try
        Return Nothing
    End Function
    Public Function GetFromTxtFile(ByVal fileName As String, ByRef unformatStr As String) As List(Of ClassOilOm)
        Try
            ' A missing file returns Nothing without logging. The reader is disposed when the
            ' Using block ends, even after the parse returns.
            If FileIO.FileSystem.FileExists(fileName) Then
                Using sr As IO.StreamReader = FileIO.FileSystem.OpenTextFileReader(fileName)
                    Return GetFromStreamReader(sr, unformatStr)
                End Using
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetFromTxtFile")
        End Try
        Return Nothing
    End Function

End Class
