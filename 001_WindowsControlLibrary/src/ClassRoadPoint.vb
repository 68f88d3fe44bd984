''' <summary>
''' Reads and writes the roadPoint table for ClassRoadPoint objects, each holding one point of a
''' road with its name, coordinates, point index and creation time. The manager builds SQL text with
''' String.Format and hands it to NetLibrary.ModuleSql, which runs statements and maps reader rows
''' to ClassRoadPoint. The interface's flag-based members are served by roadSn for lists and deletes
''' and by sn for single rows. Insert and Update stamp createDate with the current time, which is
''' the column GetLast orders by.
''' </summary>
Public Class ClassRoadPointManager
    Implements NetLibrary.InterfaceSqlCommonNew(Of WindowsControlLibrary.ClassRoadPoint)

    ''' <summary>
    ''' List and single-row reads both delegate to NetLibrary.ModuleSql, with tag passed along
    ''' unchanged.
    ''' </summary>
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassRoadPoint) Implements NetLibrary.InterfaceSqlCommonNew(Of WindowsControlLibrary.ClassRoadPoint).GetListFromReader
        Return NetLibrary.ModuleSql.GetListFromDataReader(Of ClassRoadPoint)(sqlConn, cmdTxt, tag)
    End Function
    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassRoadPoint Implements NetLibrary.InterfaceSqlCommonNew(Of WindowsControlLibrary.ClassRoadPoint).GetClassFromReader
        Return NetLibrary.ModuleSql.GetClassFromDataReader(Of ClassRoadPoint)(sqlConn, cmdTxt, tag)
    End Function
    Public Function GetClassFromReader(r As IDataReader) As ClassRoadPoint Implements NetLibrary.InterfaceSqlCommonNew(Of WindowsControlLibrary.ClassRoadPoint).GetClassFromReader
        Return NetLibrary.ModuleSql.GetClassFromDataReader(Of ClassRoadPoint)(r, "ClassRoadPointManager_ GetClassFromReader")
    End Function

    Public Function Insert(sqlCon As IDbConnection, t As ClassRoadPoint) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRoadPoint).Insert
        Dim r = t
        ' pointName is trimmed and each single quote doubled so it stays inside its SQL string
        ' literal, e.g. O'Hara becomes 'O''Hara'. The numeric fields go in unquoted, and
        ' createDate is stamped with Now rather than taken from the object.
        Dim cmdStr As String = String.Format("INSERT INTO roadPoint
                (pointName, roadSn, lng, lat, createDate,pointIndex)
VALUES   ('{0}',{1},{2},{3},'{4}',{5})", Trim(r.pointName).Replace("'", "''"), r.roadSn, r.lng, r.lat, Now, r.pointIndex)
        Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdStr)
    End Function

    Public Function Update(sqlCon As IDbConnection, t As ClassRoadPoint) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRoadPoint).Update
        Dim r = t
        ' Matches the row by sn and rewrites every column, resetting createDate to the current
        ' time; an updated point therefore comes first in GetLast's ordering.
        Dim cmdStr As String = String.Format("UPDATE  roadPoint
SET         pointName ='{0}', roadSn ={1}, lng ={2}, lat ={3}, createDate ='{4}',pointIndex={5} where sn={6}", Trim(r.pointName).Replace("'", "''"), r.roadSn, r.lng, r.lat, Now, r.pointIndex, r.sn)
        Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdStr)
    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassRoadPoint) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRoadPoint).Delete
        Dim cmdStr As String = String.Format("delete from   roadPoint where sn={0}", t.sn)
        Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdStr)
    End Function
    Public Function DeleteByFlag(sqlCon As IDbConnection, roadSn As Integer) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of WindowsControlLibrary.ClassRoadPoint).DeleteByFlag
        ' Removes every point of one road in a single statement; this is the interface's
        ' flag-based delete, with roadSn as the flag.
        Dim cmdStr As String = String.Format("delete from   roadPoint where roadSn={0}", roadSn)
        Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdStr)
    End Function


    Public Function GetListByRoadSn(sqlCon As IDbConnection, roadSn As Integer) As List(Of ClassRoadPoint)
        Dim cmdStr As String = String.Format("select * from   roadPoint where roadSn={0}", roadSn)
        Return GetListFromReader(sqlCon, cmdStr, "ClassRoadPointManager_ GetListByRoadSn")
    End Function
    ''' <summary>
    ''' Private interface implementations map the flag-based lookups, GetListByFlag to roadSn and
    ''' GetClassByFlag to the point's own sn.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, roadSn As Integer) As List(Of ClassRoadPoint) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRoadPoint).GetListByFlag
        Return GetListByRoadSn(sqlCon, roadSn)
    End Function

    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassRoadPoint
        Dim cmdStr As String = String.Format("select * from   roadPoint where sn={0}", sn)
        Return GetClassFromReader(sqlCon, cmdStr, "ClassRoadPointManager_ GetClassBySn")
    End Function
    Private Function GetClassByFlag(sqlCon As IDbConnection, sn As Integer) As ClassRoadPoint Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRoadPoint).GetClassByFlag
        Return GetClassBySn(sqlCon, sn)
    End Function
    Public Function GetLast(sqlCon As IDbConnection, roadSn As Integer) As ClassRoadPoint Implements NetLibrary.InterfaceSqlCommonNew(Of WindowsControlLibrary.ClassRoadPoint).GetLast
        ' Newest point of a road by createDate. Since Insert and Update both stamp Now, this is
        ' the point of that road written most recently.
        Dim cmdStr As String = String.Format("select top 1 * from   roadPoint where roadSn={0} order by createDate desc", roadSn)
        Return GetClassFromReader(sqlCon, cmdStr, "ClassRoadPointManager_ GetLast")
    End Function


    ''' <summary>
    ''' The whole table, with no filter.
    ''' </summary>
    Public Function GetAll(sqlConn As IDbConnection) As List(Of ClassRoadPoint)
        Dim cmdTxt As String = "select * from roadPoint"
        Return GetListFromReader(sqlConn, cmdTxt, "ClassRoadPointManager_ GetAll")
    End Function
