' Reads and writes rows of the wuLiuVendors table by building SQL text and passing it to
' SqlExecuteNonQuery or SqlGetReader, and holds the vendor record type along with its own
' comma-separated text form. Every operation comes in pairs: the overload taking dbStr opens a
' connection from GetIDbConntion, hands it to the overload taking an IDbConnection, and disposes
' it when the Using block ends. Failures are logged through WriteException and returned as -1 for
' writes or Nothing for reads, so callers test the result rather than catch. Rows become objects
' only through GetClassFromReader, which the single and list queries share.
Imports NetLibrary
Imports CommonDll
Imports CommonDll.ClassMyLog

Namespace WuLiu
    ''' <summary>
    ''' 供应商信息
    ''' </summary>
    Public Class ClassWuLiuVendorsManager
        Implements InterfaceSqlCommon(Of ClassWuLiuVendors)
        ''' <summary>
        ''' Doubles each single quote so the value stays inside one quoted SQL literal, e.g. it's
        ''' becomes it''s; Nothing becomes an empty string, so a missing field is written as ''.
        ''' </summary>
        Private Shared Function EscapeSqlText(value As String) As String
            If value Is Nothing Then Return ""
            Return value.Replace("'", "''")
        End Function
        ''' <summary>
        ''' The connection overload catches its own errors and returns -1, so this catch mainly sees
        ''' failures from creating or opening the connection; either way the caller gets -1.
        ''' </summary>
        Public Function Delete(dbStr As String, t As ClassWuLiuVendors) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuVendors).Delete
            Try
                Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                    sqlCon.Open()
                    Return Delete(sqlCon, t)
                End Using
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManagerDelete_sn")
            End Try
            Return -1
        End Function
        Public Function Delete(sqlCon As IDbConnection, t As ClassWuLiuVendors) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuVendors).Delete
            Try
                ' Only t.sn is used and the other fields of t are ignored; a t of Nothing throws
                ' here and yields -1.
                Dim strSql As String = "delete from wuLiuVendors where sn=" & t.sn
                Return SqlExecuteNonQuery(sqlCon, strSql)
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManagerDelete_sn")
            End Try
            Return -1
        End Function
        '删除
        Public Function DeleteByFlag(dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuVendors).DeleteByFlag
            Try
                Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                    sqlCon.Open()
                    Return DeleteByFlag(sqlCon, sn)
                End Using
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManagerDeleteByFlag_sn")
            End Try
            Return -1
        End Function
        ''' <summary>
        ''' Runs the same delete statement as Delete, keyed by the sn value alone, so a caller
        ''' holding only the number need not build a vendor object.
        ''' </summary>
        Public Function DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuVendors).DeleteByFlag
            Try
                Dim strSql As String = "delete from wuLiuVendors where sn=" & sn
                Return SqlExecuteNonQuery(sqlCon, strSql)
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManagerDeleteByFlag_sn")
            End Try
            Return -1
        End Function
        '获取单个对象
        Public Function GetClassByFlag(dbStr As String, sn As Integer) As ClassWuLiuVendors Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetClassByFlag
            Try
                Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                    sqlCon.Open()
                    Return GetClassByFlag(sqlCon, sn)
                End Using
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManager_GetClassByFlag2")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Nothing comes back both when no row matches and when opening or querying fails, so the
        ''' caller cannot tell the two cases apart.
        ''' </summary>
        Public Function GetClassByFlag(dbStr As String, vendorID As String) As ClassWuLiuVendors Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetClassByFlag
            Try
                Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                    sqlCon.Open()
                    Return GetClassByFlag(sqlCon, vendorID)
                End Using
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManager_GetClassByFlag22")
            End Try
            Return Nothing
        End Function
        '获取单个对象
        Public Function GetClassByFlag(sqlCon As IDbConnection, sn As Integer) As ClassWuLiuVendors Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetClassByFlag
            Try
                Dim sqlStr As String = "SELECT * FROM  wuLiuVendors where sn=" & sn & ""
                Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassWuLiuVendorsManager_GetClassByFlag2")
                    ' The loop returns on the first row read, so at most one vendor comes back
                    ' even if several rows share the sn; with no rows the loop is skipped and
                    ' Nothing is returned.
                    While r.Read
                        Return GetClassFromReader(r)
                    End While
                End Using
            Catch e As Exception
                WriteException(e, TraceEventType.Critical, "ClassWuLiuVendorsManager_GetClassByFlag2")
            End Try
            Return Nothing
        End Function
        Public Function GetClassByFlag(sqlCon As IDbConnection, vendorID As String) As ClassWuLiuVendors Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetClassByFlag
            Try
                ' Exact match on vendorID; if several rows share that vendorID, the first row the
                ' reader returns wins.
                Dim sqlStr As String = "SELECT * FROM  wuLiuVendors where vendorID='" & EscapeSqlText(vendorID) & "'"
                Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassWuLiuVendorsManager_GetClassByFlag")
                    While r.Read
                        Return GetClassFromReader(r)
                    End While
                End Using
            Catch e As Exception
                WriteException(e, TraceEventType.Critical, "ClassWuLiuVendorsManager_GetClassByFlag1")
            End Try
            Return Nothing
        End Function
        '返回符合条件的类
        Public Function GetClassFromReader(ByVal r As IDataReader) As ClassWuLiuVendors Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetClassFromReader
            Try
                Dim inst As New ClassWuLiuVendors
                inst.createDate = CDate(r("createDate"))
                inst.other = CStr(r("other"))
                inst.sn = CInt(r("sn"))
                inst.vendorId = CStr(r("vendorId"))
                inst.vendorTel = CStr(r("vendorTel"))
                inst.vendorName = CStr(r("vendorName"))

                Return inst
            Catch e As Exception
                WriteException(e, TraceEventType.Critical, "ClassWuLiuVendorsManager_GetClassFromReader")
            End Try
            Return Nothing
        End Function
        Public Function GetListByFlag(dbStr As String, vendorID As String) As List(Of ClassWuLiuVendors) Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetListByFlag
            Try
                Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                    sqlCon.Open()
                    Return GetListByFlag(sqlCon, vendorID)
                End Using
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManager_GetListByFlag1")
            End Try
            Return Nothing
        End Function
        Public Function GetListByFlag(sqlCon As IDbConnection, vendorID As String) As List(Of ClassWuLiuVendors) Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetListByFlag
            Try
                ' Substring match: "A1" matches both "A1" and "XA12", and an empty vendorID gives
                ' '%%', which matches every row whose vendorID is not NULL. Quotes are escaped,
                ' but % and _ pass through and act as LIKE wildcards.
                Dim sqlStr As String = "SELECT * FROM  wuLiuVendors where vendorID like '%" & EscapeSqlText(vendorID) & "%'"
                Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassWuLiuVendorsManager_GetListByFlag")
                    Dim ret As New List(Of ClassWuLiuVendors)
                    While r.Read
                        Dim d As ClassWuLiuVendors = GetClassFromReader(r)
                        ' Rows that fail to map come back as Nothing and are skipped, so the list
                        ' can be shorter than the rows read; an empty list means no match, while
                        ' Nothing means the query itself failed.
                        If d IsNot Nothing Then
                            ret.Add(d)
                        End If
                    End While
                    Return ret
                End Using
            Catch e As Exception
                WriteException(e, TraceEventType.Critical, "ClassWuLiuVendorsManager_GetListByFlag1")
            End Try
            Return Nothing
        End Function
        Public Function Insert(dbStr As String, t As ClassWuLiuVendors) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuVendors).Insert
            Try
                Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                    sqlCon.Open()
                    Return Insert(sqlCon, t)
                End Using
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManager_Insert")
            End Try
            Return -1
        End Function
        Public Function Insert(sqlCon As IDbConnection, t As ClassWuLiuVendors) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuVendors).Insert
            Try
                With t
                    ' sn and t.createDate are not written. createDate is stamped from Now,
                    ' converted to text as yyyy-MM-dd HH:mm:ss in the invariant culture. Text fields are
                    ' trimmed before escaping.
                    Dim sqlstr As String = "INSERT INTO wuLiuVendors  (vendorId, vendorName, vendorTel, other, createDate) " & _
                   " VALUES ('" & EscapeSqlText(Trim(.vendorId)) & "','" & EscapeSqlText(Trim(.vendorName)) & "','" & EscapeSqlText(Trim(.vendorTel)) & "','" & EscapeSqlText(Trim(.other)) & "','" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "')"
                    Return SqlExecuteNonQuery(sqlCon, sqlstr)
                End With
            Catch e As Exception
                WriteException(e, TraceEventType.Critical, "ClassWuLiuVendorsManager_Insert")
            End Try
            Return -1
        End Function
        Public Function Update(dbStr As String, t As ClassWuLiuVendors) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuVendors).Update
            Try
                Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                    sqlCon.Open()
                    Return Update(sqlCon, t)
                End Using
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManager_update")
            End Try
            Return -1
        End Function
        Public Function Update(sqlCon As IDbConnection, t As ClassWuLiuVendors) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuVendors).Update
            Try
                With t
                    ' Rewrites the four text columns of the row whose sn equals t.sn; createDate
                    ' keeps its stored value, and an sn with no row simply updates nothing.
                    Dim sqlstr As String = "UPDATE wuLiuVendors " _
                    & " SET  " _
                        & "     vendorId ='" & EscapeSqlText(Trim(.vendorId)) & "'," _
                         & " vendorName ='" & EscapeSqlText(Trim(.vendorName)) & "'," _
                        & " vendorTel ='" & EscapeSqlText(Trim(.vendorTel)) & "'," _
                        & " other ='" & EscapeSqlText(Trim(.other)) & "'" _
                    & " where sn=" & t.sn

                    Return SqlExecuteNonQuery(sqlCon, sqlstr)
                End With
            Catch e As Exception
                WriteException(e, TraceEventType.Critical, "ClassWuLiuVendorsManager_update")
            End Try
            Return -1
        End Function

        Public Function GetListByFlag1(ByVal dbStr As String, flag As Integer) As System.Collections.Generic.List(Of ClassWuLiuVendors) Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetListByFlag
            Return Nothing
        End Function

        Public Function GetListByFlag1(ByVal sqlCon As System.Data.IDbConnection, flag As Integer) As System.Collections.Generic.List(Of ClassWuLiuVendors) Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetListByFlag
            Return Nothing
        End Function
    End Class
    ''' <summary>
    '供应商V0.1,20140222
    ''' </summary>
    Public Class ClassWuLiuVendors
        ''' <summary>
        ''' Text fields default to "无", and vendorId defaults to an empty string, so a new object
        ''' has non-Nothing strings for ToString, which calls Replace on each of them.
        ''' </summary>
        Public Property vendorName As String = "无"
        ''' <summary>
        ''' Set to the moment the object is created; GetClassFromReader and FromStr overwrite it
        ''' with the stored value.
        ''' </summary>
        Public Property createDate As Date = Now
        Public Property other As String = "无"
        Public Property vendorTel As String = "无"
        Public Property vendorId As String = ""
        ''' <summary>
        ''' Key that Delete, Update and the integer GetClassByFlag overloads use to pick the row.
        ''' </summary>
        Public Property sn As Integer
        ''' <summary>
        ''' Field order here must match FromStr: createDate as UTC milliseconds, other, sn,
        ''' vendorId, vendorTel, vendorName. A comma inside a text field is written as the
        ''' full-width "，" so it does not shift the later fields when read back.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return ConvertDateToUtcMs(Me.createDate) & "," & Me.other.Replace(",", "，") & "," & Me.sn & "," & Me.vendorId.Replace(",", "，") & "," & Me.vendorTel.Replace(",", "，") & "," & vendorName.Replace(",", "，")
        End Function
        ''' <summary>
        ''' Reads the array in the order ToString writes its fields, matching that text once it is
        ''' split on commas. Fewer than six items returns False with nothing changed, and extra
        ''' items are ignored.
        ''' </summary>
        Public Function FromStr(ByVal myStr() As String) As Boolean
            Try
                If myStr.Length < 6 Then Return False
                Dim myIndex As Integer = 0
                ' Each field is assigned as soon as it converts, so a failure partway leaves the
                ' earlier fields changed: for {"1000","x","abc",...}, createDate and other are
                ' set, CInt("abc") throws, and False is returned.
                Me.createDate = GetDateFromUtcMs(CLng(myStr(myIndex)))
                myIndex += 1
                Me.other = CStr(myStr(myIndex))
                myIndex += 1
                Me.sn = CInt(myStr(myIndex))
                myIndex += 1
                Me.vendorId = CStr(myStr(myIndex))

                myIndex += 1
                Me.vendorTel = CStr(myStr(myIndex))

                myIndex += 1
                Me.vendorName = CStr(myStr(myIndex))

                Return True
            Catch e As Exception
                WriteException(e, TraceEventType.Critical, "ClassWuLiuVendors_FromStr")
            End Try
            Return False
        End Function
    End Class
End Namespace
