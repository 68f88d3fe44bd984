' Maps rows of the SQL Server tables ly_ObjLib and ly_typeCodes to plain data classes and back.
' Each manager class builds INSERT, UPDATE and DELETE text from an entity's properties and hands
' it to SqlExecuteNonQuery. For reads, it opens a connection per call and passes the reader to a
' list builder, which calls a per-row mapper. The managers keep no state between calls. The entity
' classes also write themselves as one comma-separated line with ToString and restore from such a
' line with FromStr, sharing the quoting and splitting helpers on ClassObjLib. Failures are logged
' through My.Application.Log and returned as -1 or Nothing instead of being thrown.
Imports System.Data
Imports System.Data.SqlClient
Namespace landaVel
Public Class ClassObjLibManager

#Region "对象库分类"


    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' SQL literal, so O'Brien is
    ''' written as O''Brien.
    ''' </summary>
    Private Shared Function QuoteSql(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Only ctc.Sn is read. The result is whatever SqlExecuteNonQuery returns, or -1 after a logged
    ''' exception.
    ''' </summary>
    Public Function Ly_DeleteTypeCodeBySn(ByVal dbStr As String, ByVal ctc As ClassObjLib) As Integer
        Try
            With ctc
                Dim sqlstr As String = "delete from  ly_ObjLib" & " WHERE sn = " & .Sn
                Return SqlExecuteNonQuery(dbStr, sqlstr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Ly_DeleteTypeCodeBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Writes every column except sn and createDate for the row chosen by Sn. Numeric properties
    ''' are concatenated bare, and text properties are wrapped in quotes after QuoteSql.
    ''' </summary>
    Public Function Ly_ModifyTypeCodeBySn(ByVal dbStr As String, ByVal ctc As ClassObjLib) As Integer
        Try
            With ctc
                'update table-name set field1=new-value1, field2=new-value2 [where Clause]
                Dim sqlstr As String = "UPDATE ly_ObjLib SET " & " objCode ='" & QuoteSql(.ObjCode) & "', objName ='" & QuoteSql(.ObjName) & "', objLatinName ='" & QuoteSql(.ObjLatinName) & "', upLevelId =" & .UpLevelId & ", localLevel =" & .LocalLevel & ", memo ='" & QuoteSql(.Memo) & "', types =" & .Types & " WHERE sn = " & .Sn
                Return SqlExecuteNonQuery(dbStr, sqlstr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Ly_ModifyTypeCodeBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The sn and createDate columns are not supplied here, although GetClassObjLibFromReader reads
    ''' both back. Returns SqlExecuteNonQuery's result, or -1 on a logged exception.
    ''' </summary>
    Public Function Ly_AddObjLib(ByVal dbStr As String, ByVal ctc As ClassObjLib) As Integer
        Try
            With ctc
                Dim sqlstr As String = "INSERT INTO ly_ObjLib (objCode, objName, objLatinName, upLevelId, localLevel,  memo, types) VALUES ('" & QuoteSql(.ObjCode) & "','" & QuoteSql(.ObjName) & "','" & QuoteSql(.ObjLatinName) & "'," & .UpLevelId & "," & .LocalLevel & ",'" & QuoteSql(.Memo) & "'," & .Types & ")"
                Return SqlExecuteNonQuery(dbStr, sqlstr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Ly_AddObjLib")
        End Try
        Return -1
    End Function

    Public Function Ly_GetAllSubCodesByTypeSn(ByVal dbStr As String, ByVal subTypeSn As Integer) As List(Of ClassObjLib)
        Try
            Using cn As New SqlConnection(dbStr)
                cn.Open()
                Using cmd As New SqlCommand("Ly_GetAllSubObjLibByTypeSn", cn)
                    With cmd
                        .CommandType = CommandType.StoredProcedure
                        .Parameters.AddWithValue("@sn", subTypeSn)

                        Using dr = .ExecuteReader
                            Return GetListClassObjLibFromReader(dr)
                        End Using
                    End With
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Ly_GetAllSubCodesByTypeSn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Selects rows whose types column equals typeCode. The integer is concatenated straight into
    ''' the WHERE clause.
    ''' </summary>
    Public Function GetAllTypesByTypeCode(ByVal dbStr As String, ByVal typeCode As Integer) As List(Of ClassObjLib)
        Try
            Using cn As New SqlConnection(dbStr)
                cn.Open()
                Dim sqlstr As String = "select * from ly_ObjLib where types=" & typeCode
                Using cmd As New SqlCommand(sqlstr, cn)
                    Using dr = cmd.ExecuteReader
                        Return GetListClassObjLibFromReader(dr)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllTypesByTypeCode")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Selects rows whose upLevelId equals the given value, returning an empty list when none match
    ''' and Nothing on failure.
    ''' </summary>
    Public Function GetAllTypesByUplevel(ByVal dbStr As String, ByVal uplevel As Integer) As List(Of ClassObjLib)
        Try
            Using cn As New SqlConnection(dbStr)
                cn.Open()
                Dim sqlstr As String = "select * from ly_ObjLib where upLevelId=" & uplevel
                Using cmd As New SqlCommand(sqlstr, cn)
                    Using dr = cmd.ExecuteReader
                        Return GetListClassObjLibFromReader(dr)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllTypesByUplevel")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads every remaining row of r. Rows the mapper cannot convert come back as Nothing and are
    ''' skipped instead of ending the loop, so the list can be shorter than the row count.
    ''' </summary>
    Public Function GetListClassObjLibFromReader(ByVal r As SqlDataReader) As List(Of ClassObjLib)
        Dim rs As New List(Of ClassObjLib)
        While r.Read
            Dim fn = GetClassObjLibFromReader(r)
            If fn IsNot Nothing Then
                rs.Add(fn)
            End If
        End While
        Return rs
    End Function

    ''' <summary>
    ''' Columns are looked up by name. A DBNull or a wrong type in any column makes a conversion
    ''' throw, which is logged and returns Nothing, so the whole row is dropped.
    ''' </summary>
    Public Function GetClassObjLibFromReader(ByVal r As SqlDataReader) As ClassObjLib
        Try
            Dim rs As New ClassObjLib
            With rs
                .CreateDate = r.Item("CreateDate")
                ' Only Memo has surrounding spaces trimmed; the other text columns are copied as
                ' stored.
                .Memo = Trim(CStr(r.Item("Memo")))
                .Sn = r.Item("Sn")
                .LocalLevel = r.Item("LocalLevel")
                .ObjCode = r.Item("ObjCode")
                .ObjLatinName = r.Item("ObjLatinName")
                .ObjName = r.Item("ObjName")
                .Types = r.Item("Types")
                .UpLevelId = r.Item("UpLevelId")
            End With
            Return rs
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassObjLibFromReader")
        End Try
        Return Nothing
    End Function

#End Region


End Class
''' <summary>
''' Holds one ly_ObjLib row and can also be saved as, or loaded from, a single comma-separated line.
''' </summary>
Public Class ClassObjLib
    Public Property Sn As Integer
    Public Property CreateDate As DateTime
    Public Property Memo As String
    Public Property UpLevelId As Integer
    Public Property Types As Integer
    Public Property ObjName As String
    Public Property ObjCode As String
    Public Property ObjLatinName As String
    Public Property LocalLevel As Integer

    ''' <summary>
    ''' Wraps the value in double quotes, doubling any inner quote, when it contains a comma or
    ''' starts with a quote. A value starting with a quote is wrapped too, because SplitFields would
    ''' otherwise treat that quote as opening a quoted field. For example, a,"b becomes "a,""b".
    ''' Nothing and plain text are returned unchanged.
    ''' </summary>
    Friend Shared Function QuoteField(ByVal value As String) As String
        If value IsNot Nothing AndAlso (value.Contains(",") OrElse value.StartsWith("""", StringComparison.Ordinal)) Then
            Return """" & value.Replace("""", """""") & """"
        End If
        Return value
    End Function

    ''' <summary>
    ''' Reverses QuoteField. A quote at the very start of a field enters quoted mode, a doubled
    ''' quote inside yields one quote, a single quote leaves the mode, and only commas outside
    ''' quotes end a field. For example, "a,""b",c splits into a,"b and c. A Nothing argument throws
    ''' when str.Length is read.
    ''' </summary>
    Friend Shared Function SplitFields(ByVal str As String) As String()
        Dim parts As New List(Of String)
        Dim sb As New System.Text.StringBuilder
        Dim quoted As Boolean = False
        Dim i As Integer = 0
        While i < str.Length
            Dim c As Char = str(i)
            If quoted Then
                If c = """"c Then
                    ' Looks one character ahead, then skips it with i += 1 so the pair is copied
                    ' as a single quote.
                    If i + 1 < str.Length AndAlso str(i + 1) = """"c Then
                        sb.Append(c) : i += 1
                    Else
                        quoted = False
                    End If
                Else
                    sb.Append(c)
                End If
            ElseIf c = ","c Then
                ' Resetting the length clears the builder for the next field without allocating a
                ' new one.
                parts.Add(sb.ToString) : sb.Length = 0
            ElseIf c = """"c AndAlso sb.Length = 0 Then
                quoted = True
            Else
                sb.Append(c)
            End If
            i += 1
        End While
        ' The last field has no trailing comma, so it is added after the loop. This means n
        ' separators give n+1 fields, and an empty string gives one empty field.
        parts.Add(sb.ToString)
        Return parts.ToArray
    End Function

    ''' <summary>
    ''' Writes nine fields in the fixed order CreateDate, Memo, Sn, Types, ObjName, LocalLevel,
    ''' ObjCode, ObjLatinName, UpLevelId, which FromStr reads back by position. Both methods must
    ''' change together. Only text fields pass through QuoteField, and numbers are converted to
    ''' strings implicitly.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            ' An upper bound of 16 gives 17 slots: nine values with eight commas between them.
            Dim str(16) As String
            str(0) = .CreateDate.ToString
            str(1) = ","
            str(2) = QuoteField(.Memo)
            str(3) = ","
            str(4) = .Sn
            str(5) = ","
            str(6) = .Types
            str(7) = ","
            str(8) = QuoteField(.ObjName)
            str(9) = ","
            str(10) = .LocalLevel
            str(11) = ","
            str(12) = QuoteField(.ObjCode)
            str(13) = ","
            str(14) = QuoteField(.ObjLatinName)
            str(15) = ","
            str(16) = .UpLevelId
            Return String.Concat(str)
        End With
    End Function

    ''' <summary>
    ''' Returns False when SplitFields yields fewer than nine fields, or when any conversion fails,
    ''' for example a non-numeric Sn. In that case the properties assigned before the failure keep
    ''' their new values. Fields beyond the ninth are ignored.
    ''' </summary>
    Public Function FromStr(ByVal str As String) As Boolean
        Try
            With Me
                Dim r() As String = SplitFields(str)
                If r.Length < 9 Then
                    Return False
                End If
                Dim i As Integer = 0
                ' Each string is converted implicitly to the property's type, so CreateDate is
                ' parsed with the current culture, the same culture ToString used to write it.
                .CreateDate = r(i) : i += 1
                .Memo = r(i) : i += 1
                .Sn = r(i) : i += 1
                .Types = r(i) : i += 1
                .ObjName = r(i) : i += 1
                .LocalLevel = r(i) : i += 1
                .ObjCode = r(i) : i += 1
                .ObjLatinName = r(i) : i += 1
                .UpLevelId = r(i) : i += 1
            End With
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class

''' <summary>
''' Does the same job as ClassObjLibManager for the ly_typeCodes table, using the same
''' statement-building and reader-mapping pattern.
''' </summary>
Public Class ClassTypeCodeManager

#Region "类型代码定义"


    Private Shared Function QuoteSql(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Public Function Ly_DeleteTypeCodeBySn(ByVal dbStr As String, ByVal ctc As ClassTypeCode) As Integer
        Try
            With ctc
                Dim sqlstr As String = "delete from  ly_typeCodes" & " WHERE sn = " & .Sn
                Return SqlExecuteNonQuery(dbStr, sqlstr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Ly_DeleteTypeCodeBySn")
        End Try
        Return -1
    End Function
    Public Function Ly_ModifyTypeCodeBySn(ByVal dbStr As String, ByVal ctc As ClassTypeCode) As Integer
        Try
            With ctc
                'update table-name set field1=new-value1, field2=new-value2 [where Clause]
                Dim sqlstr As String = "UPDATE ly_typeCodes " & " SET " & " typeName = '" & QuoteSql(.TypeName) & "', typeCode = " & .TypeCode & ", upLevel = " & .UpLevel & ", memo = '" & QuoteSql(.Memo) & "' WHERE sn = " & .Sn
                Return SqlExecuteNonQuery(dbStr, sqlstr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Ly_ModifyTypeCodeBySn")
        End Try
        Return -1
    End Function
    Public Function Ly_AddTypeCode(ByVal dbStr As String, ByVal ctc As ClassTypeCode) As Integer
        Try
            With ctc
                ' Supplies four columns and leaves sn and createDate out of the INSERT. Returns -1
                ' after a logged exception.
                Dim sqlstr As String = "INSERT INTO ly_typeCodes (typeName, typeCode, upLevel, memo) VALUES ('" & QuoteSql(.TypeName) & "'," & .TypeCode & "," & .UpLevel & ",'" & QuoteSql(.Memo) & "')"
                Return SqlExecuteNonQuery(dbStr, sqlstr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Ly_AddTypeCode")
        End Try
        Return -1
    End Function

    Public Function Ly_GetAllSubCodesByTypeSn(ByVal dbStr As String, ByVal subTypeSn As Integer) As List(Of ClassTypeCode)
        Try
            Using cn As New SqlConnection(dbStr)
                cn.Open()
                Using cmd As New SqlCommand("Ly_GetAllSubCodesByTypeSn", cn)
                    With cmd
                        .CommandType = CommandType.StoredProcedure
                        .Parameters.AddWithValue("@sn", subTypeSn)

                        Using dr = .ExecuteReader
                            Return GetListClassTypeCodesFromReader(dr)
                        End Using
                    End With
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Ly_GetAllSubCodesByTypeSn")
        End Try
        Return Nothing
    End Function

    Public Function GetAllTypesByTypeCode(ByVal dbStr As String, ByVal typeCode As Integer) As List(Of ClassTypeCode)
        Try
            Using cn As New SqlConnection(dbStr)
                cn.Open()
                ' Filters on the typecode column, with the integer concatenated into the query
                ' text.
                Dim sqlstr As String = "select * from ly_typeCodes where typecode=" & typeCode
                Using cmd As New SqlCommand(sqlstr, cn)
                    Using dr = cmd.ExecuteReader
                        Return GetListClassTypeCodesFromReader(dr)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllTypesByTypeCode")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Selects rows whose upLevel equals the given value, giving an empty list when none match.
    ''' </summary>
    Public Function GetAllTypesByUplevel(ByVal dbStr As String, ByVal uplevel As Integer) As List(Of ClassTypeCode)
        Try
            Using cn As New SqlConnection(dbStr)
                cn.Open()
                Dim sqlstr As String = "select * from ly_typeCodes where upLevel=" & uplevel
                Using cmd As New SqlCommand(sqlstr, cn)
                    Using dr = cmd.ExecuteReader
                        Return GetListClassTypeCodesFromReader(dr)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllTypesByUplevel")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Skips rows the mapper returns as Nothing, so one bad row does not stop the rest from
    ''' loading.
    ''' </summary>
    Public Function GetListClassTypeCodesFromReader(ByVal r As SqlDataReader) As List(Of ClassTypeCode)
        Dim rs As New List(Of ClassTypeCode)
        While r.Read
            Dim fn = GetClassTypeCodeFromReader(r)
            If fn IsNot Nothing Then
                rs.Add(fn)
            End If
        End While
        Return rs
    End Function

    ''' <summary>
    ''' Here both Memo and TypeName are trimmed. A null or mistyped column throws, is logged, and
    ''' drops the row by returning Nothing.
    ''' </summary>
    Public Function GetClassTypeCodeFromReader(ByVal r As SqlDataReader) As ClassTypeCode
        Try
            Dim rs As New ClassTypeCode
            With rs
                .CreateDate = r.Item("CreateDate")
                .Memo = Trim(CStr(r.Item("Memo")))
                .Sn = r.Item("Sn")
                .TypeCode = r.Item("TypeCode")
                .TypeName = Trim(CStr(r.Item("TypeName")))
                .UpLevel = r.Item("UpLevel")
            End With
            Return rs
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassTypeCodeFromReader")
        End Try
        Return Nothing
    End Function

#End Region


End Class
''' <summary>
''' Holds one ly_typeCodes row and can also be written to, or read from, a single comma-separated
''' line.
''' </summary>
Public Class ClassTypeCode
    Public Property Sn As Integer
    Public Property CreateDate As DateTime
    Public Property Memo As String
    Public Property UpLevel As Integer
    Public Property TypeCode As Integer
    Public Property TypeName As String
    ''' <summary>
    ''' Writes six fields in the order CreateDate, Memo, Sn, TypeCode, TypeName, UpLevel. It borrows
    ''' ClassObjLib.QuoteField so that FromStr can split the line with the matching SplitFields.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            ' Eleven slots hold six values with five commas between them.
            Dim str(10) As String
            str(0) = .CreateDate.ToString
            str(1) = ","
            str(2) = ClassObjLib.QuoteField(.Memo)
            str(3) = ","
            str(4) = .Sn
            str(5) = ","
            str(6) = .TypeCode
            str(7) = ","
            str(8) = ClassObjLib.QuoteField(.TypeName)
            str(9) = ","
            str(10) = .UpLevel
            Return String.Concat(str)
        End With
    End Function

    ''' <summary>
    ''' Needs at least six fields. A failed conversion returns False, leaving the properties
    ''' assigned before it already overwritten.
    ''' </summary>
    Public Function FromStr(ByVal str As String) As Boolean
        Try
            With Me
                Dim r() As String = ClassObjLib.SplitFields(str)
                If r.Length < 6 Then
                    Return False
                End If
                Dim i As Integer = 0
                .CreateDate = r(i) : i += 1
                .Memo = r(i) : i += 1
                .Sn = r(i) : i += 1
                .TypeCode = r(i) : i += 1
                .TypeName = r(i) : i += 1
                .UpLevel = r(i) : i += 1
            End With
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
End Namespace