End Class
''' <summary>
''' 路线点信息
''' </summary>
Public Class ClassRoadPoint
    Private pointIndexValue As Integer
    Public Property pointIndex() As Integer
        Get
            Return pointIndexValue
        End Get
        Set(ByVal value As Integer)
            pointIndexValue = value
        End Set
    End Property
    ''' <summary>
    ''' Row key used by Update, Delete and GetClassBySn; Insert does not write it.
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

    ''' <summary>
    ''' Defaults to an empty string; Insert and Update trim it before writing.
    ''' </summary>
    Private pointNameValue As String = ""
    Public Property pointName() As String
        Get
            Return pointNameValue
        End Get
        Set(ByVal value As String)
            pointNameValue = value
        End Set
    End Property

    ''' <summary>
    ''' Groups points by road and is the key for GetListByRoadSn, DeleteByFlag and GetLast.
    ''' </summary>
    Private roadSnValue As Integer
    Public Property roadSn() As Integer
        Get
            Return roadSnValue
        End Get
        Set(ByVal value As Integer)
            roadSnValue = value
        End Set
    End Property
    ''' <summary>
    ''' Decimal coordinates, written unquoted into the SQL text by Insert and Update.
    ''' </summary>
    Private lngValue As Decimal
    Public Property lng() As Decimal
        Get
            Return lngValue
        End Get
        Set(ByVal value As Decimal)
            lngValue = value
        End Set
    End Property

    Private latValue As Decimal
    Public Property lat() As Decimal
        Get
            Return latValue
        End Get
        Set(ByVal value As Decimal)
            latValue = value
        End Set
    End Property


    ''' <summary>
    ''' Defaults to the time the object is created, but Insert and Update ignore it and write the
    ''' current time.
    ''' </summary>
    Private createDateValue As Date = Now
    Public Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(ByVal value As Date)
            createDateValue = value
        End Set
    End Property
End Class
