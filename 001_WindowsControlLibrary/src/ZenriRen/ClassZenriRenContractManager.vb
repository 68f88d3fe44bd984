Imports NetLibrary
Imports CommonDll

Namespace ZenriRen
''' <summary>
''' Reads the contracts of the table ZenriRenContract on any IDbConnection that ModuleSql serves.
''' </summary>
Public Class ClassZenriRenContractManager
    ''' <summary>
    ''' The contracts whose receiver (project name) equals Rcv_Name. The connection must be open.
    ''' No contract, or an error (logged), gives Nothing.
    ''' </summary>
    Public Function GetClassListByRcv_Name(sqlCon As IDbConnection, Rcv_Name As String) As List(Of ClassZenriRenContract)
        Try
            Dim returnList As New List(Of ClassZenriRenContract)
            Using cmd As IDbCommand = sqlCon.CreateCommand
                ' Rcv_Name is passed as the @rcv_name parameter rather than written into the
                ' command text.
                cmd.CommandText = ModuleSql.FormatCmdStr("select * from ZenriRenContract where Rcv_Name=@rcv_name")
                ModuleSql.AddIdbSQLParameter("@rcv_name", Rcv_Name, cmd)
                Using r As IDataReader = cmd.ExecuteReader
                    While r.Read
                        ' An exception on any row discards the rows already read, and the catch
                        ' makes the call return Nothing.
                        returnList.Add(GetClassFromReader(r))
                    End While
                End Using
            End Using
            ' No matching row also ends in Nothing, so the return value alone does not tell an
            ' empty result from a failure.
            If returnList.Count > 0 Then Return returnList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassZenriRenContractManager_GetClassListByRcv_Name")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the reader's current row. String columns go through isStrDbNullReturnEmpty, and the
    ''' rest are converted straight from the column value.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassZenriRenContract
        Dim c As New ClassZenriRenContract
        With c
            .contractSn = isStrDbNullReturnEmpty(r, "contractSn")
            .project_no = isStrDbNullReturnEmpty(r, "project_no")
            .Rcv_Name = isStrDbNullReturnEmpty(r, "Rcv_Name")
            .blade_model = isStrDbNullReturnEmpty(r, "blade_model")
            .machine_model = isStrDbNullReturnEmpty(r, "machine_model")
            ' A DBNull in a numeric or date column fails the conversion and throws to the caller.
            .quantity = r.Item("quantity")
            .lastYearArriveQty = r.Item("lastYearArriveQty")
            .currentYearPlanQty = r.Item("currentYearPlanQty")
            .createDate = r.Item("createDate")
        End With
        Return c
    End Function
End Class
End Namespace
