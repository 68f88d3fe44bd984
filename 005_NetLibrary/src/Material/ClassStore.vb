' Persists store records in the materialStore table: ClassStoreManager builds SQL text by string
' formatting and hands it to ModuleSql, either to execute or to map rows into ClassStore objects.
' Text fields are escaped by doubling quotes, and numbers and dates are formatted in the invariant
' culture. Every read method goes through GetListFromReader or GetClassFromReader with a tag made
' of the class tag plus the method name. Several filters treat a sentinel (-1 for belongTo, 所有 for
' type, an empty creator) as "select every row". GetAllSubListByBelongTo follows belongTo links
' recursively to return a store with all its descendants.
Imports System.Data.SqlClient
Imports System.Globalization

Namespace Material
    Public Class ClassStoreManager
        Implements InterfaceSqlCommonNew(Of ClassStore)


        ''' <summary>
        ''' Prefix for the tags passed to ModuleSql; query methods append their own name, giving for
        ''' example "ClassStoreManager_ GetListByStoreType".
        ''' </summary>
        Dim tag As String = "ClassStoreManager"

        ''' <summary>
        ''' Trims the value and doubles each single quote so it can sit inside a quoted SQL literal;
        ''' for example " O'Neil " becomes "O''Neil".
        ''' </summary>
        Private Shared Function SqlText(value As String) As String
            Return Trim(value).Replace("'", "''")
        End Function

        Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassStore) Implements InterfaceSqlCommonNew(Of ClassStore).GetListFromReader
            Dim res As List(Of ClassStore) = ModuleSql.GetListFromDataReader(Of ClassStore)(sqlConn, cmdTxt, tag)
            Return res
        End Function
        Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassStore Implements InterfaceSqlCommonNew(Of ClassStore).GetClassFromReader
            Return ModuleSql.GetClassFromDataReader(Of ClassStore)(sqlConn, cmdTxt, tag)
        End Function
        ''' <summary>
        ''' Maps from a reader the caller already holds, passing the class tag unchanged.
        ''' </summary>
        Public Function GetClassFromReader(r As IDataReader) As ClassStore Implements InterfaceSqlCommonNew(Of ClassStore).GetClassFromReader
            Dim res As ClassStore =
            ModuleSql.GetClassFromDataReader(Of ClassStore)(r, tag)
            Return res
        End Function

        Public Function Insert(sqlCon As IDbConnection, t As ClassStore) As Integer Implements InterfaceSqlCommonNew(Of ClassStore).Insert
            With t
                ' The enum is converted through CByte before widening to Integer, so its value
                ' must lie in 0..255 or the conversion overflows.
                Dim typeInt As Integer = CByte(.type)
                ' Decimals are written in the invariant culture and Now in ISO 8601 form, so a
                ' width like 1.5 stays "1.5" and the VALUES list keeps its shape on any culture.
                Dim cmdTxt1 As String = String.Format(CultureInfo.InvariantCulture, "INSERT INTO materialStore
                (storeName, width, length, height, place, picUrl, manager, phone, region, memo, createDate, creator, sensorId, type, 
                belongTo)
VALUES   ('{0}', {1}, {2}, {3}, '{4}', '{5}', '{6}', '{7}',
{8}, '{9}', '{10}', '{11}', {12}, {13}, {14})",
                                                      SqlText(.storeName), .width, .length, .height, SqlText(.place), SqlText(.picUrl), SqlText(.manager), SqlText(.phone), .region, SqlText(.memo),
                                                      Now.ToString("s", CultureInfo.InvariantCulture), SqlText(.creator), .sensorId, typeInt, .belongTo)
                ' sn is not in the column list, and createDate is always the current time here;
                ' t.createDate is not used.
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt1)
            End With

        End Function

        Public Function Update(sqlCon As IDbConnection, t As ClassStore) As Integer Implements InterfaceSqlCommonNew(Of ClassStore).Update
            With t
                Dim typeInt As Integer = CByte(.type)
                ' Overwrites every column of the row whose sn matches, including createDate taken
                ' from t, so t must carry the previously loaded values or they are replaced.
                Dim cmdTxt1 As String = String.Format(CultureInfo.InvariantCulture, "UPDATE  materialStore
SET         storeName ='{0}', width ={1}, length ={2}, height ={3}, place ='{4}',
picUrl ='{5}', manager ='{6}', phone = '{7}', region ={8}, memo ='{9}', createDate ='{10}', 
                creator ='{11}', sensorId ={12}, type ={13}, belongTo ={14} where sn={15}",
                                                      SqlText(.storeName), .width, .length, .height, SqlText(.place), SqlText(.picUrl), SqlText(.manager), SqlText(.phone), .region, SqlText(.memo),
                                                      .createDate.ToString("s", CultureInfo.InvariantCulture), SqlText(.creator), .sensorId, typeInt, .belongTo, .sn)
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt1)
            End With
        End Function

        Public Function Delete(sqlCon As IDbConnection, t As ClassStore) As Integer Implements InterfaceSqlCommonNew(Of ClassStore).Delete

            ' Only t.sn is used; the other fields of t do not affect which row is removed.
            Dim cmdTxt1 As String = String.Format("delete from   materialStore where sn={0}",
                                                      t.sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt1)
        End Function
        ''' <summary>
        ''' Runs the same statement as Delete, taking the key directly instead of from an object.
        ''' </summary>
        Public Function DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassStore).DeleteByFlag
            Dim cmdTxt1 As String = String.Format("delete from   materialStore where sn={0}", sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt1)
        End Function
        Public Function GetAllSubListByBelongTo(sqlCon As IDbConnection, belongTo As Integer) As List(Of ClassStore)
            ' Recursive query: the anchor selects the row whose sn equals the argument, and each
            ' round adds rows whose belongTo points at a row already found. With rows 1, 2
            ' (belongTo 1) and 3 (belongTo 2), an argument of 1 returns all three. The starting
            ' row is included, and an unknown sn gives an empty list.
            Dim cmdTxt As String = String.Format("with temp_users as(
select * from materialstore where sn={0}
union all
select  a.* from materialstore A,temp_users B where b.sn=a.belongto)
select * from temp_users", belongTo)

            Return GetListFromReader(sqlCon, cmdTxt, String.Format("{0}_ GetAllSubListByBelongTo", tag))
        End Function
        Public Function GetListByFlag(sqlCon As IDbConnection, belongTo As Integer) As List(Of ClassStore) Implements InterfaceSqlCommonNew(Of ClassStore).GetListByFlag
            Dim cmdTxt As String = String.Format("select *  from   materialStore where belongTo={0}", belongTo)
            ' -1 returns every row, not the rows whose belongTo is -1, even though -1 is also the
            ' default of ClassStore.belongTo.
            If (belongTo = -1) Then
                cmdTxt = String.Format("select *  from   materialStore")
            End If
            Return GetListFromReader(sqlCon, cmdTxt, String.Format("{0}_ GetListByBelongTo", tag))
        End Function
        Public Function GetListByStoreType(sqlCon As IDbConnection, st As EnumStoreType) As List(Of ClassStore)
            Dim stInt As Integer = CByte(st)
            Dim cmdTxt As String = String.Format("select *  from   materialStore where type={0}", stInt)
            ' 所有 selects every row instead of filtering on its own code.
            If (st = EnumStoreType.所有) Then
                cmdTxt = String.Format("select *  from   materialStore")
            End If
            Return GetListFromReader(sqlCon, cmdTxt, String.Format("{0}_ GetListByStoreType", tag))
        End Function

        Public Function GetListByCreator(sqlCon As IDbConnection, creator As String) As List(Of ClassStore)
            ' Quotes are doubled but the value is not trimmed, unlike SqlText. Because stored
            ' creators are trimmed on insert, " bob" matches nothing.
            Dim cmdTxt As String = String.Format("select *  from   materialStore where creator='{0}'", creator.Replace("'", "''"))
            ' An empty creator drops the filter and lists every store.
            If (creator.Length = 0) Then
                cmdTxt = String.Format("select *  from   materialStore")
            End If
            Return GetListFromReader(sqlCon, cmdTxt, String.Format("{0}_ GetListByCreator", tag))
        End Function

        ''' <summary>
        ''' Fills the interface's GetListByFlag overload that takes a String by filtering on
        ''' creator.
        ''' </summary>
        Private Function GetListByFlagOfCreator(sqlCon As IDbConnection, creator As String) As List(Of ClassStore) Implements InterfaceSqlCommonNew(Of ClassStore).GetListByFlag
            Return GetListByCreator(sqlCon, creator)
        End Function

        Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassStore Implements InterfaceSqlCommonNew(Of ClassStore).GetClassByFlag
            Return Nothing
        End Function
        Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassStore
            Dim cmdTxt As String = String.Format("select *  from   materialStore where sn={0}", sn)
            Return GetClassFromReader(sqlCon, cmdTxt, String.Format("{0}_ GetClassBySn", tag))
        End Function
        ''' <summary>
        ''' Fills the interface's GetClassByFlag overload that takes an Integer by looking the row
        ''' up by sn.
        ''' </summary>
        Private Function GetClassByFlagOfSn(sqlCon As IDbConnection, sn As Integer) As ClassStore Implements InterfaceSqlCommonNew(Of ClassStore).GetClassByFlag
            Return GetClassBySn(sqlCon, sn)
        End Function
        Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassStore Implements InterfaceSqlCommonNew(Of ClassStore).GetLast
            ' Ordering by createDate descending with top 1 returns the most recently created
            ' matching row.
            Dim cmdTxt As String = String.Format("select top 1 *  from   materialStore where creator='{0}' order by createDate desc", centersn)
            Return GetClassFromReader(sqlCon, cmdTxt, String.Format("{0}_ GetLast", tag))
        End Function
    End Class
    ''' <summary>
    ''' Row shape for materialStore; property names match the column names used in the SQL above.
    ''' Defaults are "" for text fields and -1 for the region, sensorId and belongTo ids.
    ''' </summary>
    Public Class ClassStore
        Property sn As Integer
        Property storeName As String = ""
        Property width As Decimal
        Property length As Decimal
        Property height As Decimal
        Property place As String = ""
        Property picUrl As String = ""
        Property manager As String = ""
        Property phone As String = ""
        Property region As Integer = -1
        Property memo As String = ""
        ''' <summary>
        ''' Defaults to the moment the object is built; Update writes this value back, while Insert
        ''' ignores it.
        ''' </summary>
        Property createDate As Date = Now
        Property creator As String = ""
        Property sensorId As Integer = -1
        Public Property type As EnumStoreType
        Property belongTo As Integer = -1
    End Class

End Namespace
