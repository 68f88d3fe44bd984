Imports NetLibrary
''' <summary>
''' The InterfaceSqlCommon member ClassToolsBoxManager names in its Implements line and does not hold, and the
''' box-number lookup its private GetListByFlag hands on to.
''' </summary>
Partial Public Class ClassToolsBoxManager
    Public Function ISqlCommon_GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassToolsBox) Implements InterfaceSqlCommon(Of ClassToolsBox).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByBoxId(sqlCon, flag)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsBoxManager_ GetListByFlag")
        End Try
        Return Nothing
    End Function
    ''' <summary>toolsBox rows of one box number (the list InterfaceSqlCommon's GetListByFlag hands on to).</summary>
    Private Function GetListByBoxId(sqlCon As IDbConnection, boxId As Integer) As List(Of ClassToolsBox)
        Try
            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.CommandText = "SELECT * FROM toolsBox WHERE boxId=@boxId"
                Dim p As IDbDataParameter = cmd.CreateParameter()
                p.ParameterName = "@boxId"
                p.Value = boxId
                cmd.Parameters.Add(p)
                Dim result As New List(Of ClassToolsBox)
                Using r As IDataReader = cmd.ExecuteReader()
                    While r.Read()
                        Dim box As ClassToolsBox = GetClassFromReader(r)
                        If box IsNot Nothing Then
                            result.Add(box)
                        End If
                    End While
                End Using
                Return result
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsBoxManager_ GetListByBoxId")
        End Try
        Return Nothing
    End Function
End Class
