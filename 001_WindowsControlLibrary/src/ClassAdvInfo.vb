' Maps rows of the advInfo table to ClassAdvInfo objects and back, building SQL text with
' String.Format and running it through SqlExecuteNonQuery or SqlGetReader. Each operation has two
' overloads: the one taking a connection string opens its own connection in a Using block and
' delegates to the one taking an open IDbConnection, which builds and runs the statement. Every
' method catches exceptions, logs them through ClassMyLog and returns -1 or Nothing instead of
' throwing, so callers must check for those values. GetClassFromReader turns the reader's current
' row into an object for both query methods.
Imports CommonDll
Imports NetLibrary

Partial Public Class ClassAdvInfoManager
    Implements InterfaceSqlCommon(Of ClassAdvInfo)

#Region "OK"
    ''' <summary>
    ''' Reads four columns by name from the current row, with implicit conversion from Object. A
    ''' missing column or a value that won't convert to the property type throws, and the exception
    ''' is logged and Nothing is returned.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassAdvInfo Implements InterfaceSqlCommon(Of ClassAdvInfo).GetClassFromReader
        Try
            Dim t As New ClassAdvInfo
            t.advMessage = r("advMessage")
            t.advName = r("advName")
            t.advNum = r("advNum")
            t.advTime = r("advTime")
            GetClassFromReader = t
            Exit Function
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAdvInfoManager_ GetClassFromReader")
        End Try
        GetClassFromReader = Nothing
    End Function
#End Region


#Region "通用接口"

#Region "ShouldBeOverrideByDerivedClass"
    Public Function Insert(sqlCon As IDbConnection, t As ClassAdvInfo) As Integer Implements InterfaceSqlCommon(Of ClassAdvInfo).Insert
        Try
            With t
                ' Name and message are trimmed and single quotes are doubled so they stay inside
                ' the quoted literal, e.g. O'Brien becomes 'O''Brien'. advNum is not in the column
                ' list, so t.advNum is ignored, and the stored time is Now formatted by the
                ' current culture rather than t.advTime.
                Dim strSql As String = _
