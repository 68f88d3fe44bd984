' Keeps a menu of top-level buttons, each with an ordered list of sub-entries, plus a lookup of
' every entry by its menuKey text. ClassWeiXinMenuManager fills both structures from one of two
' sources: the weiXinMenu table rows of one account, found through an app ID, or a space-separated
' text file. It also offers row-level insert, update, delete and lookup on that table by building
' SQL text and passing it to ModuleSql. ClassWeiXinMenu is one top-level button, and
' ClassWeiXinSubMenu is one stored row or file line. Both loaders replace the contents of the
' shared list and hash, so GetMenusList and GetSubMenuByKey reflect whichever loader ran last.
Imports System.Data.SqlClient
Imports System.Text

Imports Newtonsoft.Json
Imports NetLibrary
Imports CommonDll

''' <summary>
''' Acts both as the cache of the parsed menu and as the table accessor required by
''' InterfaceSqlCommon. The overloads that take a connection string open a connection and delegate
''' to the IDbConnection overload. They return -1 or Nothing when anything throws.
''' </summary>
Public Class ClassWeiXinMenuManager
    Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu)

    ''' <summary>
    ''' Holds the top-level menus in column order 0 to 2 when loaded from the table, or in file
    ''' order when loaded from a file. GetMenusList returns this same list object, so a later load
    ''' changes what earlier callers hold.
    ''' </summary>
    Dim menusList As New List(Of ClassWeiXinMenu)()
    ''' <summary>
    ''' Maps menuKey to its ClassWeiXinSubMenu; when two entries share a key, only the first one
    ''' added is kept. The Synchronized wrapper serializes single Hashtable calls, not a whole
    ''' clear-and-refill.
    ''' </summary>
    Dim menuHashByKey As Hashtable = Hashtable.Synchronized(New Hashtable)


    ''' <summary>
    ''' Used by ReadFromSql to turn an app ID into the account record whose sn selects the table
    ''' rows.
    ''' </summary>
    Dim weiXinManager As New ClassWeiXinManager()
    ''' <summary>
    ''' Returns Nothing for an unknown key, because the Hashtable indexer yields Nothing for a
    ''' missing key.
    ''' </summary>
    Public Function GetSubMenuByKey(ByVal subMenuKey As String) As ClassWeiXinSubMenu
        Return CType(menuHashByKey.Item(subMenuKey), ClassWeiXinSubMenu)
    End Function
    Public Function GetMenusList() As List(Of ClassWeiXinMenu)
        Return menusList
    End Function

    ''' <summary>
    ''' Builds the menu from table rows. The column values 0, 1 and 2 each become one top-level
    ''' menu, rows in any other column are ignored, and an empty column produces no menu, so later
    ''' menus shift down in menusList.
    ''' </summary>
    Public Sub ReadFromSql(ByVal dbStr As String, ByVal appID As String)
        Try

            Dim weiXinClass As ClassWeiXin = weiXinManager.GetClassByFlag(dbStr, appID)
            ' Both early returns happen before anything is cleared, so a missing account or a
            ' failed read leaves the previous menu and index in place.
            If weiXinClass Is Nothing Then Return
            Dim subMenusList As List(Of ClassWeiXinSubMenu) = GetListByWeiXinSn(dbStr, weiXinClass.sn)
            If subMenusList Is Nothing Then Return
            menuHashByKey.Clear()
            menusList.Clear()

            For col As Integer = 0 To 2
                ' The Select is an identity projection; only the Where filter matters. ToList
                ' never yields Nothing, so the Count check is what skips empty columns.
                Dim subList As List(Of ClassWeiXinSubMenu) = subMenusList.Select(Function(ws) ws).Where(Function(ws) ws.col = col).ToList()
                If subList IsNot Nothing AndAlso subList.Count > 0 Then

                    ' Sorts by row descending, so the lowest row ends up last. Example: rows 0, 1
                    ' and 2 in column 0 become 2, 1, 0; row 0 supplies the top-level name, and
                    ' rows 2 and 1 become the sub-entries in that order.
                    subList.Sort(Function(a, b) b.row.CompareTo(a.row))
                    For Each subMenu In subList
                        ' Every row of the column is indexed, including the one used as the
                        ' top-level button. With a duplicate key, the higher row or the earlier
                        ' column wins.
                        If Not menuHashByKey.ContainsKey(subMenu.menuKey) Then menuHashByKey.Add(subMenu.menuKey, subMenu)
                    Next
                    Dim menu As New ClassWeiXinMenu()
                    With menu
                        .menuName = subList(subList.Count - 1).menuName
                        ' The count leaves out the last element, which is the top-level button
                        ' itself; a column with a single row gives a menu with zero sub-entries.
                        .subMenuCount = (subList.Count - 1)
                        ' Copies every element except the last, keeping the descending row order.
                        For i As Integer = 0 To subList.Count - 1 - 1
                            .subMenusList.Add(subList(i))
                        Next
                    End With
                    menusList.Add(menu)
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinMenuManager_ ReadFromSql")
        End Try
    End Sub

    ''' <summary>
    ''' Reads a text menu; a missing file returns without touching the cache. Too few lines, an
    ''' empty file or a non-numeric count throws inside the Try, which logs the error. menusList is
    ''' then left partly filled, and menuHashByKey still holds the previous keys because it is
    ''' rebuilt only after parsing.
    ''' </summary>
    Public Sub ReadFromFile(ByVal fileName As String)
        Try

            If (Microsoft.VisualBasic.FileIO.FileSystem.FileExists(fileName)) = False Then
                Return
            End If
            menusList.Clear()
            Dim text As String = Microsoft.VisualBasic.FileIO.FileSystem.ReadAllText(fileName, Encoding.UTF8)
            ' Splitting on CR and LF with empty entries removed drops blank lines, so they never
            ' count as sub-entry lines.
            Dim lines As String() = text.Split(New String() {vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)

            Dim lineIndex As Integer = 0
            ' The first line holds name and count pairs separated by spaces. For example, "A 2 B
            ' 1" gives menu A expecting two lines and menu B expecting one.
            Dim cmdArr As String() = lines(lineIndex).Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)
            ' Steps two tokens at a time; a trailing name without a count is ignored, and menu
            ' names cannot contain spaces.
            For i As Integer = 0 To cmdArr.Length - 2 Step 2
                Dim clsMenu As New ClassWeiXinMenu()
                With clsMenu
                    .menuName = cmdArr(i)
                    .subMenuCount = CInt(cmdArr(i + 1))
                End With
                menusList.Add(clsMenu)
            Next
            Dim menuIndex As Integer = 0
            lineIndex += 1
            ' Consumes lines strictly in order: with "A 2 B 1", the second and third lines go to A
            ' and the fourth goes to B.
            While menuIndex < menusList.Count
                Dim subMenuCount As Integer = menusList(menuIndex).subMenuCount
                Dim subIndex As Integer = 0
                While subIndex < subMenuCount
                    Dim line As String = lines(lineIndex)
                    Dim subMenu As New ClassWeiXinSubMenu()
                    ' A line with fewer than six tokens is skipped but still uses up one of the
                    ' menu's counted lines, so subMenuCount can be larger than subMenusList.Count.
                    If subMenu.FromCmdLine(line) Then
                        menusList(menuIndex).subMenusList.Add(subMenu)
                    End If
                    subIndex += 1
                    lineIndex += 1
                End While
                menuIndex += 1
            End While


            ' The index is rebuilt from scratch once all menus are parsed. Entries read from a
            ' file keep row, col and weiXinSn at -1, because FromCmdLine sets none of them.
            menuHashByKey.Clear()
            For Each menu As ClassWeiXinMenu In menusList
                For Each subMenu As ClassWeiXinSubMenu In menu.subMenusList
                    If Not menuHashByKey.ContainsKey(subMenu.menuKey) Then menuHashByKey.Add(subMenu.menuKey, subMenu)
                Next
            Next

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinMenuManager_ReadFromFile")
        End Try
    End Sub

    ''' <summary>
    ''' Maps one reader row to an entry, reading menuBtnType as a byte and casting it to the enum. A
    ''' DBNull in any column makes the CStr or CInt conversion throw; that is logged and turned into
    ''' Nothing, and GetListByWeiXinSn then skips the row.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassWeiXinSubMenu Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu).GetClassFromReader
        Try
            Dim cls As New ClassWeiXinSubMenu() With {
                .col = CInt(r("col")),
                .row = CInt(r("row")),
                .description = CStr(r("description")),
                .menuBtnType = CType(CByte(r("menuBtnType")), EnumWeiXinMenuButtonType),
                .menuKey = CStr(r("menuKey")),
                .menuName = CStr(r("menuName")),
                .picUrl = CStr(r("picUrl")),
                .sn = CInt(r("sn")),
                .title = CStr(r("title")),
                .url = CStr(r("url")),
                .weiXinSn = CInt(r("weiXinSn")),
                .miniProgramAppId = CStr(r("miniProgramAppId"))
            }
            Return cls
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinSubMenu_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the INSERT as literal text. Text fields are trimmed and each single quote is doubled,
    ''' so a title of it's is written as 'it''s'. sn is not in the column list, so the value on t is
    ''' not used. Returns what ModuleSql.SqlExecuteNonQuery returns, or -1 when an exception is
    ''' caught.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassWeiXinSubMenu) As Integer Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu).Insert
        Try


            With t
                Dim cmd As String = String.Format("INSERT INTO weiXinMenu 
                (menuBtnType, description, title, picUrl, url, menuKey, menuName, row,col, weiXinSn,miniProgramAppId)
VALUES   ({0},'{1}','{2}','{3}','{4}','{5}','{6}',{7},{8},{9},'{10}')", CInt(CByte(.menuBtnType)), Replace(Trim(.description), "'", "''"), Replace(Trim(.title), "'", "''"), Replace(Trim(.picUrl), "'", "''"), Replace(Trim(.url), "'", "''"), Replace(Trim(.menuKey), "'", "''"), Replace(Trim(.menuName), "'", "''"), .row, .col, .weiXinSn, Replace(Trim(.miniProgramAppId), "'", "''"))
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmd)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinSubMenu_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection for this one call; the Using block disposes it even though Insert returns
    ''' from inside it.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassWeiXinSubMenu) As Integer Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu).Insert
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinSubMenu_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Uses the same trimming and quote doubling as Insert. The format arguments are not in
    ''' placeholder order: sn is argument 10 and feeds the WHERE clause, while miniProgramAppId is
    ''' argument 11, so adding a field means checking both indices. Every column except sn is
    ''' overwritten, including weiXinSn, row and col.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassWeiXinSubMenu) As Integer Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu).Update
        Try


            With t
                Dim cmd As String = String.Format("UPDATE  weiXinMenu 
SET menuBtnType ={0}, description ='{1}', title ='{2}', picUrl ='{3}', url ='{4}', menuKey ='{5}', menuName ='{6}', row ={7},col={8}, weiXinSn ={9},miniProgramAppId='{11}' where sn={10}", CInt(CByte(.menuBtnType)), Replace(Trim(.description), "'", "''"), Replace(Trim(.title), "'", "''"), Replace(Trim(.picUrl), "'", "''"), Replace(Trim(.url), "'", "''"), Replace(Trim(.menuKey), "'", "''"), Replace(Trim(.menuName), "'", "''"), .row, .col, .weiXinSn, .sn, Replace(Trim(.miniProgramAppId), "'", "''"))
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmd)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinSubMenu_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Only t.sn is used; the other fields of t have no effect on which row is removed.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassWeiXinSubMenu) As Integer Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu).Delete
        Try
            Dim cmd As String = String.Format("DELETE FROM weiXinMenu where sn={0}", t.sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmd)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinSubMenu_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Like the Insert wrapper, opens and disposes a connection for each call.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassWeiXinSubMenu) As Integer Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu).Update
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinSubMenu_ Update")
        End Try
        Return -1
    End Function

    Public Function Delete(dbStr As String, t As ClassWeiXinSubMenu) As Integer Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu).Delete
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinSubMenu_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The integer is treated as the row sn and passed to DeleteBySn, so this deletes at most the
    ''' rows with that sn.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinSubMenu_ DeleteBySn")
        End Try
        Return -1
    End Function

    Public Function DeleteBySn(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu).DeleteByFlag
        Try
            Dim cmd As String = String.Format("DELETE FROM weiXinMenu where sn={0}", sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmd)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinSubMenu_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Removes every row belonging to one account in a single statement, using its own connection.
    ''' </summary>
    Public Function DeleteByWeiXinSn(dbStr As String, weiXinSn As Integer) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByWeiXinSn(sqlCon, weiXinSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinSubMenu_ DeleteByWeiXinSn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The return value is whatever SqlExecuteNonQuery reports for the DELETE, or -1 on an
    ''' exception.
    ''' </summary>
    Public Function DeleteByWeiXinSn(sqlCon As IDbConnection, weiXinSn As Integer) As Integer
        Try
            Dim cmd As String = String.Format("DELETE FROM weiXinMenu where weiXinSn={0}", weiXinSn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmd)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinSubMenu_ DeleteByWeiXinSn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns Nothing when opening or reading fails; ReadFromSql relies on that Nothing to stop
    ''' before clearing its cache.
    ''' </summary>
    Public Function GetListByWeiXinSn(dbStr As String, WeiXinSn As Integer) As List(Of ClassWeiXinSubMenu) Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByWeiXinSn(sqlCon, WeiXinSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinSubMenu_ GetListByWeiXinSn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns an empty list, not Nothing, when the account has no rows; rows that fail to map are
    ''' left out.
    ''' </summary>
    Public Function GetListByWeiXinSn(sqlCon As IDbConnection, WeiXinSn As Integer) As List(Of ClassWeiXinSubMenu) Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu).GetListByFlag
        Try
            Dim cmd As String = String.Format("select * from weiXinMenu where weiXinSn={0}", WeiXinSn)
            Dim cls As New List(Of ClassWeiXinSubMenu)()
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmd, "ClassWeiXinSubMenu_ GetListByWeiXinSn")
                While r.Read()
                    Dim t As ClassWeiXinSubMenu = GetClassFromReader(r)
                    If t IsNot Nothing Then cls.Add(t)
                End While
            End Using
            Return cls
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinSubMenu_ GetListByWeiXinSn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByRowColWeiXinSn(dbStr As String, row As Integer, col As Integer, weiXinSn As Integer) As ClassWeiXinSubMenu
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByRowColWeiXinSn(sqlCon, row, col, weiXinSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinSubMenu_ GetClassByRowColWeiXinSn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns only the first matching row. With no ORDER BY, which row comes first among
    ''' duplicates of row, col and weiXinSn is up to the database. Returns Nothing when no row
    ''' matches.
    ''' </summary>
    Public Function GetClassByRowColWeiXinSn(sqlConn As IDbConnection, row As Integer, col As Integer, weiXinSn As Integer) As ClassWeiXinSubMenu
        Try
            Dim cmd As String = String.Format("select * from weiXinMenu where row={0} and col={1} and weiXinSn={2}", row, col, weiXinSn)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlConn, cmd, "ClassWeiXinSubMenu_ GetListByWeiXinSn")
                While r.Read()
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinSubMenu_ GetClassByRowColWeiXinSn")
        End Try

        Return Nothing
    End Function

    Public Function GetListByFlag(dbStr As String, flag As String) As List(Of ClassWeiXinSubMenu) Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassWeiXinSubMenu) Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu).GetListByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(dbStr As String, flag As String) As ClassWeiXinSubMenu Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassWeiXinSubMenu Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassBySn(dbStr As String, sn As Integer) As ClassWeiXinSubMenu Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinSubMenu_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the row with that sn, or Nothing when no row exists or the mapping fails.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassWeiXinSubMenu Implements InterfaceSqlCommon(Of ClassWeiXinSubMenu).GetClassByFlag
        Try
            Dim cmd As String = String.Format("select * from weiXinMenu where sn={0}", sn)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmd, "ClassWeiXinSubMenu_ GetListByWeiXinSn")
                While r.Read()
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWeiXinSubMenu_ GetClassBySn")
        End Try
        Return Nothing
    End Function

