' Reads and writes rows of the programVehicle table, and reads or empties the programVehicleTmp
' table, turning each reader row into a ClassProgramVehicle. Most operations come in pairs. The
' overload taking a connection string opens a connection, passes it to the overload taking an open
' IDbConnection, and disposes it afterward, so a caller that already holds a connection can run
' several calls on it. Most methods catch their own exceptions, log them as critical and return a
' sentinel instead of throwing: Nothing for reads, 0 for writes and -1 for truncation. Row mapping
' is done in GetClassFromReader, which each list method calls once per row.
Imports NetLibrary
Imports System.Data
Imports CommonDll

Public Class ClassProgramVehicleManager
    Implements InterfaceSqlCommon(Of ClassProgramVehicle)
    ''' <summary>
    ''' The Return sits inside the Using block, so the connection is disposed after the inner call
    ''' finishes. The final Return Nothing is reached only after an exception is logged. An empty
    ''' staging table therefore gives an empty list, while Nothing means the connection or query
    ''' failed.
    ''' </summary>
    Public Function GetListFromTmp(dbStr As String) As List(Of ClassProgramVehicle)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListFromTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_  GetListFromTmp")
        End Try
        Return Nothing
    End Function

    Public Function GetListFromTmp(sqlCon As IDbConnection) As List(Of ClassProgramVehicle)
        Try
            ' Selecting every column lets the reader carry oprState as well as the four columns
            ' that GetClassFromReader maps.
            Dim sRet As String = String.Format("select * from programVehicleTmp")
            Dim lRet = New List(Of ClassProgramVehicle)
            Using r = ModuleSql.SqlGetReader(sqlCon, sRet, "ClassProgramVehicleManager_  GetListFromTmp")
                While r.Read()
                    ' Rows that fail to map come back as Nothing and are skipped. The returned
                    ' list can then be shorter than the table, and the only trace is the logged
                    ' exception.
                    Dim t = GetClassFromReaderTmp(r)
                    If t IsNot Nothing Then
                        lRet.Add(t)
                    End If
                End While
            End Using
            Return lRet
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_  GetListFromTmp")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Empties the staging table on a connection of its own. It returns -1 if opening the
    ''' connection or the inner call throws.
    ''' </summary>
    Public Function TruncateTmp(dbStr As String) As Integer
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return TruncateTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_  TruncateTmp")
        End Try
        Return -1
    End Function

    Public Function TruncateTmp(sqlCon As IDbConnection) As Integer
        Try
            ' Truncation removes all staging rows. Any later GetListFromTmp returns an empty list
            ' until rows are written again.
            Dim cmdStr = String.Format("truncate table programVehicleTmp")
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_  TruncateTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Adds oprState on top of the shared mapping. If GetClassFromReader returns Nothing, reading
    ''' t.oprState throws, and the catch below turns that into Nothing as well, so one bad row never
    ''' reaches the list.
    ''' </summary>
    Public Function GetClassFromReaderTmp(r As IDataReader) As ClassProgramVehicle
        Try
            Dim t = GetClassFromReader(r)
            ' The column passes through CByte before it is stored in the enum property. A value
            ' outside 0 to 255, or DBNull, raises an exception that is caught here, and the row is
            ' dropped.
            t.oprState = CByte(r("oprState"))
            Return t
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_  GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one row by column name. A DBNull in any of the four columns makes CInt or CStr throw;
    ''' the exception is logged and the method returns Nothing. oprState is left at its default
    ''' here, because only the staging table supplies it.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassProgramVehicle Implements InterfaceSqlCommon(Of ClassProgramVehicle).GetClassFromReader
        Try
            Dim sRetClass = New ClassProgramVehicle() With {
                    .vehicleSn = CInt(r("vehicleSn")),
                    .programID = CInt(r("programID")),
                    .terminalID = CStr(r("terminalID")),
                    .sn = CInt(r("sn"))
                }
            Return sRetClass
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_" + " GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the INSERT text directly from t. sn is not written, so the object's own sn plays no
    ''' part in the new row. terminalID is trimmed and each single quote is doubled so the value
    ''' stays inside its quoted literal: " ab'c " becomes 'ab''c'.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassProgramVehicle) As Integer Implements InterfaceSqlCommon(Of ClassProgramVehicle).Insert
        Try
            With t
                Dim s As String = String.Format("INSERT INTO programVehicle " +
                                        " (vehicleSn, programID, terminalID) " +
                                        " VALUES  " +
                                        " ({0},{1},'{2}')", .vehicleSn, .programID, Replace(Trim(.terminalID), "'", "''"))
                ' Passes on the count returned by SqlExecuteNonQuery. A logged exception,
                ' including one from a Nothing argument t, ends in the 0 below instead.
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, s)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_" + " Insert")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' The wrapper used when the caller has no open connection. The connection is disposed whether
    ''' the insert succeeds or fails.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassProgramVehicle) As Integer Implements InterfaceSqlCommon(Of ClassProgramVehicle).Insert
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_" + " Insert")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Rewrites vehicleSn, programID and terminalID on the row whose sn equals t.sn. An object
    ''' built without setting sn keeps the Integer default of 0 and targets sn=0. terminalID is
    ''' trimmed and quote-doubled the same way as in Insert.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassProgramVehicle) As Integer Implements InterfaceSqlCommon(Of ClassProgramVehicle).Update
        Try
            With t
                Dim s As String = String.Format("UPDATE  programVehicle
SET  vehicleSn ={0}, programID ='{1}', terminalID ='{2}' where sn={3}", .vehicleSn, .programID, Replace(Trim(.terminalID), "'", "''"), .sn)
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, s)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_" + " Update")
        End Try
        Return 0
    End Function

    Public Function Update(dbStr As String, t As ClassProgramVehicle) As Integer Implements InterfaceSqlCommon(Of ClassProgramVehicle).Update
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_" + " Update")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Only t.sn is used; the other fields of t are ignored. Passing Nothing throws inside the Try,
    ''' so the method returns 0.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassProgramVehicle) As Integer Implements InterfaceSqlCommon(Of ClassProgramVehicle).Delete
        Try
            Dim s As String = String.Format("DELETE FROM programVehicle where sn={0}", t.sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, s)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_" + " Delete")
        End Try
        Return 0
    End Function

    Public Function Delete(dbStr As String, t As ClassProgramVehicle) As Integer Implements InterfaceSqlCommon(Of ClassProgramVehicle).Delete
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_" + " Delete")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Takes the key itself instead of an object and deletes through DeleteBySn on a fresh
    ''' connection. The log label names DeleteBySn because that is where the work happens.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassProgramVehicle).DeleteByFlag
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_" + " DeleteBySn")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Issues the same statement as Delete(sqlCon, t), for callers that hold only the sn.
    ''' </summary>
    Public Function DeleteBySn(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassProgramVehicle).DeleteByFlag
        Try
            Dim s As String = String.Format("DELETE FROM programVehicle where sn={0}", sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, s)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_" + " DeleteBySn")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Connection-string entry point that returns every link row for one vehicle, using
    ''' GetListByVehicleSn.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, vehicleSn As Integer) As List(Of ClassProgramVehicle) Implements InterfaceSqlCommon(Of ClassProgramVehicle).GetListByFlag
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByVehicleSn(sqlCon, vehicleSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_" + " GetListByVehicleSn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' A vehicleSn with no links gives an empty list. Nothing means the reader could not be opened
    ''' or the loop threw.
    ''' </summary>
    Public Function GetListByVehicleSn(sqlCon As IDbConnection, vehicleSn As Integer) As List(Of ClassProgramVehicle) Implements InterfaceSqlCommon(Of ClassProgramVehicle).GetListByFlag
        Try
            Dim sRet As String = String.Format("select * from programVehicle where vehicleSn={0}", vehicleSn)
            Dim lRet = New List(Of ClassProgramVehicle)
            Using r = ModuleSql.SqlGetReader(sqlCon, sRet, "ClassProgramVehicleManager_" + " GetListByVehicleSn")
                While r.Read()
                    Dim t = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        lRet.Add(t)
                    End If
                End While
            End Using
            Return lRet
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_" + " GetListByVehicleSn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every vehicle linked to one program, opening and disposing its own connection.
    ''' </summary>
    Public Function GetListByProgramID(dbStr As String, programID As Integer) As List(Of ClassProgramVehicle)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByProgramID(sqlCon, programID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_" + " GetListByProgramID")
        End Try
        Return Nothing
    End Function

    Public Function GetListByProgramID(sqlCon As IDbConnection, programID As Integer) As List(Of ClassProgramVehicle)
        Try
            ' programID is formatted straight into the WHERE clause as an unquoted integer.
            Dim sRet As String = String.Format("select * from programVehicle where programID={0}", programID)
            Dim lRet = New List(Of ClassProgramVehicle)
            Using r = ModuleSql.SqlGetReader(sqlCon, sRet, "ClassProgramVehicleManager_" + " GetListByProgramID")
                While r.Read()
                    Dim t = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        lRet.Add(t)
                    End If
                End While
            End Using
            Return lRet
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_" + " GetListByProgramID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of the terminal lookup. Returns Nothing if the connection cannot be
    ''' opened.
    ''' </summary>
    Public Function GetListByTerminalID(dbStr As String, terminalID As String) As List(Of ClassProgramVehicle) Implements InterfaceSqlCommon(Of ClassProgramVehicle).GetListByFlag
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByTerminalID(sqlCon, terminalID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_" + " GetListByTerminalID")
        End Try
        Return Nothing
    End Function

    Public Function GetListByTerminalID(sqlCon As IDbConnection, terminalID As String) As List(Of ClassProgramVehicle) Implements InterfaceSqlCommon(Of ClassProgramVehicle).GetListByFlag
        Try
            ' Quotes in terminalID are doubled, but unlike Insert and Update the value is not
            ' trimmed. Callers must pass the trimmed form to match stored rows: "T1 " does not
            ' find a row stored as T1.
            Dim sRet As String = String.Format("select * from programVehicle where terminalID='{0}'", Replace(terminalID, "'", "''"))
            Dim lRet = New List(Of ClassProgramVehicle)
            Using r = ModuleSql.SqlGetReader(sqlCon, sRet, "ClassProgramVehicleManager_" + " GetListByTerminalID")
                While r.Read()
                    Dim t = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        lRet.Add(t)
                    End If
                End While
            End Using
            Return lRet
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_" + " GetListByTerminalID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlag(dbStr As String, flag As String) As ClassProgramVehicle Implements InterfaceSqlCommon(Of ClassProgramVehicle).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassProgramVehicle Implements InterfaceSqlCommon(Of ClassProgramVehicle).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up a single row by its sn on its own connection and returns Nothing if none is found
    ''' or an error occurs.
    ''' </summary>
    Public Function GetClassBySn(dbStr As String, sn As Integer) As ClassProgramVehicle Implements InterfaceSqlCommon(Of ClassProgramVehicle).GetClassByFlag
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_" + " GetClassBySn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassProgramVehicle Implements InterfaceSqlCommon(Of ClassProgramVehicle).GetClassByFlag
        Try
            Dim sRet As String = String.Format("select * from programVehicle where sn={0}", sn)
            Using r = ModuleSql.SqlGetReader(sqlCon, sRet, "ClassProgramVehicleManager_" + " GetListByVehicleSn")
                ' Returns on the first row, so at most one record is mapped. A query that finds no
                ' rows skips the loop and falls through to Nothing.
                While r.Read()
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramVehicleManager_" + " GetClassBySn")
        End Try
        Return Nothing
    End Function
End Class
