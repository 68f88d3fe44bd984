''' <summary>
''' Maps ClassProgramModel objects to the programModel table and reads staged rows from
''' programModelTmp. Most operations come in two overloads: one takes a connection string, opens its
''' own connection in a Using block and delegates to the other. The second overload takes an already
''' open IDbConnection and does the work. Rows become objects through GetClassFromReader, and SQL
''' text is built with String.Format, with text values passed through EscapeSql. Failures are logged
''' through ClassMyLog and turned into a sentinel result (Nothing, 0 or -1) rather than an
''' exception, so callers must check the return value.
''' </summary>
Public Class ClassProgramModelManager
    Implements InterfaceSqlCommon(Of ClassProgramModel)

    ''' <summary>
    ''' Doubles every single quote so the value stays inside its quoted literal; for example ab'c
    ''' becomes ab''c. Nothing is passed through unchanged, and String.Format then renders it as
    ''' empty text.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Exit Function inside Using disposes the connection before returning the inner result. The
    ''' inner overload catches its own errors, so this Catch mainly covers creating or opening the
    ''' connection; either way, failure yields Nothing.
    ''' </summary>
    Public Function GetListFromTmp(ByVal dbStr As String) As System.Collections.Generic.List(Of ClassProgramModel)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                GetListFromTmp = Me.GetListFromTmp(sqlCon)
                Exit Function
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ GetListFromTmp")
        End Try
        GetListFromTmp = Nothing
    End Function
    ''' <summary>
    ''' Reads every row of programModelTmp. A row that fails to map comes back as Nothing and is
    ''' skipped instead of aborting the list. An empty table gives an empty list, while Nothing
    ''' means the query itself failed.
    ''' </summary>
    Public Function GetListFromTmp(ByVal sqlCon As IDbConnection) As System.Collections.Generic.List(Of ClassProgramModel)
        Try
            Dim sqlStr As String
            sqlStr = String.Format("select * from programModelTmp")
            Dim m As ClassProgramModel
            Dim l As List(Of ClassProgramModel)
            l = New List(Of ClassProgramModel)
            Using reader As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassProgramModelManager_ GetListFromTmp")
                While reader.Read
                    m = Me.GetClassFromReaderTmp(reader)
                    If m IsNot Nothing Then
                        l.Add(m)
                    End If
                End While
            End Using
            Return l
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ GetListFromTmp")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' -1 signals failure so callers can tell it apart from the provider's normal result.
    ''' </summary>
    Public Function TruncateTmp(ByVal dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                TruncateTmp = Me.TruncateTmp(sqlCon)
                Exit Function
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ TruncateTmp")
        End Try
        TruncateTmp = -1
    End Function
    Public Function TruncateTmp(ByVal sqlCon As IDbConnection) As Integer
        Try
            Dim sqlStr As String
            ' Empties the staging table. Callers that read it with GetListFromTmp must do so
            ' before this runs.
            sqlStr = String.Format("truncate table programModelTmp")
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ TruncateTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Reuses the programModel column mapping, then adds oprState, a column only the temporary
    ''' table has. If the base mapping returns Nothing, the assignment below throws, the Catch logs
    ''' it, and the row becomes Nothing, which GetListFromTmp skips.
    ''' </summary>
    Public Function GetClassFromReaderTmp(ByVal r As System.Data.IDataReader) As ClassProgramModel
        Try
            Dim mm As ClassProgramModel
            mm = Me.GetClassFromReader(r)
            mm.oprState = r.Item("oprState")
            Return mm
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds one object from the current reader row without advancing the reader. Any single
    ''' conversion failure discards the whole row and returns Nothing. CType of a DBNull to String
    ''' throws, so a NULL in memo, msgName or another text column drops the row.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As System.Data.IDataReader) As ClassProgramModel Implements InterfaceSqlCommon(Of ClassProgramModel).GetClassFromReader
        Try
            Dim m As ClassProgramModel
            m = New ClassProgramModel
            m.beginDate = CType(r.Item("beginDate"), String)
            ' The time columns go through ToString, so DBNull becomes "" instead of throwing, and
            ' a non-text column type still yields text.
            m.beginTime = CType(r.Item("beginTime").ToString, String)

            m.centersn = CInt(r.Item("centersn"))
            m.createDate = CDate(r.Item("createDate"))
            m.displayContent = CType(r.Item("displayContent"), String)
            ' The stored number is cast to the enum with no range check, so a number with no named
            ' member is kept as-is.
            m.displayType = CType(r.Item("displayType"), EnumProgramDisplayType)
            m.endDate = CType(r.Item("endDate"), String)
            m.endTime = CType(r.Item("endTime").ToString, String)

            m.memo = CType(r.Item("memo"), String)
            m.msgName = CType(r.Item("msgName"), String)
            m.msgType = CType(r.Item("msgType"), EnumProgramMsgType)
            m.Priority = CType(r.Item("Priority"), EnumProgramPriority)
            m.sn = CInt(r.Item("sn"))
            m.stayTime = CInt(r.Item("stayTime"))

            Return m
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Enum fields are copied into Integer locals so that {8}, {10} and {11} format as numbers;
    ''' formatting the enum directly would produce member names. sn is not in the column list, so
    ''' t.sn is neither sent nor updated.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassProgramModel) As Integer Implements InterfaceSqlCommon(Of ClassProgramModel).Insert
        Try
            Dim sqlStr As String
            Dim m As ClassProgramModel
            Dim displayType As Integer
            Dim msgType As Integer
            Dim Priority As Integer
            m = t
            displayType = m.displayType
            msgType = m.msgType
            Priority = m.Priority
            ' Numbers are unquoted, and text is trimmed, escaped and quoted. createDate goes
            ' through Trim, which turns the Date into culture-formatted text without escaping.
            sqlStr = String.Format("INSERT INTO programModel " & _
                            " (centersn, createDate, beginDate, endDate, beginTime, endTime, displayContent, stayTime, displayType, msgName, " & _
                            "  msgType, Priority, memo" & _
                            ") " & _
                            " VALUES " & _
                            "  ({0},'{1}','{2}','{3}','{4}','{5}','{6}',{7},{8},'{9}',{10},{11},'{12}')", _
                            m.centersn, Trim(m.createDate), EscapeSql(Trim(m.beginDate)), EscapeSql(Trim(m.endDate)), EscapeSql(Trim(m.beginTime)), EscapeSql(Trim(m.endTime)), EscapeSql(Trim(m.displayContent)), m.stayTime, displayType, EscapeSql(Trim(m.msgName)), msgType, Priority, EscapeSql(Trim(m.memo)))
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ Insert")
        End Try
        ' 0 on failure is the same value as "no rows affected", so callers cannot tell the two
        ' apart.
        Return 0
    End Function

    ''' <summary>
    ''' Opens its own connection, delegates to the connection overload and disposes the connection
    ''' on return. Connection errors are logged and give 0.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassProgramModel) As Integer Implements InterfaceSqlCommon(Of ClassProgramModel).Insert
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Insert = Me.Insert(sqlCon, t)
                Exit Function
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ Insert")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Rewrites every column of the row whose sn matches. A new instance still has sn -1, which
    ''' normally matches no row and returns 0.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassProgramModel) As Integer Implements InterfaceSqlCommon(Of ClassProgramModel).Update
        Try
            Dim sqlStr As String
            Dim m As ClassProgramModel
            Dim displayType As Integer
            Dim msgType As Integer
            Dim Priority As Integer
            m = t
            displayType = m.displayType
            msgType = m.msgType
            Priority = m.Priority
            ' createDate is set from Now, not from m.createDate, so every update restamps the edit
            ' date and discards any value the caller set.
            sqlStr = String.Format("UPDATE  programModel" & vbCrLf & _
                                    "SET  centersn ={0}, " & _
                                    "createDate ='{1}', beginDate ='{2}', endDate ='{3}', beginTime ='{4}', " & vbCrLf & _
                                    "endTime ='{5}', displayContent ='{6}', stayTime ={7}, displayType ={8}," & _
                                    "msgName ='{9}'," & vbCrLf & _
                                    "msgType ={10}, Priority ={11}, memo ='{12}' where sn={13}", _
                                    m.centersn, Now, EscapeSql(Trim(m.beginDate)), EscapeSql(Trim(m.endDate)), EscapeSql(Trim(m.beginTime)), EscapeSql(Trim(m.endTime)), EscapeSql(Trim(m.displayContent)), m.stayTime, displayType, EscapeSql(Trim(m.msgName)), msgType, Priority, EscapeSql(Trim(m.memo)), m.sn)
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ Update")
        End Try
        Return 0
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassProgramModel) As Integer Implements InterfaceSqlCommon(Of ClassProgramModel).Update
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Update = Me.Update(sqlCon, t)
                Exit Function
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ Update")
        End Try
        Return 0
    End Function


    ''' <summary>
    ''' Only t.sn is used; the other fields of the object are ignored.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassProgramModel) As Integer Implements InterfaceSqlCommon(Of ClassProgramModel).Delete
        Try
            Dim sqlStr As String
            sqlStr = String.Format("DELETE FROM programModel where sn={0}", t.sn)
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ Delete")
        End Try
        Return 0
    End Function


    Public Function Delete(ByVal dbStr As String, ByVal t As ClassProgramModel) As Integer Implements InterfaceSqlCommon(Of ClassProgramModel).Delete
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Delete = Me.Delete(sqlCon, t)
                Exit Function
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ Delete")
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Public interface entry that maps the generic flag to sn and deletes by it on a freshly
    ''' opened connection.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassProgramModel).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                DeleteByFlag = Me.DeleteBySn(sqlCon, sn)
                Exit Function
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ DeleteBySn")
        End Try
        Return 0
    End Function

    Public Function DeleteBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer
        Try
            Dim sqlStr As String
            sqlStr = String.Format("DELETE FROM programModel where sn={0}", sn)
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ DeleteBySn")
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Private interface implementation, reachable only through InterfaceSqlCommon; it shares the
    ''' delete logic with DeleteBySn.
    ''' </summary>
    Private Function DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassProgramModel).DeleteByFlag
        Return Me.DeleteBySn(sqlCon, sn)
    End Function
    ''' <summary>
    ''' Same open-delegate-dispose pattern as the other connection-string overloads; failure yields
    ''' Nothing.
    ''' </summary>
    Public Function GetListByTerminalID(ByVal dbStr As String, ByVal terminalID As String) As System.Collections.Generic.List(Of ClassProgramModel)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                GetListByTerminalID = Me.GetListByTerminalID(sqlCon, terminalID)
                Exit Function
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ GetListByTerminalID")
        End Try
        GetListByTerminalID = Nothing
    End Function

    ''' <summary>
    ''' Returns the programs linked to a terminal through programVehicle.programID =
    ''' programModel.sn. Because of the inner join, a program linked to the same terminal in several
    ''' rows appears once per link. The terminalID is escaped before use, and Nothing matches
    ''' terminalID=''.
    ''' </summary>
    Public Function GetListByTerminalID(ByVal sqlCon As IDbConnection, ByVal terminalID As String) As System.Collections.Generic.List(Of ClassProgramModel)
        Try
            Dim sqlStr As String
            sqlStr = String.Format("SELECT     programModel.*" & vbCrLf & _
                                    "FROM         programModel INNER JOIN" & vbCrLf & _
                                    "                      programVehicle ON programModel.sn = programVehicle.programID" & vbCrLf & _
                                    "where programVehicle.terminalID='{0}'", EscapeSql(terminalID))
            Dim m As ClassProgramModel
            Dim l As List(Of ClassProgramModel)
            l = New List(Of ClassProgramModel)
            Using reader As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassProgramModelManager_ GetListByTerminalID")
                While reader.Read
                    m = Me.GetClassFromReader(reader)
                    If m IsNot Nothing Then
                        l.Add(m)
                    End If
                End While
            End Using
            Return l
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ GetListByTerminalID")
        End Try
        Return Nothing
    End Function

    Public Function GetListByCenterSn(ByVal dbStr As String, ByVal centersn As Integer) As System.Collections.Generic.List(Of ClassProgramModel)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                GetListByCenterSn = Me.GetListByCenterSn(sqlCon, centersn)
                Exit Function
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ GetListByCenterSn")
        End Try
        GetListByCenterSn = Nothing
    End Function
    ''' <summary>
    ''' Interface mapping: the integer flag is treated as centersn.
    ''' </summary>
    Private Function GetListByFlag(dbStr As String, centersn As Integer) As List(Of ClassProgramModel) Implements InterfaceSqlCommon(Of ClassProgramModel).GetListByFlag
        Return Me.GetListByCenterSn(dbStr, centersn)
    End Function
    Public Function GetListByCenterSn(ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As System.Collections.Generic.List(Of ClassProgramModel)
        Try
            Dim sqlStr As String
            ' centersn is an Integer, so it is formatted as a number and needs no escaping.
            sqlStr = String.Format("select * from programModel where centersn={0}", centersn)
            Dim m As ClassProgramModel
            Dim l As List(Of ClassProgramModel)
            l = New List(Of ClassProgramModel)
            Using reader As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassProgramModelManager_ GetListByCenterSn")
                While reader.Read
                    m = Me.GetClassFromReader(reader)
                    If m IsNot Nothing Then
                        l.Add(m)
                    End If
                End While
            End Using
            Return l
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ GetListByCenterSn")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassProgramModel) Implements InterfaceSqlCommon(Of ClassProgramModel).GetListByFlag
        Return Me.GetListByCenterSn(sqlCon, centersn)
    End Function
    ''' <summary>
    ''' The string-flag overloads run no query and always return Nothing, which callers cannot
    ''' distinguish from a failure.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, flag As String) As List(Of ClassProgramModel) Implements InterfaceSqlCommon(Of ClassProgramModel).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassProgramModel) Implements InterfaceSqlCommon(Of ClassProgramModel).GetListByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(dbStr As String, flag As String) As ClassProgramModel Implements InterfaceSqlCommon(Of ClassProgramModel).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassProgramModel Implements InterfaceSqlCommon(Of ClassProgramModel).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the single matching object, or Nothing when no row matches or on any error.
    ''' </summary>
    Public Function GetClassBySn(ByVal dbStr As String, ByVal sn As Integer) As ClassProgramModel
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                GetClassBySn = Me.GetClassBySn(sqlCon, sn)
                Exit Function
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ GetClassBySn")
        End Try
        GetClassBySn = Nothing
    End Function

    ''' <summary>
    ''' Interface mapping: the integer flag is treated as sn.
    ''' </summary>
    Private Function GetClassByFlag(dbStr As String, sn As Integer) As ClassProgramModel Implements InterfaceSqlCommon(Of ClassProgramModel).GetClassByFlag
        Return Me.GetClassBySn(dbStr, sn)
    End Function
    ''' <summary>
    ''' Reads only the first row. The Return inside the loop makes While act as If, and returning
    ''' from within Using still disposes the reader. With no rows, control falls through to Nothing,
    ''' and a row that fails to map also gives Nothing.
    ''' </summary>
    Public Function GetClassBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassProgramModel
        Try
            Dim sqlStr As String
            sqlStr = String.Format("select * from programModel where sn={0}", sn)
            Dim m As ClassProgramModel
            Using reader As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassProgramModelManager_ GetClassBySn")
                While reader.Read
                    m = Me.GetClassFromReader(reader)
                    Return m
                End While
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProgramModelManager_ GetClassBySn")
        End Try
        GetClassBySn = Nothing
    End Function
    ''' <summary>
    ''' Private interface implementation that looks up by sn on an already open connection.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As IDbConnection, sn As Integer) As ClassProgramModel Implements InterfaceSqlCommon(Of ClassProgramModel).GetClassByFlag
        Return Me.GetClassBySn(sqlCon, sn)
    End Function

End Class