End Class

''' <summary>
''' One top-level button with its sub-entries. subMenuCount is stored separately from subMenusList,
''' and this class does not keep the two in step.
''' </summary>
Public Class ClassWeiXinMenu
    Dim subMenusListValue As New List(Of ClassWeiXinSubMenu)()
    Dim menuNameValue As String = ""
    Dim subMenuCountValue As Integer

    Property subMenusList() As List(Of ClassWeiXinSubMenu)
        Set(value As List(Of ClassWeiXinSubMenu))
            Me.subMenusListValue = value
        End Set
        Get
            Return Me.subMenusListValue
        End Get
    End Property

    Property menuName() As String
        Set(value As String)
            Me.menuNameValue = value
        End Set
        Get
            Return Me.menuNameValue
        End Get
    End Property

    ''' <summary>
    ''' After ReadFromSql it equals subMenusList.Count; after ReadFromFile it is the count declared
    ''' on the file's first line.
    ''' </summary>
    Property subMenuCount() As Integer
        Set(value As Integer)
            Me.subMenuCountValue = value
        End Set
        Get
            Return Me.subMenuCountValue
        End Get
    End Property
End Class

''' <summary>
''' One row of the weiXinMenu table or one line of a menu file. Text fields start as empty strings,
''' weiXinSn, col and row start at -1, and sn starts at 0.
''' </summary>
Public Class ClassWeiXinSubMenu
    Dim miniProgramAppIdValue As String = ""
    Property miniProgramAppId() As String
        Set(value As String)
            Me.miniProgramAppIdValue = value
        End Set
        Get
            Return Me.miniProgramAppIdValue
        End Get
    End Property
    ''' <summary>
    ''' FromCmdLine does not set this, so entries read from a file keep the enum's default value.
    ''' </summary>
    Dim menuBtnTypeValue As EnumWeiXinMenuButtonType
    Property menuBtnType() As EnumWeiXinMenuButtonType
        Set(value As EnumWeiXinMenuButtonType)
            Me.menuBtnTypeValue = value
        End Set
        Get
            Return Me.menuBtnTypeValue
        End Get
    End Property

    ''' <summary>
    ''' Fills six text fields from space-separated tokens in the fixed order menuName, menuKey, url,
    ''' picUrl, title, description. With fewer than six tokens it returns False and changes nothing.
    ''' Tokens after the sixth are ignored, so no field can contain a space. Example: "Home k1 u p t
    ''' d" sets menuName to Home, menuKey to k1 and description to d.
    ''' </summary>
    Public Function FromCmdLine(ByVal cmdLine As String) As Boolean
        Dim cmdArr As String() = cmdLine.Split(New [String]() {" "}, StringSplitOptions.RemoveEmptyEntries)
        If cmdArr.Length < 6 Then Return False
        Dim index As Integer = 0
        Me.menuName = cmdArr(index)
        index += 1

        Me.menuKey = cmdArr(index)
        index += 1

        Me.url = cmdArr(index)
        index += 1

        Me.picUrl = cmdArr(index)
        index += 1

        Me.title = cmdArr(index)
        index += 1

        Me.description = cmdArr(index)
        Return True
    End Function
    Dim descriptionValue As String = ""
    Property description() As String
        Set(value As String)
            Me.descriptionValue = value
        End Set
        Get
            Return Me.descriptionValue
        End Get
    End Property
    Dim titleValue As String = ""
    Property title() As String
        Set(value As String)
            Me.titleValue = value
        End Set
        Get
            Return Me.titleValue
        End Get
    End Property
    Dim picUrlValue As String = ""
    Property picUrl() As String
        Set(value As String)
            Me.picUrlValue = value
        End Set
        Get
            Return Me.picUrlValue
        End Get
    End Property
    Dim urlValue As String = ""
    Property url() As String
        Set(value As String)
            Me.urlValue = value
        End Set
        Get
            Return Me.urlValue
        End Get
    End Property
    Dim menuKeyValue As String = ""
    Property menuKey() As String
        Set(value As String)
            Me.menuKeyValue = value
        End Set
        Get
            Return Me.menuKeyValue
        End Get
    End Property
    Dim menuNameValue As String = ""
    Property menuName() As String
        Set(value As String)
            Me.menuNameValue = value
        End Set
        Get
            Return Me.menuNameValue
        End Get
    End Property
    Dim snValue As Integer
    Property sn() As Integer
        Set(value As Integer)
            Me.snValue = value
        End Set
        Get
            Return Me.snValue
        End Get
    End Property
    Dim weiXinSnValue As Integer = -1
    Property weiXinSn() As Integer
        Set(value As Integer)
            Me.weiXinSnValue = value
        End Set
        Get
            Return Me.weiXinSnValue
        End Get
    End Property
    Dim colValue As Integer = -1
    Property col() As Integer
        Set(value As Integer)
            Me.colValue = value
        End Set
        Get
            Return Me.colValue
        End Get
    End Property
    Dim rowValue As Integer = -1
    Property row() As Integer
        Set(value As Integer)
            Me.rowValue = value
        End Set
        Get
            Return Me.rowValue
        End Get
    End Property
End Class