String.Format("INSERT INTO advInfo 
  (advName, advMessage, advTime)
 VALUES   ('{0}','{1}','{2}')", Replace(Trim(.advName), "'", "''"), Replace(Trim(.advMessage), "'", "''"), Now)
                ' Passes back whatever SqlExecuteNonQuery returns; only the catch path produces
                ' -1.
                Return SqlExecuteNonQuery(sqlCon, strSql)
            End With
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAdvInfoManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Insert(dbStr As String, t As ClassAdvInfo) As Integer Implements InterfaceSqlCommon(Of ClassAdvInfo).Insert
        Try
            ' Using disposes the connection whether the inner call returns or throws. The inner
            ' overload catches its own errors, so this catch mainly sees failures from
            ' GetIDbConntion or Open.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAdvInfoManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Update(sqlCon As IDbConnection, t As ClassAdvInfo) As Integer Implements InterfaceSqlCommon(Of ClassAdvInfo).Update
        Try
            With t
                ' Overwrites advTime with Now as Insert does. The row is found by advNum written
                ' as a quoted literal, so an advNum of 0 on an unsaved object updates no matching
                ' row.
                Dim strSql As String = _
String.Format("UPDATE  advInfo 
 SET         advName ='{0}', advMessage ='{1}', advTime ='{2}' where advNum='{3}'", Replace(Trim(.advName), "'", "''"), Replace(Trim(.advMessage), "'", "''"), Now, .advNum)
                Return SqlExecuteNonQuery(sqlCon, strSql)
            End With
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAdvInfoManager_ Update")
        End Try
        Return -1
    End Function


    Public Function Update(dbStr As String, t As ClassAdvInfo) As Integer Implements InterfaceSqlCommon(Of ClassAdvInfo).Update
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAdvInfoManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassAdvInfo) As Integer Implements InterfaceSqlCommon(Of ClassAdvInfo).Delete
        Try
            ' advNum is an Int32 formatted unquoted, so no escaping is needed here.
            Dim strSql As String = String.Format("delete from advInfo where advNum={0}", t.advNum)
            Return SqlExecuteNonQuery(sqlCon, strSql)
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAdvInfoManager_ Delete")
        End Try
        Return -1
    End Function


    Public Function Delete(dbStr As String, t As ClassAdvInfo) As Integer Implements InterfaceSqlCommon(Of ClassAdvInfo).Delete
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAdvInfoManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Both DeleteByFlag overloads return -1 without touching the database, the same value the
    ''' other methods use for failure.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassAdvInfo).DeleteByFlag
        Return -1
    End Function
    Public Function DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassAdvInfo).DeleteByFlag
        Return -1
    End Function
#End Region


#Region "OtherFunction"
    Public Function GetListByAdvName(dbStr As String, advName As String) As System.Collections.Generic.List(Of ClassAdvInfo) Implements InterfaceSqlCommon(Of ClassAdvInfo).GetListByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByAdvName(sqlCon, advName)
            End Using
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAdvInfoManager_ GetListByAdvName")
        End Try
        Return Nothing
    End Function

    Public Function GetListByAdvName(sqlCon As IDbConnection, advName As String) As System.Collections.Generic.List(Of ClassAdvInfo) Implements InterfaceSqlCommon(Of ClassAdvInfo).GetListByFlag
        Try
            ' Builds a substring match: advName "sale" becomes like '%sale%'. Quotes are doubled,
            ' but % and _ inside advName still act as wildcards, and an empty advName matches
            ' every row.
            Dim strSql As String = String.Format("select * from advInfo where advName like '%{0}%'", Replace(advName, "'", "''"))
            Using reader As IDataReader = SqlGetReader(sqlCon, strSql, "classAdvInfoManager_ GetListByAdvName")
                Dim aList As New List(Of ClassAdvInfo)()
                While reader.Read()
                    ' Rows that fail mapping come back as Nothing and are skipped, so the list can
                    ' be shorter than the row count. No matches gives an empty list, while an
                    ' error gives Nothing.
                    Dim t As ClassAdvInfo = GetClassFromReader(reader)
                    If t IsNot Nothing Then
                        aList.Add(t)
                    End If
                End While
                Return aList
            End Using
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAdvInfoManager_ GetListByAdvName")
        End Try
        Return Nothing
    End Function

#End Region


#Region "OtherFunction"
    Public Function GetClassByAdvNum(dbStr As String, advNum As Integer) As ClassAdvInfo Implements InterfaceSqlCommon(Of ClassAdvInfo).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByAdvNum(sqlCon, advNum)
            End Using
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAdvInfoManager_ GetClassByAdvNum")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByAdvNum(sqlCon As IDbConnection, advNum As Integer) As ClassAdvInfo Implements InterfaceSqlCommon(Of ClassAdvInfo).GetClassByFlag
        Try
            Dim strSql As String = String.Format("select * from advInfo where advNum={0}", advNum)
            Using reader As IDataReader = SqlGetReader(sqlCon, strSql, "classAdvInfoManager_ GetClassByAdvNum")
                ' Returns on the first row, so the loop never reaches a second one. With no
                ' matching row, control falls through to Nothing, the same result as an error.
                While reader.Read()
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAdvInfoManager_ GetClassByAdvNum")
        End Try
        Return Nothing
    End Function
#End Region
#End Region
End Class

''' <summary>
''' Plain data holder filled by GetClassFromReader; advNum is the key used by Update, Delete and
''' GetClassByAdvNum.
''' </summary>
Public Class ClassAdvInfo
    Public Property advNum As Int32
    Public Property advTime As DateTime
    Public Property advMessage As String
    Public Property advName As String
End Class
