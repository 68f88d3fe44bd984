''' <summary>公众号（表 weiXin 的一行）：菜单表 weiXinMenu 以 weiXinSn 指向它</summary>
Public Class ClassWeiXin
    Public Property sn As Integer
    Public Property appID As String = ""
End Class

''' <summary>按 appID 读公众号</summary>
Public Class ClassWeiXinManager
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal appID As String) As ClassWeiXin
        Try
            ' Each call opens and disposes its own connection from dbStr; the Using blocks close
            ' it even on the early Return.
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Using cmd As IDbCommand = sqlCon.CreateCommand()
                    cmd.CommandText = "SELECT sn, appID FROM weiXin WHERE appID=@appID"
                    Dim p As IDbDataParameter = cmd.CreateParameter()
                    p.ParameterName = "@appID"
                    p.Value = appID
                    cmd.Parameters.Add(p)
                    Using r As IDataReader = cmd.ExecuteReader()
                        ' Only the first matching row is read; a DBNull sn or appID throws in CInt
                        ' or CStr and ends in the Catch.
                        If r.Read() Then
                            Return New ClassWeiXin With {.sn = CInt(r("sn")), .appID = CStr(r("appID"))}
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinManager_ GetClassByFlag")
        End Try
        ' Nothing covers both an appID with no row and a logged failure.
        Return Nothing
    End Function
End Class
