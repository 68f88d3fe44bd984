' Reads and writes rows of the WuLiuStore table through plain SQL text and maps them to
' ClassWuLiuStore objects. Most operations come in pairs: the overload taking a connection string
' opens a connection, passes it to the overload taking an IDbConnection, and disposes it when
' done. Every row read goes through GetClassFromReader. ClassWuLiuStore can also be turned into a
' comma-separated line by ToString and read back by FromStr, in the same field order. Errors are
' logged and turned into -1 for commands or Nothing for queries, never rethrown.
Imports CommonDll
Imports System.Data.SqlClient

Namespace WuLiu
    ''' <summary>
    ''' Holds no state, so one instance can serve any number of connections.
    ''' </summary>
    Public Class ClassWuLiuStoreManager
        Implements InterfaceSqlCommon(Of ClassWuLiuStore)

        ''' <summary>
        ''' Opens and disposes its own connection. It returns the affected row count, or -1 after a
        ''' logged failure.
        ''' </summary>
        Public Function Delete(ByVal dbStr As String, ByVal t As ClassWuLiuStore) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuStore).Delete
            Try
                Using con As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                    con.Open()
                    Return Delete(con, t)
                End Using
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_Delete")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Deletes by the integer key sn only; the other fields of t are ignored. The caller owns
        ''' and must already have opened sqlCon.
        ''' </summary>
        Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassWuLiuStore) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuStore).Delete
            Try
                ' sn is an Integer, so concatenating it adds only digits to the SQL.
                Dim cmdStr As String = "DELETE FROM WuLiuStore where sn=" & t.sn
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdStr)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_Delete")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Same row removal as Delete, but it takes the key directly instead of a ClassWuLiuStore.
        ''' </summary>
        Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuStore).DeleteByFlag
            Try
                Using con As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                    con.Open()
                    Return DeleteByFlag(con, sn)
                End Using
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_DeleteByFlag")
            End Try
            Return -1
        End Function

        Public Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuStore).DeleteByFlag
            Try
                Dim cmdStr As String = "DELETE FROM WuLiuStore where sn=" & sn
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdStr)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_DeleteByFlag")
            End Try
            Return -1
        End Function

        Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassWuLiuStore Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetClassByFlag
            Return Nothing
        End Function

        ''' <summary>
        ''' Exact-match lookup on storeId using a connection it opens itself. It returns Nothing
        ''' when no row matches or on error.
        ''' </summary>
        Public Function GetClassByFlag(ByVal dbStr As String, ByVal storeId As String) As ClassWuLiuStore Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetClassByFlag
            Try
                Using con As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                    con.Open()
                    Return GetClassByFlag(con, storeId)
                End Using
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_GetClassByFlag")
            End Try
            Return Nothing
        End Function

        Public Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassWuLiuStore Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetClassByFlag
            Return Nothing
        End Function

        Public Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal storeId As String) As ClassWuLiuStore Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetClassByFlag
            Try
                ' Single quotes are doubled so a storeId containing a quote stays inside the SQL
                ' string literal.
                Dim cmdStr As String = " select * from WuLiuStore where storeId='" & Replace(storeId, "'", "''") & "'"
                Using r As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, cmdStr, "ClassWuLiuStoreManager_GetClassByFlag")
                    ' Returns inside the loop, so only the first matching row is mapped. If
                    ' several rows share a storeId, the others are ignored.
                    While r.Read()
                        Return GetClassFromReader(r)
                    End While
                End Using
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClassByFlag")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Column values are converted implicitly to the property types. A DBNull or
        ''' non-convertible value throws, which is logged and gives Nothing for that row.
        ''' </summary>
        Function GetClassFromReader(ByVal r As IDataReader) As ClassWuLiuStore Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetClassFromReader
            Try
                Return New ClassWuLiuStore() With {
                .createDate = r("createDate"),
                .lat = r("lat"),
                .lng = r("lng"),
                .other = r("other"),
                .sn = r("sn"),
                 .storeDesc = r("storeDesc"),
               .storeId = r("storeId")
                }
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClassFromReader")
            End Try
            Return Nothing
        End Function


        ''' <summary>
        ''' Substring search: the storeId is wrapped in % on both sides, so "A1" also matches
        ''' "XA12".
        ''' </summary>
        Public Function GetListByFlag(ByVal dbStr As String, ByVal storeId As String) As List(Of ClassWuLiuStore) Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetListByFlag
            Try
                Using con As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                    con.Open()
                    Return GetListByFlag(con, storeId)
                End Using
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_GetListByFlag")
            End Try
            Return Nothing
        End Function

        Public Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal storeId As String) As List(Of ClassWuLiuStore) Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetListByFlag
            Try
                ' Only quotes are escaped; % or _ inside storeId still act as LIKE wildcards.
                Dim cmdStr As String = " select * from WuLiuStore where  storeId like '%" & Replace(storeId, "'", "''") & "%'"
                Using r As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, cmdStr, "ClassWuLiuStoreManager_GetListByFlag")
                    Dim outList As New List(Of ClassWuLiuStore)
                    While r.Read()
                        ' Rows that fail to map are skipped, so the list can be shorter than the
                        ' result set. An empty list means no match, while Nothing means an error.
                        Dim oneData As ClassWuLiuStore = GetClassFromReader(r)
                        If oneData IsNot Nothing Then
                            outList.Add(oneData)
                        End If
                    End While
                    Return outList
                End Using
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_GetListByFlag1")
            End Try
            Return Nothing
        End Function

        Public Function Insert(ByVal dbStr As String, ByVal t As ClassWuLiuStore) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuStore).Insert
            Try
                Using con As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                    con.Open()
                    Return Insert(con, t)
                End Using
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_Insert")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' sn is left out of the column list for the database to assign. createDate is stamped with
        ''' the current local time, not taken from t.
        ''' </summary>
        Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassWuLiuStore) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuStore).Insert
            Try
                With t
                    ' Text fields are trimmed and quote-escaped. The date uses a fixed invariant
                    ' format so the SQL text does not depend on the machine's culture.
                    Dim cmdStr As String = "INSERT INTO WuLiuStore ( storeId, storeDesc, lng, lat, createDate, other) " &
                        " VALUES ('" & Replace(Trim(.storeId), "'", "''") & "','" & Replace(Trim(.storeDesc), "'", "''") & "'," & .lng & "," & .lat & ",'" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "','" & Replace(Trim(.other), "'", "''") & "')"

                    Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdStr)
                End With
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_Insert")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Opens and disposes its own connection. It returns the affected row count, or -1 after a
        ''' logged failure.
        ''' </summary>
        Public Function Update(ByVal dbStr As String, ByVal t As ClassWuLiuStore) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuStore).Update
            Try
                Using con As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                    con.Open()
                    Return Update(con, t)
                End Using
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_Update")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Rewrites storeId, storeDesc, lng, lat and other for the row whose sn matches t.sn.
        ''' createDate is left unchanged, and 0 rows affected means no such sn.
        ''' </summary>
        Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassWuLiuStore) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuStore).Update
            Try
                With t
                    Dim cmdStr As String = "UPDATE WuLiuStore " &
                        " SET       storeId ='" & Replace(Trim(.storeId), "'", "''") & "', " &
                                    "storeDesc ='" & Replace(Trim(.storeDesc), "'", "''") & "', " &
                                   "lng =" & .lng & ", " &
                                   "lat =" & .lat & ", " &
                                     "other ='" & Replace(Trim(.other), "'", "''") & "'" &
                        " where sn=" & t.sn
                    Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdStr)
                End With
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_Update")
            End Try
            Return -1
        End Function

        Public Function GetListByFlag1(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassWuLiuStore) Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetListByFlag
            Return Nothing
        End Function

        Public Function GetListByFlag1(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of ClassWuLiuStore) Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetListByFlag
            Return Nothing
        End Function
    End Class
    ''' <summary>
    ''' One WuLiuStore row. Its property names match the column names that GetClassFromReader reads.
    ''' </summary>
    Public Class ClassWuLiuStore
        ''' <summary>
        ''' Expects at least seven fields in the order sn, storeId, storeDesc, lng, lat, createDate,
        ''' other, as ToString writes them. Extra fields are ignored.
        ''' </summary>
        Public Function FromStr(ByVal myStr() As String) As Boolean
            Try
                ' Too few fields returns False without changing any property.
                If myStr.Length < 7 Then
                    Return False
                End If
                '按order by顺序
                Dim i As Integer = 0
                ' Each assignment converts the text implicitly. A non-numeric sn, lng or lat
                ' throws part-way through, leaving earlier properties already set and returning
                ' False.
                sn = myStr(i)
                i = i + 1
                storeId = myStr(i)
                i = i + 1
                storeDesc = myStr(i)
                i = i + 1


                lng = myStr(i)
                i = i + 1
                lat = myStr(i)
                i = i + 1
                ' The date travels as a millisecond number, the same form ConvertDateToUtcMs
                ' produces in ToString.
                createDate = GetDateFromUtcMs(myStr(i))
                i = i + 1

                other = myStr(i)
                i = i + 1

                Return True
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStore_FromStr")
            End Try
            Return False
        End Function
        ''' <summary>
        ''' Joins fields with commas and no quoting, so FromStr reads the line back in the same
        ''' order only when no text field contains a comma.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return sn & "," & storeId & "," & storeDesc & "," & lng & "," & lat & "," & NetLibrary.ModuleDate.ConvertDateToUtcMs(createDate) & "," & other
        End Function
        ''' <summary>
        ''' Defaults give an unsaved row placeholder text, zero coordinates and a default DateTime.
        ''' sn stays 0 until the database assigns one.
        ''' </summary>
        Public Sub New()
            createDate = New DateTime
            storeDesc = "无"
            lng = 0.0
            lat = 0.0
            other = "无"
        End Sub

        '请一定配合数据库结构设置其它值 
        'sn 	storeId 		storeDesc 		lng 		lat 			createDate 		other 
        '自增1 1 唯一不重复的仓库标识符     描述        构件生产地址               货物创建时间 

        Private otherValue As String
        Public Property other() As String
            Get
                Return otherValue
            End Get
            Set(ByVal value As String)
                otherValue = value
            End Set
        End Property
        Private createDateValue As DateTime = New DateTime
        Public Property createDate() As DateTime
            Get
                Return createDateValue
            End Get
            Set(ByVal value As DateTime)
                createDateValue = value
            End Set
        End Property
        Private latValue As Double
        Public Property lat() As Double
            Get
                Return latValue
            End Get
            Set(ByVal value As Double)
                latValue = value
            End Set
        End Property
        Private lngValue As Double
        Public Property lng() As Double
            Get
                Return lngValue
            End Get
            Set(ByVal value As Double)
                lngValue = value
            End Set
        End Property

        Private storeDescValue As String
        Public Property storeDesc() As String
            Get
                Return storeDescValue
            End Get
            Set(ByVal value As String)
                storeDescValue = value
            End Set
        End Property
        Private storeIdValue As String
        Public Property storeId() As String
            Get
                Return storeIdValue
            End Get
            Set(ByVal value As String)
                storeIdValue = value
            End Set
        End Property
        ''' <summary>
        ''' Row key used by Delete, DeleteByFlag and Update. Insert never sends it.
        ''' </summary>
        Private snValue As Integer
        Public Property sn() As Integer
            Get
                Return snValue
            End Get
            Set(ByVal value As Integer)
                snValue = value
            End Set
        End Property
    End Class
End Namespace
