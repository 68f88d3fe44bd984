' Stores and loads ClassTransPrice rows in the transPrice table by building SQL text and running
' it through the imported SqlExecuteNonQuery and SqlGetReader helpers. Most operations come in
' pairs. The overload that takes a connection string opens a connection, passes it to the overload
' that takes an IDbConnection, and disposes it when its Using block ends, so a caller that already
' holds an open connection can run several calls on it. Every row that is read is mapped by
' GetClassFromReader. Failures are logged through ClassMyLog and come back as -1 from writes and
' Nothing from reads instead of being thrown.
Imports NetLibrary
Imports CommonDll

''' <summary>
''' The sn column identifies a row for delete, update and single-row lookup, while the name-based
''' lookups select by centersn together with materialName.
''' </summary>
Public Class ClassTransPriceManager
    Implements InterfaceSqlCommon(Of ClassTransPrice)
#Region "删除"
    Public Function Delete(ByVal dbStr As String, t As ClassTransPrice) As Integer Implements InterfaceSqlCommon(Of ClassTransPrice).Delete
        Try
            ' Returning from inside the Using block still disposes the connection, and an
            ' exception while opening it lands in this Catch and gives -1.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)

                sqlCon.Open() '打开连接
                ' Errors inside the connection overload are caught and logged there, so they reach
                ' this caller as a returned -1 rather than as an exception.
                Return Delete(sqlCon, t)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTransPriceManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function Delete(ByVal sqlCon As IDbConnection, t As ClassTransPrice) As Integer Implements InterfaceSqlCommon(Of ClassTransPrice).Delete
        Try
            Dim sql As String
            ' Only t.sn decides which row is removed; the other properties of t play no part.
            sql = "delete from transPrice where sn=" & t.sn
            Return SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTransPriceManager_ Delete")
        End Try
        Return -1
    End Function
