' Maps rows of the multiMediaRecord table to ClassMultiMediaRecord objects and back, building each
' SQL statement as concatenated text. Most operations come in pairs: the overload taking a
' connection string opens a fresh connection, passes it to the overload taking an open
' IDbConnection, and disposes it when that call returns. The IDbConnection overloads can be called
' directly so that several calls share one open connection. Every query that reads rows turns each
' row into an object through GetClassFromReader. Errors are logged through ClassMyLog and reported
' by return values instead of exceptions: Nothing for reads, and -1 or 0 for writes.
Option Explicit On
Imports System.Data
Imports CommonDll

''' <summary>
''' Several interface members are bound to more than one method here through Implements, told apart
''' by parameter types. For example, GetClassByFlag maps to GetClassByFlag, GetClassBySn and both
''' GetClassByFlagNotUse overloads, so a call through the interface may land on a method with a
''' different name.
''' </summary>
Public Class ClassMultiMediaRecordManager
    Implements InterfaceSqlCommon(Of ClassMultiMediaRecord)


    ''' <summary>
    ''' Returns whatever the connection overload returns. A -1 from this level means the connection
    ''' could not be created or opened; the inner overload also returns -1 for its own failures, so
    ''' the two cases look the same to the caller.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassMultiMediaRecord) As Integer Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).Delete
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ' NameOf(Delete) yields just "Delete", so log entries from both overloads carry the
            ' same tag.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ " & NameOf(Delete))
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Only t.sn is used; every other field of t is ignored. For sn 42 the statement is "delete
    ''' from multiMediaRecord where sn=42". If t is Nothing, reading t.sn throws, and the catch logs
    ''' it and returns -1.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassMultiMediaRecord) As Integer Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).Delete
        Try
            Dim strSQL As String = "delete from multiMediaRecord where sn=" & t.sn
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, strSQL)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ " & NameOf(Delete))
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Despite the interface member's name, the argument is the sn key. Work is passed to
    ''' DeleteBySn on a connection that lives only for this call.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ " & NameOf(DeleteBySn))
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Runs the same statement as Delete, but takes the key directly. Because sn is an Integer, it
    ''' is written into the SQL unquoted and needs no escaping. The log tag below reads "Delete", so
    ''' its entries cannot be told apart from Delete's.
    ''' </summary>
    Public Function DeleteBySn(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).DeleteByFlag
        Try
            Dim strSQL As String = "delete from multiMediaRecord where sn=" & sn
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, strSQL)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ " & NameOf(Delete))
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Returns Nothing both when no row has this sn and when the connection or query fails, so a
    ''' caller cannot tell "absent" from "error".
    ''' </summary>
    Public Function GetClassByFlag(dbStr As String, sn As Integer) As ClassMultiMediaRecord Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ " & NameOf(GetClassBySn))
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Placeholder for the interface overload that takes a string flag. It returns Nothing without
    ''' touching the database.
    ''' </summary>
    Public Function GetClassByFlagNotUse(dbStr As String, flag As String) As ClassMultiMediaRecord Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetClassByFlag

        Return Nothing
    End Function

    ''' <summary>
    ''' The loop returns on its first pass, so it acts as an If: only the first matching row is
    ''' mapped. Returning inside Using still disposes the reader. With no match the loop never runs
    ''' and Nothing is returned. A row that fails to map also gives Nothing.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassMultiMediaRecord Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetClassByFlag
        Try


            Dim strSQL As String = "select *  from multiMediaRecord where sn=" & sn
            Using reader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, strSQL, NameOf(GetClassBySn))
                Do While reader.Read()
                    Return GetClassFromReader(reader)

                Loop
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ " & NameOf(GetClassBySn))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Placeholder that satisfies the connection-based string-flag overload; it always returns
    ''' Nothing.
    ''' </summary>
    Public Function GetClassByFlagNotUse(sqlCon As IDbConnection, flag As String) As ClassMultiMediaRecord Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads all twenty columns by name and converts each Object value implicitly to the matching
    ''' property's type. A missing column, or a value that cannot convert to its property, throws.
    ''' The error is logged and Nothing is returned for that row. The list-building callers skip
    ''' such rows instead of failing.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassMultiMediaRecord Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetClassFromReader

        Try
            Return New ClassMultiMediaRecord With {
                .altitude = r("altitude"),
                .angle = r("angle"),
                .createDate = r("createDate"),
                .deviceType = r("deviceType"),
                .dstObjectID = r("dstObjectID"),
                .dstObjectType = r("dstObjectType"),
                .srcObjectID = r("srcObjectID"),
                .srcObjectType = r("srcObjectType"),
                .isvalid = r("isvalid"),
                .lat = r("lat"),
                .lng = r("lng"),
                .loadOn = r("loadOn"),
                .multiMediaDir = r("multiMediaDir"),
                .multiMediaType = r("multiMediaType"),
                .recDate = r("recDate"),
                .sn = r("sn"),
                .speed = r("speed"),
                .terminalid = r("terminalid"),
                .userType = r("userType"),
                .voltage = r("voltage")
                }
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ " & NameOf(GetClassFromReader))

        End Try
        Return Nothing


    End Function

    ''' <summary>
    ''' Placeholder for the interface's integer-flag list query; it returns Nothing without
    ''' querying.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassMultiMediaRecord) Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Nothing means the connection or query failed. A terminal with no records comes back as an
    ''' empty list from the inner overload.
    ''' </summary>
    Public Function GetListByTerminalid(dbStr As String, tid As String) As List(Of ClassMultiMediaRecord) Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetListByFlag

        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByTerminalid(sqlCon, tid)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ " & NameOf(GetListByTerminalid))
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' tid is trimmed and its single quotes are doubled so it stays inside the SQL literal. For
    ''' example, " A'1 " becomes terminalid='A''1'.
    ''' </summary>
    Public Function GetListByTerminalid(sqlCon As IDbConnection, tid As String) As List(Of ClassMultiMediaRecord) Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetListByFlag

        Try
            Dim strSQL As String = "select * from multiMediaRecord where terminalid='" & Replace(Trim(tid), "'", "''") & "'"
            Using reader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, strSQL, NameOf(GetListByTerminalid))

                ' Rows that GetClassFromReader could not map come back as Nothing and are left
                ' out. The list can therefore hold fewer items than the rows matched, and it is
                ' empty rather than Nothing when nothing matches.
                Dim lst As New List(Of ClassMultiMediaRecord)
                Do While reader.Read()
                    Dim class1 As ClassMultiMediaRecord = GetClassFromReader(reader)
                    If (Not class1 Is Nothing) Then

                        lst.Add(class1)
                    End If
                Loop
                Return lst
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ " & NameOf(GetListByTerminalid))
        End Try
        Return Nothing


    End Function

    ''' <summary>
    ''' Opens a private connection for one date-range query. A failure is logged and gives Nothing.
    ''' </summary>
    Public Function GetListByTerminalidDate(dbStr As String, tid As String, startTime As Date, endTime As Date) As List(Of ClassMultiMediaRecord)


        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByTerminalidDate(sqlCon, tid, startTime, endTime)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ " & NameOf(GetListByTerminalidDate))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Both bounds are inclusive. startTime and endTime become text through Visual Basic's default
    ''' Date-to-String conversion, which follows the current culture, so the database must be able
    ''' to parse that format. tid gets the same trim and quote doubling as in GetListByTerminalid.
    ''' </summary>
    Public Function GetListByTerminalidDate(sqlCon As IDbConnection, tid As String, startTime As Date, endTime As Date) As List(Of ClassMultiMediaRecord)


        Try
            Dim strSQL As String = "select * from multiMediaRecord where terminalid='" & Replace(Trim(tid), "'", "''") & "' and recDate>='" & startTime & "' and recDate<='" & endTime & "'"
            ' The reader is labelled with GetListByTerminalid's name, so diagnostics from the two
            ' terminal queries share one label.
            Using reader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, strSQL, NameOf(GetListByTerminalid))

                ' As in the other list queries, rows that fail to map are skipped, and an empty
                ' list means no record fell in the range.
                Dim lst As New List(Of ClassMultiMediaRecord)
                Do While reader.Read()
                    Dim class1 As ClassMultiMediaRecord = GetClassFromReader(reader)
                    If (Not class1 Is Nothing) Then

                        lst.Add(class1)
                    End If
                Loop
                Return lst
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ " & NameOf(GetListByTerminalidDate))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wrapper that opens a connection for the dstObjectID range query. A failure is logged and
    ''' returns Nothing.
    ''' </summary>
    Public Function GetListByDstObjectIDDate(dbStr As String, tid As String, startTime As Date, endTime As Date) As List(Of ClassMultiMediaRecord)


        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByDstObjectIDDate(sqlCon, tid, startTime, endTime)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ " & NameOf(GetListByDstObjectIDDate))
        End Try
        Return Nothing
    End Function

    Public Function GetListByDstObjectIDDate(sqlCon As IDbConnection, tid As String, startTime As Date, endTime As Date) As List(Of ClassMultiMediaRecord)


        Try
            ' tid is compared against dstObjectID. Apart from that column, the statement is
            ' the same as the one in GetListByTerminalidDate.
            Dim strSQL As String = "select * from multiMediaRecord where dstObjectID='" & Replace(Trim(tid), "'", "''") & "' and recDate>='" & startTime & "' and recDate<='" & endTime & "'"
            Using reader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, strSQL, NameOf(GetListByDstObjectIDDate))

                ' Rows that fail to map are skipped here too; Nothing is returned only from the
                ' catch path.
                Dim lst As New List(Of ClassMultiMediaRecord)
                Do While reader.Read()
                    Dim class1 As ClassMultiMediaRecord = GetClassFromReader(reader)
                    If (Not class1 Is Nothing) Then

                        lst.Add(class1)
                    End If
                Loop
                Return lst
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ " & NameOf(GetListByDstObjectIDDate))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Placeholder for the connection-based integer-flag list query; it always returns Nothing.
    ''' </summary>
    Public Function GetListByFlagNotUse(sqlCon As IDbConnection, flag As Integer) As List(Of ClassMultiMediaRecord) Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 0 if the connection cannot be created or opened, while the inner overload returns -1
    ''' on its own failure. A caller checking for failure must treat both values as errors.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassMultiMediaRecord) As Integer Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).Insert
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ " & NameOf(Insert))
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Builds one INSERT of nineteen columns from t. terminalid, multiMediaDir, dstObjectID and
    ''' srcObjectID are trimmed and quote-doubled. createDate text comes from Trim(Now), the
    ''' culture-dependent default conversion, unlike Update, which uses a fixed pattern.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassMultiMediaRecord) As Integer Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).Insert
        Try
            With t
                ' createDate is always stamped with Now; t.createDate is ignored. sn is not in
                ' the column list. CUInt rounds to the nearest even number, so speed 12.5 is
                ' stored as 12 and 13.5 as 14. A negative value, or a value above the type's
                ' range, throws in CUInt or CByte. The catch below then turns that into -1.
                ' lng, lat and voltage go in with the invariant number format. recDate goes in
                ' through the current culture's text format, so the database must accept that format.
                Dim strSQL As String = "INSERT INTO multiMediaRecord (terminalid, createDate, lng, lat, speed, altitude, isvalid, angle, loadOn, voltage, " _
                                   & " multiMediaType, multiMediaDir, dstObjectID, dstObjectType, userType, deviceType, " _
                                   & " recDate,srcObjectID ,srcObjectType )  VALUES (" _
                                   & "'" & Replace(Trim(.terminalid), "'", "''") & "','" & Trim(Now) & "'," & Convert.ToString(.lng, System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(.lat, System.Globalization.CultureInfo.InvariantCulture) & "," & CUInt(.speed) & "," & CUInt(.altitude) & "," & CByte(.isvalid) & "," & CUInt(.angle) & "," & CByte(.loadOn) & "," & Convert.ToString(.voltage, System.Globalization.CultureInfo.InvariantCulture) & "," _
                                   & "" & CByte(.multiMediaType) & ",'" & Replace(Trim(.multiMediaDir), "'", "''") & "','" & Replace(Trim(.dstObjectID), "'", "''") & "'," & CByte(.dstObjectType) & "," & Trim(CByte(.userType)) & "," & Trim(CByte(.deviceType)) & "," _
                                   & "'" & Trim(.recDate) & "','" & Replace(Trim(.srcObjectID), "'", "''") & "'," & CByte(.srcObjectType) & ")"
                ' The result of SqlExecuteNonQuery is passed straight back to the caller.
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, strSQL)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ " & NameOf(Insert))
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Returns 0 when the connection fails, and passes on -1 from the inner overload when statement
    ''' building or execution fails.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassMultiMediaRecord) As Integer Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).Update
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ " & NameOf(Update))
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Overwrites every stored column except sn on the row whose sn equals t.sn; if no row has that
    ''' sn, nothing changes. createDate is reset to the current time in the fixed invariant pattern
    ''' yyyy-MM-dd HH:mm:ss. Numbers get the same rounding and range limits as Insert, because
    ''' CType(x, Byte) behaves like CByte. recDate uses the culture-dependent default Date text.
    ''' srcObjectID is quote-doubled but, unlike the other text fields, not trimmed.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassMultiMediaRecord) As Integer Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).Update
        Try
            With t
                Dim strSQL As String = "UPDATE    multiMediaRecord " _
                                       & " SET  terminalid ='" & Replace(Trim(.terminalid), "'", "''") & "', createDate ='" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "', lng =" & Convert.ToString(.lng, System.Globalization.CultureInfo.InvariantCulture) & ", lat =" & Convert.ToString(.lat, System.Globalization.CultureInfo.InvariantCulture) & "," _
                                       & " speed =" & CUInt(.speed) & ", altitude =" & CUInt(.altitude) & ", isvalid =" & CByte(.isvalid) & ", angle =" & CUInt(.angle) & ", loadOn =" & CType(.loadOn, Byte) & "," _
                                       & " voltage =" & Convert.ToString(.voltage, System.Globalization.CultureInfo.InvariantCulture) & ", multiMediaType =" & CType(.multiMediaType, Byte) & ", multiMediaDir ='" & Replace(Trim(.multiMediaDir), "'", "''") & "', dstObjectID ='" & Replace(Trim(.dstObjectID), "'", "''") & "', dstObjectType =" & CType(.dstObjectType, Byte) & "," _
                                       & "  userType =" & CType(.userType, Byte) & ", deviceType =" & CType(.deviceType, Byte) & ", recDate ='" & .recDate & "',srcObjectID='" & Replace(.srcObjectID, "'", "''") & "' , srcObjectType=" & CType(.srcObjectType, Byte) & " where sn=" & t.sn

                ' Passes on SqlExecuteNonQuery's result. The catch turns any exception from
                ' building the statement, such as an out-of-range CByte, into -1.
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, strSQL)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ " & NameOf(Update))
        End Try
        Return -1
    End Function


End Class
