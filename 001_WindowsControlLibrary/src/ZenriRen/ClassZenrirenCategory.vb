' Keeps rows of the ZenriRenCategory table as ClassZenriRenCategory objects and moves them to and
' from the database and a comma-separated text form. Each database operation comes in two
' overloads: one takes a connection string, opens and disposes its own SqlConnection, and hands
' off to the other, which takes an already open connection and builds the SQL text. Reads all pass
' through GetCategoryListCommon, which maps each row with GetSendCategoryFromReader. The manager
' also caches one list, filled by InitCategory and searched by GetCategoryByCode. Errors are
' logged rather than thrown, so callers must check for Nothing, 0 or False.
Imports System.Data.SqlClient

Namespace ZenriRen

    Public Class ClassZenriRenCategoryManager

        ''' <summary>
        ''' In-memory cache of categories that GetCategoryByCode searches; InitCategory replaces it
        ''' and may set it to Nothing when the table is empty or the query fails.
        ''' </summary>
        Private categoryList As List(Of ClassZenriRenCategory) = New List(Of ClassZenriRenCategory)

        ''' <summary>
        ''' Doubles every single quote so that a value such as O'Neil becomes O''Neil and stays
        ''' inside the quoted SQL literal it is concatenated into.
        ''' </summary>
        Private Shared Function SqlText(ByVal value As String) As String
            Return Replace(value, "'", "''")
        End Function

        ''' <summary>
        ''' Walks the cache in order and returns the first category whose code equals the argument
        ''' exactly (no trimming or partial match); returns Nothing when nothing matches or
        ''' InitCategory has not filled the cache.
        ''' </summary>
        Public Function GetCategoryByCode(ByVal code As String) As ClassZenriRenCategory
            If Me.categoryList Is Nothing Then
                Return Nothing
            End If
            For Each category In Me.categoryList
                If category.category_code = code Then
                    Return category
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Fills the cache from the caller's open connection. Passing an empty code gives the
        ''' filter like '%%', so every row with a non-null code is loaded, sorted by code. Returns
        ''' False on an empty table, because GetCategoryListCommon returns Nothing for zero rows,
        ''' and also when an exception is logged.
        ''' </summary>
        Public Function InitCategory(ByVal sqlConn As SqlConnection) As Boolean
            Try
                categoryList = GetListByCategory_code(sqlConn, "")
                Return Not categoryList Is Nothing
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitCategory")
            End Try
        End Function
        ''' <summary>
        ''' Opens a short-lived connection that the Using block disposes even if the update fails.
        ''' If opening fails, the error is logged and the function returns 0.
        ''' </summary>
        Public Function Update(ByVal dbStr As String, ByVal sc As ClassZenriRenCategory) As Integer
            Try
                Using sqlconn As New SqlConnection(dbStr)
                    sqlconn.Open()
                    Return Update(sqlconn, sc)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategoryManager_Update")
            End Try
        End Function
        Public Function Update(ByVal sqlConn As SqlConnection, ByVal sc As ClassZenriRenCategory) As Integer
            Try
                ' The enum is stored as its underlying integer, so it goes into the SQL unquoted.
                Dim category_TypeInt As Integer = sc.category_Type
                ' Matches the row by category_id, not by code, so the code itself can be changed
                ' here. Code, description and the two model fields are trimmed, but the goods
                ' fields are not. isEnable is written as the text 'True' or 'False'. createDate is
                ' always reset to the current local time in invariant yyyy-MM-ddTHH:mm:ss.fff
                ' form, and sc.createDate is ignored.
                Dim cmdText As String = "UPDATE ZenriRenCategory SET " & _
                    " category_code ='" & SqlText(Trim(sc.category_code)) & _
                    "',category_description='" & SqlText(Trim(sc.category_description)) & _
                    "',category_Type=" & category_TypeInt & _
                    " ,machine_model='" & SqlText(Trim(sc.machine_model)) & _
                    "' ,blade_model='" & SqlText(Trim(sc.blade_model)) & _
                    "',isEnable='" & sc.isEnable & _
                    "' ,goods_id='" & SqlText(sc.goods_id) & _
                    "', goods_code='" & SqlText(sc.goods_code) & _
                    "', goods_description='" & SqlText(sc.goods_description) & _
                    "', createDate='" & Now.ToString("yyyy-MM-dd\THH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture) & _
                    "' where category_id =" & sc.category_id
                ' Returns whatever SqlExecuteNonQuery reports. If an exception is logged instead,
                ' the function returns 0.
                Return SqlExecuteNonQuery(sqlConn, cmdText)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategoryManager_Update")
            End Try
        End Function


        ''' <summary>
        ''' Connection-string overload; it opens and disposes its own connection, and returns 0 if
        ''' opening or deleting fails.
        ''' </summary>
        Public Function Delete(ByVal dbStr As String, ByVal sc As ClassZenriRenCategory) As Integer
            Try
                Using sqlconn As New SqlConnection(dbStr)
                    sqlconn.Open()
                    Return Delete(sqlconn, sc)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategory_Delete")
            End Try
        End Function

        Public Function Delete(ByVal sqlConn As SqlConnection, ByVal sc As ClassZenriRenCategory) As Integer
            Try
                ' Deletes by category_code rather than category_id, so every row sharing that code
                ' is removed. The code is not trimmed here, unlike in Write and Update.
                Dim cmdText As String = "delete from  ZenrirenCategory where category_code='" & SqlText(sc.category_code) & "'"
                Return SqlExecuteNonQuery(sqlConn, cmdText)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategory_Delete")
            End Try
        End Function

        Public Function Write(ByVal dbStr As String, ByVal sc As ClassZenriRenCategory) As Integer
            Try
                Using sqlconn As New SqlConnection(dbStr)
                    sqlconn.Open()
                    Return Write(sqlconn, sc)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategory_Write")
            End Try
        End Function

        ''' <summary>
        ''' Inserts one row. The caller must supply category_id, typically from GetListMaxCategoryID
        ''' plus one, because the id is written explicitly. Returns 0 when an exception is logged.
        ''' </summary>
        Public Function Write(ByVal sqlConn As SqlConnection, ByVal sc As ClassZenriRenCategory) As Integer
            Dim cmdText As String
            Try
                ' Only code and description are trimmed. createDate is not in the column list, so
                ' the object's createDate value is never written by an insert.
                cmdText = "INSERT INTO " & "ZenrirenCategory" & _
               "  (category_description, category_id, category_code, category_Type , blade_model ,machine_model ,isEnable, goods_code, goods_description, goods_id" & _
              ") VALUES ('" & SqlText(Trim(sc.category_description)) & "'," & sc.category_id & ",'" & SqlText(Trim(sc.category_code)) & "'," & CInt(sc.category_Type) & _
              ",'" & SqlText(sc.blade_model) & _
              "', '" & SqlText(sc.machine_model) & _
              "', '" & sc.isEnable & _
              "', '" & SqlText(sc.goods_code) & _
              "', '" & SqlText(sc.goods_description) & _
              "', '" & SqlText(sc.goods_id) & "')"
                Return SqlExecuteNonQuery(sqlConn, cmdText)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategory_Write")
            End Try
        End Function

        ''' <summary>
        ''' Connection-string overload of GetList. Returns Nothing if the connection cannot be
        ''' opened.
        ''' </summary>
        Public Function GetList(ByVal dbStr As String) As List(Of ClassZenriRenCategory)
            Try
                Using sqlconn As New SqlConnection(dbStr)
                    sqlconn.Open()
                    Return GetList(sqlconn)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategory_GetList")
            End Try
            Return Nothing
        End Function

        Public Function GetList(ByVal sqlConn As SqlConnection) As List(Of ClassZenriRenCategory)
            Try
                ' Reads every row in table order. The result is Nothing rather than an empty list
                ' when the table has no rows.
                Dim cmdText As String = "select * from " & "ZenrirenCategory"
                Return GetCategoryListCommon(sqlConn, cmdText)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategory_GetList")
            End Try
            Return Nothing
        End Function

        Public Function GetListByCategory_id(ByVal dbStr As String, ByVal category_id As Integer) As List(Of ClassZenriRenCategory)
            Try
                Using sqlconn As New SqlConnection(dbStr)
                    sqlconn.Open()
                    ' The integer id is turned into text here so it can share the string-based
                    ' overload below.
                    Return GetListByCategory_id(sqlconn, CStr(category_id))
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCategory_id")
            End Try
        End Function

        Public Function GetListByCategory_id(ByVal sqlConn As SqlConnection, ByVal category_id As String) As List(Of ClassZenriRenCategory)
            Try
                ' The id is compared as a quoted literal, e.g. 7 becomes where category_id ='7'.
                ' Surrounding spaces are trimmed first.
                Dim cmdText As String = "select * from " & "ZenrirenCategory" & " where category_id ='" & SqlText(Trim(category_id)) & "'"
                Return GetCategoryListCommon(sqlConn, cmdText)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCategory_id")
            End Try
        End Function

        Public Function GetListMaxCategoryID(ByVal dbStr As String) As Integer
            Try
                Using sqlconn As New SqlConnection(dbStr)
                    sqlconn.Open()
                    Return GetListMaxCategoryID(sqlconn)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListMaxCategoryID")
            End Try
        End Function

        ''' <summary>
        ''' Returns the largest category_id. When the table is empty or the scalar cannot be
        ''' converted by CInt, the exception is logged and the function returns 0.
        ''' </summary>
        Public Function GetListMaxCategoryID(ByVal sqlConn As SqlConnection) As Integer
            Try
                Dim cmdText As String = "select max( category_id) from " & "ZenrirenCategory"
                Return CInt(SqlGetExecuteScalar(sqlConn, cmdText))
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListMaxCategoryID")
            End Try
        End Function

        Public Function GetListByCategory_code(ByVal dbStr As String, ByVal category_code As String) As List(Of ClassZenriRenCategory)
            Try
                Using sqlconn As New SqlConnection(dbStr)
                    sqlconn.Open()
                    Return GetListByCategory_code(sqlconn, category_code)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCategory_code")
            End Try
        End Function

        Public Function GetListByCategory_code(ByVal sqlConn As SqlConnection, ByVal category_code As String) As List(Of ClassZenriRenCategory)
            Try
                ' Substring match on the code, sorted by code; "A1" matches "XA1Y". The SqlText
                ' escaping only doubles quotes, so % and _ in the argument still act as LIKE
                ' wildcards.
                Dim cmdText As String = "select * from " & "ZenrirenCategory" & " where category_code like '%" & SqlText(Trim(category_code)) & "%' order by category_code"
                Return GetCategoryListCommon(sqlConn, cmdText)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCategory_code")
            End Try
        End Function

        Public Function GetListByCategory_desc(ByVal dbStr As String, ByVal category_desc As String) As List(Of ClassZenriRenCategory)
            Try
                Using sqlconn As New SqlConnection(dbStr)
                    sqlconn.Open()
                    Return GetListByCategory_desc(sqlconn, category_desc)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCategory_desc")
            End Try
        End Function

        Public Function GetListByCategory_desc(ByVal sqlConn As SqlConnection, ByVal category_desc As String) As List(Of ClassZenriRenCategory)
            Try
                ' Same substring search as the code lookup, but on category_description and sorted
                ' by description.
                Dim cmdText As String = "select * from " & "ZenrirenCategory" & " where category_description like '%" & SqlText(Trim(category_desc)) & "%' order by category_description"
                Return GetCategoryListCommon(sqlConn, cmdText)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCategory_desc")
            End Try
        End Function

        ''' <summary>
        ''' Shared reader loop for every select above. Takes any select text that returns the full
        ''' ZenriRenCategory column set, because the mapper reads columns by name.
        ''' </summary>
        Public Function GetCategoryListCommon(ByVal sqlConn As SqlConnection, ByVal cmdTxt As String) As List(Of ClassZenriRenCategory)
            Try
                Dim retList As New List(Of ClassZenriRenCategory)
                ' Only the reader is disposed by the Using below; the connection stays open and
                ' belongs to the caller.
                Dim myReader As SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetCategoryListCommon")
                Dim mySend As ClassZenriRenCategory
                Using myReader
                    Do While myReader.Read()
                        mySend = GetSendCategoryFromReader(myReader)
                        ' A row that fails to map comes back as Nothing and is skipped, so one bad
                        ' row does not stop the others from loading.
                        If Not mySend Is Nothing Then
                            retList.Add(mySend)
                        End If
                    Loop
                End Using
                ' Zero rows gives Nothing, not an empty list, so every caller must test for
                ' Nothing before using Count or For Each.
                If retList.Count > 0 Then
                    Return retList
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCategoryListCommon")
            End Try
        End Function

        ''' <summary>
        ''' Builds one category from the current reader row. If any column is missing or DBNull, the
        ''' CStr, CDate or CInt conversion throws, the error is logged, and Nothing is returned for
        ''' that row.
        ''' </summary>
        Public Function GetSendCategoryFromReader(ByVal r As SqlDataReader) As ClassZenriRenCategory
            Try
                Dim mySend As New ClassZenriRenCategory
                With mySend
                    .createDate = CDate(r("createDate"))
                    .category_code = CStr(r("category_code"))
                    ' Setting the description parses blade and machine models from it, but the two
                    ' lines below then overwrite them with the stored columns, so the database
                    ' values win.
                    .category_description = CStr(r("category_description"))
                    .category_id = CInt(r("category_id"))
                    .category_Type = CType(CInt(r("category_Type")), EnumZenriRenCategory_Type)
                    .blade_model = CStr(r("blade_model"))
                    .machine_model = CStr(r("machine_model"))
                    .isEnable = CBool(r("isEnable"))
                    .goods_code = CStr(r("goods_code"))
                    .goods_description = CStr(r("goods_description"))
                    .goods_id = CStr(r("goods_id"))
                End With
                Return mySend
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSendCategoryFromReader")
            End Try
        End Function

    End Class

    ''' <summary>
    ''' Plain data holder for one category row. Setting category_description also fills blade_model
    ''' and machine_model.
    ''' </summary>
    Public Class ClassZenriRenCategory

        Public Property goods_description() As String
            Get
                Return goods_descriptionValue
            End Get
            Set(ByVal Value As String)
                goods_descriptionValue = Value
            End Set
        End Property
        Private goods_descriptionValue As String

        Public Property goods_code() As String
            Get
                Return goods_codeValue
            End Get
            Set(ByVal Value As String)
                goods_codeValue = Value
            End Set
        End Property
        Private goods_codeValue As String

        Public Property goods_id() As String
            Get
                Return goods_idValue
            End Get
            Set(ByVal Value As String)
                goods_idValue = Value
            End Set
        End Property
        Private goods_idValue As String

        Public Property isEnable() As Boolean
            Get
                Return isEnableValue
            End Get
            Set(ByVal Value As Boolean)
                isEnableValue = Value
            End Set
        End Property
        Private isEnableValue As Boolean

        Public Property category_Type() As EnumZenriRenCategory_Type
            Get
                Return category_TypeValue
            End Get
            Set(ByVal Value As EnumZenriRenCategory_Type)
                category_TypeValue = Value
            End Set
        End Property
        Private category_TypeValue As EnumZenriRenCategory_Type

        Public Property category_code() As String
            Get
                Return category_codeValue
            End Get
            Set(ByVal Value As String)
                category_codeValue = Value
            End Set
        End Property
        Private category_codeValue As String

        Public Property createDate() As Date
            Get
                Return createDateValue
            End Get
            Set(ByVal Value As Date)
                createDateValue = Value
            End Set
        End Property
        Private createDateValue As New Date

        Public Property category_description() As String
            Get
                Return category_descriptionValue
            End Get
            Set(ByVal Value As String)
                category_descriptionValue = Value
                ' Splits a description of the form prefix.blade/machine. For example, with
                ' "X.12/M3" the dot is at index 1 and the slash at index 4. Mid(Value, 3, 2) gives
                ' "12", and Mid(Value, 6, 4) gives "M3", because Mid stops at the end of the
                ' string.
                Try
                    Dim compare1 As Integer = Value.IndexOf(".")
                    Dim compare2 As Integer = Value.IndexOf("/")
                    ' Both characters must be present; otherwise the models keep their previous
                    ' values.
                    If Not compare1 = -1 And Not compare2 = -1 Then
                        ' If the slash comes before the dot, the length goes negative, Mid throws,
                        ' and the error is logged. The description itself has already been stored
                        ' by then.
                        blade_model = Mid(Value, compare1 + 2, compare2 - compare1 - 1)
                        machine_model = Mid(Value, compare2 + 2, Value.Length - compare2 + 1)
                    End If
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategory_category_description")
                End Try
            End Set
        End Property
        Private category_descriptionValue As String

        Public Property category_id() As Integer
            Get
                Return category_idValue
            End Get
            Set(ByVal Value As Integer)
                category_idValue = Value
            End Set
        End Property
        Private category_idValue As Integer

        Public Property blade_model() As String
            Get
                Return blade_modelValue
            End Get
            Set(ByVal Value As String)
                blade_modelValue = Value
            End Set
        End Property
        Private blade_modelValue As String

        Public Property machine_model() As String
            Get
                Return machine_modelValue
            End Get
            Set(ByVal Value As String)
                machine_modelValue = Value
            End Set
        End Property
        Private machine_modelValue As String

        Public Sub New()
            blade_model = ""
            category_code = ""
            ' An empty description has no dot or slash, so this assignment leaves blade_model and
            ' machine_model unchanged.
            category_description = ""
            createDate = Now
            machine_model = ""
            isEnable = False
            With Me
                .goods_code = ""
                .goods_description = ""
                .goods_id = ""
            End With
        End Sub

        ''' <summary>
        ''' Serialises eight fields in the fixed order that FromStr reads back. Goods fields are not
        ''' included. The date is passed through ConvertDateToUtcMs, and the boolean appears as True
        ''' or False.
        ''' </summary>
        Public Overrides Function ToString() As String
            With Me
                Return .category_code & "," & .category_description & "," & .category_id & "," & CInt(.category_Type) & "," & ConvertDateToUtcMs(.createDate) & "," & _
                .blade_model & "," & .machine_model & "," & Me.isEnable
            End With
        End Function

        Public Function FromStr(ByVal myRecStr As String) As Boolean
            ' Splits on every comma, so no field may contain a comma, or every later field shifts
            ' by one position.
            Return FromStr(myRecStr.Split(","c))
        End Function

        ''' <summary>
        ''' Reads the fields by position in the same order ToString writes them. Returns False after
        ''' logging if the array is too short or a number, date or boolean fails to convert. Fields
        ''' assigned before the failure keep their new values.
        ''' </summary>
        Public Function FromStr(ByVal myStr() As String) As Boolean
            Try
                Dim iStart As Integer = 0
                With Me
                    .category_code = myStr(iStart)
                    iStart += 1
                    ' The description is assigned before blade_model and machine_model, so the
                    ' explicit model fields below replace the values parsed from it.
                    .category_description = myStr(iStart)
                    iStart += 1
                    .category_id = CInt(myStr(iStart))
                    iStart += 1
                    .category_Type = CType(CInt(myStr(iStart)), EnumZenriRenCategory_Type)
                    iStart += 1
                    ' The date text must parse as a Double, which GetDateFromUtcMs turns back into
                    ' a Date. This pairs with ConvertDateToUtcMs in ToString.
                    .createDate = GetDateFromUtcMs(CDbl(myStr(iStart)))
                    iStart += 1
                    .blade_model = myStr(iStart)
                    iStart += 1
                    .machine_model = myStr(iStart)
                    iStart += 1
                    ' CBool accepts the True or False text that ToString produces.
                    .isEnable = CBool(myStr(iStart))
                End With
                Return True
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategory_FromStr")
            End Try
            Return False
        End Function

    End Class

End Namespace