#End Region
#Region "通过sn类标示符获取某类实体类"
    Public Function GetClassByFlag(dbStr As String, sn As Integer) As ClassTransPrice Implements InterfaceSqlCommon(Of ClassTransPrice).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTransPriceManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByMaterialNameNotUse(dbStr As String, materialName As String) As ClassTransPrice Implements InterfaceSqlCommon(Of ClassTransPrice).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByMaterialNameNotUse(sqlCon, materialName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTransPriceManager_ GetClassByMaterialNameNotUse")
        End Try
        Return Nothing
    End Function

    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassTransPrice Implements InterfaceSqlCommon(Of ClassTransPrice).GetClassByFlag
        Try
            Dim sql As String = "select * from transPrice where sn=" & sn
            ' Returning inside the loop takes only the first row. With no matching row the loop
            ' never runs and Nothing is returned, the same value a failure gives.
            Using dr As IDataReader = SqlGetReader(sqlCon, sql, "ClassTransPriceManager_ GetClassBySn")
                While dr.Read
                    Return GetClassFromReader(dr)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTransPriceManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByMaterialNameNotUse(sqlCon As IDbConnection, materialName As String) As ClassTransPrice Implements InterfaceSqlCommon(Of ClassTransPrice).GetClassByFlag
        Return Nothing
    End Function


#End Region
#Region "从DataReader中获取某类实体类"
    ''' <summary>
    ''' Each column is read by name and converted implicitly to the property type. A missing column
    ''' or a value that will not convert throws, and that is logged and yields Nothing.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassTransPrice Implements InterfaceSqlCommon(Of ClassTransPrice).GetClassFromReader
        Try
            With r
                Dim t As ClassTransPrice
                t = New ClassTransPrice
                t.centersn = r("centersn")
                t.createdate = r("createdate")
                t.fstKmPrice = r("fstKmPrice")
                t.materialDensity = r("materialDensity")
                t.materialName = r("materialName")
                t.materialPrice = r("materialPrice")
                t.maxKmLimit = r("maxKmLimit")
                t.sn = r("sn")
                t.stepKmPrice = r("stepKmPrice")
                Return t
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTransPriceManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function


#End Region
#Region "通过centerSn,flag获取某类实体类的集合"

    Public Function GetListByFlag(ByVal dbStr As String, flag As Integer) As List(Of ClassTransPrice) Implements InterfaceSqlCommon(Of ClassTransPrice).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(ByVal dbStr As String, flag As String) As List(Of ClassTransPrice) Implements InterfaceSqlCommon(Of ClassTransPrice).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, flag As Integer) As List(Of ClassTransPrice) Implements InterfaceSqlCommon(Of ClassTransPrice).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, flag As String) As List(Of ClassTransPrice) Implements InterfaceSqlCommon(Of ClassTransPrice).GetListByFlag
        Return Nothing
    End Function


#End Region

#Region "插入"
    Public Function Insert(ByVal dbStr As String, t As ClassTransPrice) As Integer Implements InterfaceSqlCommon(Of ClassTransPrice).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)

                sqlCon.Open() '打开连接
                Return Insert(sqlCon, t)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTransPriceManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Insert(ByVal sqlCon As IDbConnection, t As ClassTransPrice) As Integer Implements InterfaceSqlCommon(Of ClassTransPrice).Insert
        Try
            With t
                Dim sql As String
                ' sn is not in the column list, and createDate is always the current time in
                ' invariant yyyy-MM-dd HH:mm:ss form, so t.sn and t.createdate are ignored here.
                ' materialName is trimmed and each single quote is doubled, so a'b is written as
                ' 'a''b'.
                sql = "INSERT INTO transPrice  (materialName, materialPrice, materialDensity, fstKmPrice, stepKmPrice, maxKmLimit, centersn, createDate)" & _
                        "  VALUES     ('" & Trim(t.materialName).Replace("'", "''") & "'," & .materialPrice & "," & .materialDensity & "," & .fstKmPrice & "," & .stepKmPrice & "," & .maxKmLimit & "," & .centersn & ",'" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "') "

                Return SqlExecuteNonQuery(sqlCon, sql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTransPriceManager_ Insert")
        End Try
        Return -1
    End Function


#End Region


#Region "更新"

    Public Function Update(ByVal dbStr As String, t As ClassTransPrice) As Integer Implements InterfaceSqlCommon(Of ClassTransPrice).Update
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)

                sqlCon.Open() '打开连接
                Return Update(sqlCon, t)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTransPriceManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal sqlCon As IDbConnection, t As ClassTransPrice) As Integer Implements InterfaceSqlCommon(Of ClassTransPrice).Update
        Try
            With t
                Dim sql As String
                ' Every column is rewritten from t for the row whose sn equals t.sn. Unlike
                ' Insert, createDate takes t.createdate, so a date loaded earlier is kept rather
                ' than reset to now.
                sql = "UPDATE    transPrice " & _
                       " SET materialName ='" & Trim(t.materialName).Replace("'", "''") & "', materialPrice =" & .materialPrice & ", materialDensity =" & .materialDensity & _
                       ", fstKmPrice =" & .fstKmPrice & ", stepKmPrice =" & .stepKmPrice & ", maxKmLimit =" & .maxKmLimit & ", centersn =" & .centersn & _
                       ", createDate ='" & .createdate & "' where sn=" & .sn

                Return SqlExecuteNonQuery(sqlCon, sql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTransPriceManager_ Update")
        End Try
        Return -1
    End Function

#End Region
    Public Function GetListByCentersn(ByVal dbStr As String, centersn As Integer, materialName As String) As List(Of ClassTransPrice)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)

                sqlCon.Open() '打开连接
                ' Because this overload also returns Nothing when the connection cannot be opened,
                ' callers must check for Nothing as well as for an empty list.
                Return GetListByCentersn(sqlCon, centersn, materialName)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTransPriceManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function
    Public Function GetListByCentersn(ByVal sqlCon As IDbConnection, centersn As Integer, materialName As String) As List(Of ClassTransPrice)
        Try
            Dim sql As String
            ' The % wildcards on both sides make this a substring match within one centre, so an
            ' empty materialName matches every row of that centre whose name is not null.
            sql = " select * from transPrice where centersn=" & centersn & " and materialName like '%" & Trim(materialName).Replace("'", "''") & "%'"
            Using dr As IDataReader = SqlGetReader(sqlCon, sql, "ClassTransPriceManager_ GetListByCentersn")
                Dim List As New List(Of ClassTransPrice)
                While (dr.Read)
                    Dim t As ClassTransPrice = GetClassFromReader(dr)
                    ' A row that fails to map is skipped rather than ending the read, so the list
                    ' holds only the rows that converted.
                    If t Is Nothing Then
                        Continue While
                    End If
                    List.Add(t)
                End While
                ' No matches gives an empty list, whereas Nothing means the query or the reader
                ' failed.
                Return List
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTransPriceManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByCentersn(dbStr As String, centersn As Integer, materialName As String) As ClassTransPrice
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByCentersn(sqlCon, centersn, materialName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTransPriceManager_ GetClassByCentersn")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByCentersn(sqlCon As IDbConnection, centersn As Integer, materialName As String) As ClassTransPrice
        Try
            ' Unlike GetListByCentersn this needs the exact trimmed name, and if several rows
            ' share the centre and name, only the first one the reader returns is used.
            Dim sql As String = " select * from transPrice where centersn=" & centersn & " and materialName = '" & Trim(materialName).Replace("'", "''") & "'"
            Using dr As IDataReader = SqlGetReader(sqlCon, sql, "ClassTransPriceManager_ GetClassByCentersn")
                While dr.Read
                    Return GetClassFromReader(dr)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTransPriceManager_ GetClassByCentersn")
        End Try
        Return Nothing
    End Function

#Region "根据编号删除"
    ''' <summary>
    ''' Removes a row by key alone, as Delete does, without needing a ClassTransPrice instance.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTransPrice).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)

                sqlCon.Open() '打开连接
                Return DeleteBySn(sqlCon, sn)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTransPriceManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    Public Function DeleteBySn(ByVal sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTransPrice).DeleteByFlag
        Try
            Dim sql As String
            sql = "delete from transPrice where sn=" & sn
            Return SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTransPriceManager_ DeleteBySn")
        End Try
        Return -1
    End Function
#End Region
End Class
