' Reads and writes oil-sensor rows (ClassComOil) in the ComOil table and the ComOilTmp table.
' Every operation comes in two overloads. The string overload opens a connection from
' GetIDbConntion inside a Using block and delegates to the overload that takes an open
' IDbConnection, which does the SQL work. Failures are logged through WriteException, never
' rethrown, and come back as -1 for commands and Nothing for queries. GetComOilFromReader is the
' single row-to-object mapping that both queries share.
Imports System.Data.SqlClient
Imports NetLibrary
Imports System.Data
Imports CommonDll
Imports CommonDll.ClassMyLog

Public Class ClassComOilManager

    ''' <summary>
    ''' 插入Sensor
    ''' </summary>
    ''' <param name="dbStr">插入Sensor</param>
    ''' <returns>插入Sensor</returns>
    Function InsertComOil(ByVal dbStr As String, ByVal cco As ClassComOil) As Integer
        Try
            ' The connection is opened here and disposed when the Using block ends, including on
            ' the early Return. The delegate overload expects a connection that is already open.
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Return InsertComOil(conn, cco)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "InsertComOil")
        End Try
        Return (-1)
    End Function
    ''' <summary>
    ''' 插入Sensor
    ''' </summary>
    ''' <param name="sqlCon">插入Sensor</param>
    ''' <returns>插入Sensor</returns>
    Function InsertComOil(ByVal sqlCon As System.Data.IDbConnection, ByVal cco As ClassComOil) As Integer
        Try

            Dim scc As ClassComOil = cco
            ' Values are concatenated into the SQL text. The booleans are written as quoted CStr
            ' text, such as 'True', while the numeric fields are unquoted. Any caller that adds
            ' columns must follow the same quoting.
            Dim sqlTxt As String = "INSERT INTO ComOil (vsn, comType, fullOil, oilBoxHeight, oilSensorLen, isRoll,isenable) VALUES (" & CStr(scc.Vsn) & "," & CStr(scc.ComType) & "," & CStr(scc.fullOil) & "," & CStr(scc.oilBoxHeight) & "," & CStr(scc.oilSensorLen) & ",'" & CStr(scc.isRoll) & "','" & CStr(scc.isEnable) & "')"

            ' Returns whatever SqlExecuteNonQuery returns, or -1 if building or running the
            ' command threw.
            Return SqlExecuteNonQuery(sqlCon, sqlTxt)

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "InsertComOil")
        End Try
        Return (-1)
    End Function

    ''' <summary>
    ''' 更新Sensor
    ''' </summary>
    ''' <param name="dbStr">更新Sensor</param>
    ''' <returns>更新Sensor</returns>
    Function UpdateComOilByVsn(ByVal dbStr As String, ByVal cco As ClassComOil) As Integer
        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Return UpdateComOilByVsn(conn, cco)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "UpdateComOilByVsn")
        End Try
        Return (-1)

    End Function
    ''' <summary>
    ''' 更新Sensor
    ''' </summary>
    ''' <param name="sqlCon">更新Sensor</param>
    ''' <returns>更新Sensor</returns>
    Function UpdateComOilByVsn(ByVal sqlCon As System.Data.IDbConnection, ByVal cco As ClassComOil) As Integer
        Try
            Dim scc As ClassComOil = cco
            ' Updates every column except vsn for rows whose vsn matches scc.Vsn. The booleans use
            ' the same quoted text form as the insert.
            Dim sqlTxt As String = "UPDATE ComOil SET  comType =" & CStr(scc.ComType) & ", fullOil =" & CStr(scc.fullOil) & ", oilBoxHeight =" & CStr(scc.oilBoxHeight) & ", oilSensorLen =" & CStr(scc.oilSensorLen) & ", isRoll='" & CStr(scc.isRoll) & "' ,isenable='" & CStr(scc.isEnable) & "' WHERE  vsn = " & CStr(scc.Vsn)

            Return SqlExecuteNonQuery(sqlCon, sqlTxt)

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "UpdateComOilByVsn")
        End Try
        Return (-1)

    End Function


    ''' <summary>
    ''' 删除Sensor
    ''' </summary>
    ''' <param name="dbStr">删除Sensor</param>
    ''' <returns>删除Sensor</returns>
    Function DeleteComOilTmp(ByVal dbStr As String) As Integer
        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Return DeleteComOilTmp(conn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "DeleteComOilTmp")
        End Try
        Return (-1)

    End Function
    ''' <summary>
    ''' 删除Sensor
    ''' </summary>
    ''' <param name="sqlCon">删除Sensor</param>
    ''' <returns>删除Sensor</returns>
    Function DeleteComOilTmp(ByVal sqlCon As System.Data.IDbConnection) As Integer
        Try
            ' Empties the whole ComOilTmp table with no filter. It is not limited to one vsn.
            Dim sqlTxt As String = "truncate table  ComOilTmp"

            Return SqlExecuteNonQuery(sqlCon, sqlTxt)

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "DeleteComOilTmp")
        End Try
        Return (-1)

    End Function


    ''' <summary>
    ''' 获取Sensor
    ''' </summary>
    ''' <param name="dbStr">获取Sensor</param>
    ''' <returns>获取Sensor</returns>
    Function GetComOilTmpList(ByVal dbStr As String) As List(Of ClassComOil)
        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Return GetComOilTmpList(conn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetComOilTmpList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取Sensor
    ''' </summary>
    ''' <param name="sqlCon">获取Sensor</param>
    ''' <returns>获取Sensor</returns>
    Function GetComOilTmpList(ByVal sqlCon As System.Data.IDbConnection) As List(Of ClassComOil)

        Try
            Dim sqlTxt As String = "SELECT * FROM   ComOilTmp"

            ' A Nothing reader leaves the Try through Exit Try and reaches the final Return
            ' Nothing. Callers can therefore tell a failure (Nothing) apart from an empty table
            ' (an empty list).
            Using sqlReader As IDataReader = SqlGetReader(sqlCon, sqlTxt, "GetComOilTmpListByVsn")
                If sqlReader Is Nothing Then
                    Exit Try
                End If

                Dim cmd As ClassComOil
                Dim ret As New List(Of ClassComOil)

                While sqlReader.Read

                    cmd = GetComOilFromReader(sqlReader)
                    ' Rows that GetComOilFromReader cannot map come back as Nothing and are
                    ' skipped, so the list can be shorter than the table.
                    If Not cmd Is Nothing Then
                        ' ComOilTmp rows carry an extra oprState column, read as a byte into
                        ' DbOprState. If this conversion throws, the outer Catch discards the
                        ' whole list and returns Nothing.
                        cmd.DbOprState = CType(CByte(sqlReader.Item("oprState")), EnumDatabaseOprState)
                        ret.Add(cmd)
                    End If

                End While
                Return ret
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetComOilTmpList")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 获取Sensor
    ''' </summary>
    ''' <param name="dbStr">获取Sensor</param>
    ''' <returns>获取Sensor</returns>
    Function GetComOilListByVsn(ByVal dbStr As String, ByVal vsn As Integer) As ClassComOil
        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Return GetComOilListByVsn(conn, vsn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetComOilList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取Sensor
    ''' </summary>
    ''' <param name="sqlCon">获取Sensor</param>
    ''' <returns>获取Sensor</returns>
    Function GetComOilListByVsn(ByVal sqlCon As System.Data.IDbConnection, ByVal vsn As Integer) As ClassComOil

        Try

            ' Reads from ComOil, not ComOilTmp, so DbOprState stays at its default on the result.
            Dim sqlTxt As String = "SELECT     vsn, comType, fullOil, oilBoxHeight, oilSensorLen, isRoll,isEnable FROM   ComOil where vsn = " & CStr(vsn)

            Using sqlReader As IDataReader = SqlGetReader(sqlCon, sqlTxt, "GetComOilListByVsn")
                If sqlReader Is Nothing Then
                    Exit Try
                End If


                ' Returns the first row that maps successfully, and returning inside the Using
                ' disposes the reader. Nothing means no matching vsn, no mappable row, or an
                ' error.
                While sqlReader.Read
                    Dim ver As ClassComOil = GetComOilFromReader(sqlReader)
                    If Not ver Is Nothing Then
                        Return ver
                    End If

                End While
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetComOilList")
        End Try
        Return Nothing
    End Function

    Function GetComOilFromReader(ByVal r As IDataReader) As ClassComOil
        Try
            ' Reads columns by name, so the query must include all seven columns. A missing column
            ' or a DBNull value makes a conversion throw, which is logged, and the method returns
            ' Nothing.
            Return New ClassComOil With {.isEnable = CBool(r.Item("isEnable")), .isRoll = CBool(r.Item("isRoll")), .fullOil = CInt(r.Item("fullOil")), .oilBoxHeight = CSng(r.Item("oilBoxHeight")), .oilSensorLen = CSng(r.Item("oilSensorLen")), .ComType = CInt(r.Item("comType")), .Vsn = CInt(r.Item("vsn"))}
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetComOilFromReader")
        End Try
        Return Nothing
    End Function


End Class
