' Stores and reads document review records in the ReceiptOrdersRecord table through the
' InterfaceSqlCommon contract. Only lookup by document number and insertion do real work. Each has
' an overload that opens a connection from a string and passes it to the overload taking an open
' IDbConnection, which builds the SQL. The string-keyed GetListByFlag members forward to the
' document-number lookup. Apart from GetClassFromReader, the other members return Nothing or 0,
' and failures are logged and reported as Nothing or -1.
Imports CommonDll
Imports NetLibrary

Public Class ClassReceiptOrdersRecordManager
    Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord)

    ''' <summary>
    ''' No value is assigned, so the caller receives 0, the Integer default; the Update and
    ''' DeleteByFlag members behave the same way.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassReceiptOrdersRecord) As Integer Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord).Delete
        ' 没有删除的操作
    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassReceiptOrdersRecord) As Integer Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord).Delete
        ' 没有删除的操作
    End Function

    Public Function DeleteByFlag(dbStr As String, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord).DeleteByFlag
        ' 不需要按flag直接删除
    End Function

    Public Function DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord).DeleteByFlag
        ' 不需要按flag直接删除
    End Function

    Public Function GetClassByFlag(dbStr As String, flag As Integer) As ClassReceiptOrdersRecord Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord).GetClassByFlag
        ' 不存在这种操作
        Return Nothing
    End Function

    Public Function GetClassByFlag(dbStr As String, flag As String) As ClassReceiptOrdersRecord Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord).GetClassByFlag
        ' 不存在这种操作
        Return Nothing
    End Function

    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassReceiptOrdersRecord Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord).GetClassByFlag
        ' 不存在这种操作
        Return Nothing
    End Function

    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassReceiptOrdersRecord Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord).GetClassByFlag
        ' 不存在这种操作
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the current row by column name and trims the text columns. A value that cannot be
    ''' converted throws, is logged, and yields Nothing so the caller can skip the row.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassReceiptOrdersRecord Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord).GetClassFromReader
        Try
            Dim t = New ClassReceiptOrdersRecord With {
                .docNumber = Trim(r("docNumber")),
                .reviewDate = r("reviewDate"),
                .reviewMan = Trim(r("reviewMan")),
                .reviewStatus = r("reviewStatus"),
                .reviewSuggestion = Trim(r("reviewSuggestion"))
            }
            Return t
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersRecord_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing for any integer flag.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassReceiptOrdersRecord) Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection, which Using closes once the list is returned. Nothing means
    ''' failure, while an empty list means no matching rows.
    ''' </summary>
    Public Function GetListByDocNumber(dbStr As String, DocNumber As String) As List(Of ClassReceiptOrdersRecord)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByDocNumber(sqlCon, DocNumber)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersRecord_ GetListByDocNumber")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' This member is Private, yet it can still be reached through the interface, which routes a
    ''' string flag to the document-number lookup.
    ''' </summary>
    Private Function GetListByFlag(dbStr As String, DocNumber As String) As List(Of ClassReceiptOrdersRecord) Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord).GetListByFlag
        Return GetListByDocNumber(dbStr, DocNumber)
    End Function
    ''' <summary>
    ''' The connection must already be open.
    ''' </summary>
    Public Function GetListByDocNumber(sqlCon As IDbConnection, DocNumber As String) As List(Of ClassReceiptOrdersRecord)
        Try
            ' Doubling single quotes keeps a quote inside the literal: a number of A'1 is sent as
            ' 'A''1'. Leading and trailing spaces are trimmed first.
            Dim strsql As String = "SELECT * FROM ReceiptOrdersRecord where docNumber='" & Trim(DocNumber).Replace("'", "''") & "'"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strsql, "ClassReceiptOrdersRecord_ GetListByDocNumber")
                Dim arrR As New List(Of ClassReceiptOrdersRecord)
                While r.Read
                    Dim mReceiptOrdersRecord = GetClassFromReader(r)
                    ' Rows that GetClassFromReader could not map come back as Nothing and are
                    ' skipped, so one bad row does not empty the result.
                    If mReceiptOrdersRecord Is Nothing = False Then
                        arrR.Add(mReceiptOrdersRecord)
                    End If
                End While
                Return arrR
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersRecord_ GetListByDocNumber")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag(sqlCon As IDbConnection, DocNumber As String) As List(Of ClassReceiptOrdersRecord) Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord).GetListByFlag
        Return GetListByDocNumber(sqlCon, DocNumber)
    End Function

    Public Function GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassReceiptOrdersRecord) Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord).GetListByFlag
        ' 不存在这种操作
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for this single insert and disposes of it afterwards; -1 reports a
    ''' failure logged here or below.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassReceiptOrdersRecord) As Integer Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord).Insert
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, " ClassReceiptOrdersRecord_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The connection must already be open. The result of SqlExecuteNonQuery is passed through, and
    ''' -1 means an exception was logged.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassReceiptOrdersRecord) As Integer Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord).Insert
        Try
            With t
                ' Converting the status to Byte lets it go into the statement as a bare number; a
                ' value above 255 would raise an overflow and end in -1.
                Dim Estatus As Byte = .reviewStatus
                ' reviewDate is written from Now, formatted by the current culture, and not from
                ' t.reviewDate. Text fields are trimmed and have their quotes doubled, as in the
                ' lookup.
                Dim Strsql As String = String.Format("INSERT INTO ReceiptOrdersRecord(docNumber, reviewMan, reviewDate, reviewSuggestion, reviewStatus) VALUES('{0}','{1}','{2}','{3}',{4})", Trim(.docNumber).Replace("'", "''"), Trim(.reviewMan).Replace("'", "''"), Now, Trim(.reviewSuggestion).Replace("'", "''"), Estatus)
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, Strsql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, " ClassReceiptOrdersRecord_ Insert")
        End Try
        Return -1
    End Function

    Public Function Update(dbStr As String, t As ClassReceiptOrdersRecord) As Integer Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord).Update
        ' 没有更新的操作
    End Function

    Public Function Update(sqlCon As IDbConnection, t As ClassReceiptOrdersRecord) As Integer Implements InterfaceSqlCommon(Of ClassReceiptOrdersRecord).Update
        ' 没有更新的操作
    End Function
End Class

''' <summary>
''' Row shape for ReceiptOrdersRecord. The defaults give empty strings, the construction time as
''' reviewDate and 未审核 as the status.
''' </summary>
Public Class ClassReceiptOrdersRecord
    Public Property docNumbers As String = ""
    Public Property docNumber As String = "" ' 审核单号
    Public Property reviewMan As String = ""
    Public Property reviewDate As DateTime = Now
    Public Property reviewSuggestion As String = ""
    Public Property reviewStatus As EnumReviewStatus = EnumReviewStatus.未审核
End Class
