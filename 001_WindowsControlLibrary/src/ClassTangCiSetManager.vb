' Reads and writes rows of the TangCiSet table and its staging table TangCiSetTmp, turning each
' row into a ClassTangCiSet. Most operations come in pairs: the overload that takes a connection
' string opens its own connection in a Using block and hands it to the overload that takes an open
' IDbConnection, so a caller that already holds a connection can run several calls on it. SQL text
' is built by joining values into the string, with text values trimmed and single quotes doubled.
' Reader rows become objects through GetClassFromReader, or through GetClassFromReaderTmp for the
' staging table. Every method catches its own exceptions, logs them as Critical through
' ClassMyLog, and returns -1 from writes or Nothing from reads, so callers must check for those
' values instead of catching exceptions.
Imports System.Data.SqlClient
Imports CommonDll
Imports NetLibrary

''' <summary>
''' Overloaded interface members are matched by signature, not by name, so DeleteBytcSN,
''' GetClassBytcSN and GetListInCurrentCentersn also serve as the interface's DeleteByFlag,
''' GetClassByFlag and GetListByFlag.
''' </summary>
Public Class ClassTangCiSetManager
    Implements InterfaceSqlCommon(Of ClassTangCiSet)
    ''' <summary>
    ''' Owns its connection: the Using block disposes it even though the result is returned from
    ''' inside the block.
    ''' </summary>
    Public Function TruncateTmp(ByVal dbStr As String) As Integer
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return TruncateTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ TruncateTmp")
        End Try
        ' Reached only when opening the connection or the inner call throws, because the success
        ' path returns inside the Using block.
        Return -1
    End Function 
    ''' <summary>
    ''' Empties the whole staging table in one statement; the result is whatever SqlExecuteNonQuery
    ''' reports, or -1 when it throws.
    ''' </summary>
    Public Function TruncateTmp( ByVal sqlCon As IDbConnection) As Integer
        Try
             
            Dim sqlstr As String = "truncate table TangCiSetTmp"
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_TruncateTmp ")
        End Try
        Return -1
    End Function 
    ''' <summary>
    ''' Connection-string form of GetListFromTmp; returns Nothing when the connection cannot be
    ''' opened.
    ''' </summary>
    Public Function GetListFromTmp(ByVal dbStr As String) As List(Of ClassTangCiSet)
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListFromTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListFromTmp")
        End Try
        Return Nothing
    End Function 
    ''' <summary>
    ''' Maps staging rows with GetClassFromReaderTmp, so oprState is filled in as well, unlike the
    ''' rows read from TangCiSet.
    ''' </summary>
    Public Function GetListFromTmp( ByVal sqlCon As IDbConnection) As List(Of ClassTangCiSet)
        Try
             
            Dim sqlstr As String = "select * from TangCiSetTmp"
            Dim lRet As List(Of ClassTangCiSet) = New List(Of ClassTangCiSet)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlstr, "GetListFromTmp")
                ' When SqlGetReader gives Nothing, the loop is skipped and an empty list comes
                ' back instead of Nothing.
                If (Not r Is Nothing) Then
                    While (r.Read())
                        Dim model As ClassTangCiSet = GetClassFromReaderTmp(r)
                        ' A row that fails to map has already been logged inside the mapper and is
                        ' left out, so the list can be shorter than the table.
                        If (Not model Is Nothing) Then
                            lRet.Add(model)
                        End If
                    End While
                End If
                ' The list is fully built before the reader is disposed, so the caller gets data
                ' that does not depend on the open reader or connection.
                Return lRet
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListFromTmp")
        End Try
        Return Nothing
    End Function 
    ''' <summary>
    ''' Connection-string form of GetListFromDb.
    ''' </summary>
    Public Function GetListFromDb(ByVal dbStr As String) As List(Of ClassTangCiSet)
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListFromDb(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListFromDb")
        End Try
        Return Nothing
    End Function 
    ''' <summary>
    ''' Loads every TangCiSet row with no filter and no ORDER BY, so the row order is whatever the
    ''' database returns.
    ''' </summary>
    Public Function GetListFromDb( ByVal sqlCon As IDbConnection) As List(Of ClassTangCiSet)
        Try
             
            Dim sqlstr As String = "select * from TangCiSet"
            Dim lRet As List(Of ClassTangCiSet) = New List(Of ClassTangCiSet)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlstr, "GetListFromDb")
                While (r.Read())
                    Dim model As ClassTangCiSet = GetClassFromReader(r)
                    If (Not model Is Nothing) Then
                        lRet.Add(model)
                    End If
                End While
                Return lRet
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListFromDb")
        End Try
        Return Nothing
    End Function 
    ''' <summary>
    ''' Opens a connection and deletes the row of t through the connection overload.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassTangCiSet) As Integer Implements InterfaceSqlCommon(Of ClassTangCiSet).Delete
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ Delete")
        End Try
        Return -1
    End Function 
    ''' <summary>
    ''' Only t.tcSN is used. A t of Nothing throws on that access, which is logged, and -1 is
    ''' returned.
    ''' </summary>
    Public Function Delete( ByVal sqlCon As IDbConnection, ByVal t As ClassTangCiSet) As Integer Implements InterfaceSqlCommon(Of ClassTangCiSet).Delete
        Try
             
            Dim sqlstr As String = "delete  from TangCiSet where tcSN=" & t.tcSN
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_Delete ")
        End Try
        Return -1
    End Function 
    ''' <summary>
    ''' Delegates to DeleteBytcSN, so it gives the same result as Delete for a model whose tcSN
    ''' equals this argument.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal tcSN As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTangCiSet).DeleteByFlag
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBytcSN(sqlCon, tcSN)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_DeleteBytcSN ")
        End Try
        Return -1
    End Function 
    ''' <summary>
    ''' Same statement as Delete, but it takes the key directly, so no model object is needed.
    ''' </summary>
    Public Function DeleteBytcSN( ByVal sqlCon As IDbConnection, tcSN As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTangCiSet).DeleteByFlag
        Try
             
            Dim sqlstr As String = "delete  from TangCiSet where tcSN=" & tcSN
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ DeleteBytcSN")
        End Try
        Return -1
    End Function 
    ''' <summary>
    ''' Connection-string form of DeleteByVsnOrderSn.
    ''' </summary>
    Public Function DeleteByVsnOrderSn(ByVal dbStr As String, vsn As Integer, ordersn As Integer) As Integer  
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByVsnOrderSn(sqlCon, vsn, ordersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_DeleteByVsnOrderSn ")
        End Try
        Return -1
    End Function 
    ''' <summary>
    ''' Removes every row that matches both keys, which may be more than one. For example, vsn 5 and
    ''' ordersn 12 give "delete  from TangCiSet where orderSn=12 and vsn=5".
    ''' </summary>
    Public Function DeleteByVsnOrderSn( ByVal sqlCon As IDbConnection, vsn As Integer, ordersn As Integer) As Integer
        Try
             
            Dim sqlstr As String = "delete  from TangCiSet where orderSn=" & ordersn & " and vsn=" & vsn
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ DeleteByVsnOrderSn")
        End Try
        Return -1
    End Function 
    ''' <summary>
    ''' Opens a connection and returns the first TangCiSet row for the vsn and orderSn pair.
    ''' </summary>
    Public Function GetClassByVsnOrderSn(ByVal dbStr As String, vsn As Integer, ordersn As Integer) As ClassTangCiSet
    
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                 Return GetClassByVsnOrderSn(sqlCon, vsn, ordersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_GetClassByVsnOrderSn ")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The While loop works like an If here: the first successful Read returns that row mapped, and
    ''' an empty result falls through to Nothing.
    ''' </summary>
    Public Function GetClassByVsnOrderSn( ByVal sqlCon As IDbConnection, vsn As Integer, ordersn As Integer) As ClassTangCiSet
        Try
             
            Dim sqlstr As String = "select *  from TangCiSet where orderSn=" & ordersn & " and vsn=" & vsn
            Using r As IDataReader = SqlGetReader(sqlCon, sqlstr, "GetClassByVsnOrderSn")

                ' With no ORDER BY, if several rows share the pair, which one comes back is left
                ' to the database.
                While (r.Read())
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetClassByVsnOrderSn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and returns all rows for one vsn.
    ''' </summary>
    Public Function GetListByVsn(ByVal dbStr As String, vsn As Integer) As List(Of ClassTangCiSet)
    
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByVsn(sqlCon, vsn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_GetClassByVsnOrderSn ")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns an empty list when the vsn has no rows, and Nothing only after an exception.
    ''' </summary>
    Public Function GetListByVsn( ByVal sqlCon As IDbConnection, vsn As Integer) As List(Of ClassTangCiSet) 
        Try
             
            Dim sqlstr As String = "select *  from TangCiSet where  vsn=" & vsn
            Using r As IDataReader = SqlGetReader(sqlCon, sqlstr, "GetListByVsn")
                Dim lret As List(Of ClassTangCiSet) = New List(Of ClassTangCiSet)
                While (r.Read())
                    Dim classmodel As ClassTangCiSet = GetClassFromReader(r)
                    If (Not classmodel Is Nothing) Then
                        lret.Add(classmodel)
                    End If
                End While
                Return lret
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListByVsn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and returns all rows for one orderSn.
    ''' </summary>
    Public Function GetListByOrderSn(ByVal dbStr As String, ordersn As Integer) As List(Of ClassTangCiSet)

        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByOrderSn(sqlCon, ordersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_GetListByOrderSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same loop as GetListByVsn, filtered on orderSn instead.
    ''' </summary>
    Public Function GetListByOrderSn(ByVal sqlCon As IDbConnection, ordersn As Integer) As List(Of ClassTangCiSet)
        Try
            Dim sqlstr As String = "select *  from TangCiSet where orderSn=" & ordersn
            Using r As IDataReader = SqlGetReader(sqlCon, sqlstr, "GetListByOrderSn")
                Dim lret As List(Of ClassTangCiSet) = New List(Of ClassTangCiSet)
                While (r.Read())
                    Dim classmodel As ClassTangCiSet = GetClassFromReader(r)
                    If (Not classmodel Is Nothing) Then
                        lret.Add(classmodel)
                    End If
                End While
                Return lret
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListByOrderSn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Delegates to GetClassBytcSN, so the lookup is by tcSN.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, tcSN As Integer) As ClassTangCiSet Implements InterfaceSqlCommon(Of ClassTangCiSet).GetClassByFlag
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBytcSN(sqlCon, tcSN)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetClassBytcSN")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the single row with this tcSN, or Nothing when none exists or mapping fails.
    ''' </summary>
    Public Function GetClassBytcSN( ByVal sqlCon As IDbConnection, tcSN As Integer) As ClassTangCiSet Implements InterfaceSqlCommon(Of ClassTangCiSet).GetClassByFlag
        Try
             
            Dim sqlstr As String = "select * from TangCiSet where tcSN=" & tcSN
            Using r As IDataReader = SqlGetReader(sqlCon, sqlstr, "GetClassBytcSN")

                While (r.Read())
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_GetClassBytcSN ")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Despite its name, the lookup uses orderSn and vsn, not tcSN.
    ''' </summary>
    Public Function GetClassBytcSNVsn(ByVal dbStr As String, orderSn As Integer, vsn As Integer) As ClassTangCiSet
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBytcSNVsn(sqlCon, orderSn, vsn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetClassBytcSNVsn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the same query as GetClassByVsnOrderSn, but the parameters come in the other order
    ''' (orderSn first), so callers must not swap the two integers.
    ''' </summary>
    Public Function GetClassBytcSNVsn( ByVal sqlCon As IDbConnection, orderSn As Integer, vsn As Integer) As ClassTangCiSet
        Try
             
            Dim sqlstr As String = "select * from TangCiSet where orderSn=" & orderSn & " and vsn=" & vsn
            Using r As IDataReader = SqlGetReader(sqlCon, sqlstr, "GetClassBytcSNVsn")

                While (r.Read())
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClassBytcSNVsn ")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and looks up a row by orderName.
    ''' </summary>
    Public Function GetClassByorderNameNotUse(ByVal dbStr As String, orderName As String) As ClassTangCiSet Implements InterfaceSqlCommon(Of ClassTangCiSet).GetClassByFlag
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByorderNameNotUse(sqlCon, orderName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetClassByorderNameNotUse")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByorderNameNotUse(ByVal sqlCon As IDbConnection, orderName As String) As ClassTangCiSet Implements InterfaceSqlCommon(Of ClassTangCiSet).GetClassByFlag
        Try
             
            ' The name is trimmed and its quotes are doubled before it goes into the literal. For
            ' example, " ab'c " becomes orderName='ab''c'.
            Dim sqlstr As String = "select * from TangCiSet where orderName='" & Replace(Trim(orderName), "'", "''") & "'"
            Using r As IDataReader = SqlGetReader(sqlCon, sqlstr, "GetClassByorderNameNotUse")

                While (r.Read())
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetClassByorderNameNotUse")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and returns the newest row by createDate.
    ''' </summary>
    Public Function GetLast(ByVal dbStr As String) As ClassTangCiSet
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetLast(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetLast")
        End Try
        Return Nothing
    End Function
    Public Function GetLast( ByVal sqlCon As IDbConnection) As ClassTangCiSet
        Try
             
            ' Insert and Update both stamp createDate with Now, so this returns the row written
            ' most recently by either one. UpdateTangCiState does not change createDate, so it
            ' does not affect the result.
            Dim sqlstr As String = "select top 1 * from tangciset order by createdate desc"
            Using r As IDataReader = SqlGetReader(sqlCon, sqlstr, "GetLast")

                While (r.Read())
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetLast")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads columns by name and converts them implicitly; tcName is trimmed, tcState is cast to
    ''' EnumTransState, and isAlwaysEnable to Boolean. A missing column or a DBNull that cannot be
    ''' converted throws, which is logged, and Nothing is returned, so the list methods skip that
    ''' row.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassTangCiSet Implements InterfaceSqlCommon(Of ClassTangCiSet).GetClassFromReader
        Try
            Dim model As New ClassTangCiSet With {
            .tcSN = r("tcSN"),
            .vsn = r("vsn"),
            .centersn = r("centersn"),
            .createDate = r("createDate"),
            .orderSn = r("orderSn"),
            .tcName = Trim(r("tcName")),
            .tcState = CType(r("tcState"), EnumTransState),
            .isAlwaysEnable = CType(r("isAlwaysEnable"), Boolean)}
            Return model
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same mapping as GetClassFromReader plus oprState cast to EnumDatabaseOprState. A reader
    ''' without an oprState column makes it throw and return Nothing, so it fits only the
    ''' staging-table reads.
    ''' </summary>
    Public Function GetClassFromReaderTmp(ByVal r As IDataReader) As ClassTangCiSet
        Try
            Dim model As New ClassTangCiSet With {
                .oprState = CType(r("oprState"), EnumDatabaseOprState),
                .tcSN = r("tcSN"),
            .vsn = r("vsn"),
            .centersn = r("centersn"),
            .createDate = r("createDate"),
            .orderSn = r("orderSn"),
            .tcName = Trim(r("tcName")),
           .tcState = CType(r("tcState"), EnumTransState),
            .isAlwaysEnable = CType(r("isAlwaysEnable"), Boolean)}
            Return model
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetClassFromReaderTmp")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Delegates to GetListInCurrentCentersn, so the filter is on each row's own centersn column.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, centersn As Integer) As List(Of ClassTangCiSet) Implements InterfaceSqlCommon(Of ClassTangCiSet).GetListByFlag
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListInCurrentCentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListInCurrentCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns rows whose stored centersn equals the argument, and an empty list when none match.
    ''' </summary>
    Public Function GetListInCurrentCentersn( ByVal sqlCon As IDbConnection, centersn As Integer) As List(Of ClassTangCiSet) Implements InterfaceSqlCommon(Of ClassTangCiSet).GetListByFlag
        Try
             
            Dim sqlstr As String = "select * from TangCiSet where centersn=" & centersn
            Dim lRet As List(Of ClassTangCiSet) = New List(Of ClassTangCiSet)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlstr, "GetListInCurrentCentersn")
                While (r.Read())
                    Dim model As ClassTangCiSet = GetClassFromReader(r)
                    If (Not model Is Nothing) Then
                        lRet.Add(model)
                    End If
                End While
                Return lRet
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListInCurrentCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection and returns rows tied to a center through _Grouping.
    ''' </summary>
    Public Function GetListRelatedByCentersn(ByVal dbStr As String, centersn As Integer) As List(Of ClassTangCiSet) 
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListRelatedByCentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListRelatedByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Unlike GetListInCurrentCentersn, this selects rows by _Grouping.CenterSN through the row's
    ''' vsn, not by the row's own centersn. For example, centersn 7 gives "... where
    ''' _Grouping.CenterSN=7". A vsn listed more than once under that CenterSN returns its row once
    ''' per match, so the list can hold repeats.
    ''' </summary>
    Public Function GetListRelatedByCentersn( ByVal sqlCon As IDbConnection, centersn As Integer) As List(Of ClassTangCiSet)
        Try
             
            Dim sqlstr As String = "SELECT TangCiSet.* FROM  TangCiSet INNER JOIN  _Grouping ON TangCiSet.vsn = _Grouping.VehicleSN " & "where _Grouping.CenterSN=" & centersn
            Dim lRet As List(Of ClassTangCiSet) = New List(Of ClassTangCiSet)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlstr, "GetListRelatedByCentersn")
                While (r.Read())
                    Dim model As ClassTangCiSet = GetClassFromReader(r)
                    If (Not model Is Nothing) Then
                        lRet.Add(model)
                    End If
                End While
                Return lRet
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListRelatedByCentersn")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(ByVal dbStr As String, flag As String) As List(Of ClassTangCiSet) Implements InterfaceSqlCommon(Of ClassTangCiSet).GetListByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListByFlagNotUse")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, flag As String) As List(Of ClassTangCiSet) Implements InterfaceSqlCommon(Of ClassTangCiSet).GetListByFlag
        Try
             
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ GetListByFlagNotUse")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection and inserts t through the connection overload.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTangCiSet) As Integer Implements InterfaceSqlCommon(Of ClassTangCiSet).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassTangCiSet) As Integer Implements InterfaceSqlCommon(Of ClassTangCiSet).Insert
        Try
            ' The model's createDate is not used; the timestamp comes from the local clock of the
            ' machine running this code. tcState is written as its CByte value, so an enum value
            ' outside 0 to 255 throws, is logged, and gives -1. isAlwaysEnable goes in as quoted
            ' "True" or "False", which the database has to convert to the column type.
            Dim model As ClassTangCiSet = t
            ' tcSN is not in the column list, so the database has to supply it, and the new tcSN
            ' is not passed back. Now is written as yyyy-MM-dd HH:mm:ss text.
            Dim sqlstr As String = "INSERT INTO TangCiSet " &
            "    (vsn, orderSn, createDate, centersn, tcState, isAlwaysEnable, tcName) " &
            " VALUES " &
            "    (" & model.vsn & "," & model.orderSn & ",'" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'," & model.centersn & ", " & CByte(model.tcState) & ", '" & model.isAlwaysEnable & "','" & Replace(Trim(model.tcName), "'", "''") & "')"
            ' Returns whatever SqlExecuteNonQuery reports for the insert.
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection and updates the row of t through the connection overload.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassTangCiSet) As Integer Implements InterfaceSqlCommon(Of ClassTangCiSet).Update
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Update( ByVal sqlCon As IDbConnection, ByVal t As ClassTangCiSet) As Integer Implements InterfaceSqlCommon(Of ClassTangCiSet).Update
        Try
             
            Dim model As ClassTangCiSet = t
            ' Overwrites every column except tcSN with the model's values, and createDate is reset
            ' to Now, so an updated row then becomes the one GetLast returns. If no row has
            ' model.tcSN, nothing changes.
            Dim sqlstr As String = "UPDATE    " &
            " TangCiSet " &
            " SET vsn =" & model.vsn & ", orderSn =" & model.orderSn & ", createDate ='" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "', centersn =" & model.centersn & ", " &
            "tcState=" & CByte(model.tcState) & ", " &
            "isAlwaysEnable='" & model.isAlwaysEnable & "'," &
            "tcName='" & Replace(Trim(model.tcName), "'", "''") & "' " &
            " where tcSN=" & model.tcSN
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection and changes only the state of one row.
    ''' </summary>
    Public Function UpdateTangCiState(ByVal dbStr As String, ByVal tcState As EnumTransState, tcSn As Integer) As Integer
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateTangCiState(sqlCon, tcState, tcSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ UpdateTangCiState")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Changes only tcState, writing its byte value, for the row with tcSn. createDate and the
    ''' other columns are left as they are, unlike Update.
    ''' </summary>
    Public Function UpdateTangCiState( ByVal sqlCon As IDbConnection, ByVal tcState As EnumTransState, tcSn As Integer) As Integer
        Try
              
            Dim sqlstr As String = "UPDATE    " &
            " TangCiSet " &
            " SET  tcState=" & CByte(tcState) &
            " where tcSN=" & tcSn
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTangCiSetManager_ UpdateTangCiState")
        End Try
        Return -1
    End Function

End Class
