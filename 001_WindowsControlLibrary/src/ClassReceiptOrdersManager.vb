' Reads and writes rows of the ReceiptOrders table for ClassReceiptOrders objects, building SQL
' text in which every string value is quoted through SqlText. Most operations come as a pair. The
' overload taking a connection string opens a connection, calls the overload taking an open
' IDbConnection, and disposes the connection when that returns, so callers who want to share one
' open connection use the second overload. Single-row reads, updates and deletes match rows by
' docNumber, and every row-to-object mapping goes through GetClassFromReader. Failures are logged
' through ClassMyLog and reported as -1 for writes or Nothing for reads.
Imports System.Data.SqlClient
Imports CommonDll
Imports NetLibrary
Imports System.Data

Public Class ClassReceiptOrdersManager
    Implements InterfaceSqlCommon(Of ClassReceiptOrders)

    ''' <summary>
    ''' Trims the value and doubles each single quote so it can sit inside a '...' literal; for
    ''' example " O'Neil " becomes O''Neil. VB's Trim turns Nothing into an empty string, so a
    ''' Nothing property is written as ''.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        Return Trim(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Opens its own connection from dbStr, and Using disposes it even on the Return path. The
    ''' inner overload logs and absorbs its own errors, so this catch mainly sees failures to create
    ''' or open the connection; either way the result is -1.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassReceiptOrders) As Integer Implements InterfaceSqlCommon(Of ClassReceiptOrders).Delete
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The caller's connection must already be open and is left open. Deletes every row whose
    ''' docNumber equals the trimmed, quote-escaped value and returns what
    ''' ModuleSql.SqlExecuteNonQuery returns; -1 means an exception was logged.
    ''' </summary>
    Public Function Delete(sqlCon As System.Data.IDbConnection, t As ClassReceiptOrders) As Integer Implements InterfaceSqlCommon(Of ClassReceiptOrders).Delete
        Try
            Dim sqlStr As String = "delete from ReceiptOrders where docNumber='" & SqlText(t.docNumber) & "'"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function DeleteByFlag(dbStr As String, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassReceiptOrders).DeleteByFlag

    End Function

    Public Function DeleteByFlagNotUse(sqlCon As System.Data.IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassReceiptOrders).DeleteByFlag

    End Function

    Public Function GetClassByFlag(dbStr As String, flag As Integer) As ClassReceiptOrders Implements InterfaceSqlCommon(Of ClassReceiptOrders).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(sqlCon As System.Data.IDbConnection, flag As Integer) As ClassReceiptOrders Implements InterfaceSqlCommon(Of ClassReceiptOrders).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Follows the same open, delegate and dispose pattern as Delete. It returns Nothing both when
    ''' no row matches and when anything fails, so the result alone cannot tell the two apart.
    ''' </summary>
    Public Function GetClassByDocNumber(dbStr As String, docNumber As String) As ClassReceiptOrders Implements InterfaceSqlCommon(Of ClassReceiptOrders).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetClassByDocNumber(sqlCon, docNumber)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersManager_ GetClassByDocNumber")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first matching row, because the While body returns on the first successful Read.
    ''' Any further rows with the same docNumber are ignored, and an empty result falls through to
    ''' Nothing. The reader is disposed by Using before the value reaches the caller.
    ''' </summary>
    Public Function GetClassByDocNumber(sqlCon As System.Data.IDbConnection, docNumber As String) As ClassReceiptOrders Implements InterfaceSqlCommon(Of ClassReceiptOrders).GetClassByFlag
        Try
            Dim sqlStr As String = "select * from ReceiptOrders where docNumber='" & SqlText(docNumber) & "'"
            Using r As System.Data.IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassReceiptOrdersManager_ GetClassByDocNumber")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersManager_ GetClassByDocNumber")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The reader must already be positioned on a row by Read. Maps that row to a new object by
    ''' column name, trimming text columns and relying on implicit conversion from r.Item's Object
    ''' for dates and bytes. When a conversion fails, such as a NULL in a trimmed text column, the
    ''' exception is logged and Nothing is returned for that row.
    ''' </summary>
    Public Function GetClassFromReader(r As System.Data.IDataReader) As ClassReceiptOrders Implements InterfaceSqlCommon(Of ClassReceiptOrders).GetClassFromReader
        Try
            Return New ClassReceiptOrders With {
            .createDate = r.Item("createDate"),
            .docNumber = Trim(r.Item("docNumber")),
            .memo = Trim(r.Item("memo")),
            .msgType = r.Item("msgType"),
            .photoName = Trim(r.Item("photoName")),
            .reviewDate = r.Item("reviewDate"),
            .reviewMan = Trim(r.Item("reviewMan")),
            .reviewStatus = r.Item("reviewStatus"),
            .reviewSuggestion = Trim(r.Item("reviewSuggestion")),
            .simCard = Trim(r.Item("simCard")),
            .uploadMan = Trim(r.Item("uploadMan")),
            .uploadTime = r.Item("uploadTime")
            }
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Treats the interface's flag as a reviewStatus value and forwards to
    ''' GetListByReviewStatusNoLimit on a freshly opened connection. Nothing signals failure, while
    ''' no matching rows give an empty list.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, reviewStatus As Integer) As List(Of ClassReceiptOrders) Implements InterfaceSqlCommon(Of ClassReceiptOrders).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetListByReviewStatusNoLimit(sqlCon, reviewStatus)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersManager_ GetListByReviewStatusNoLimit")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' reviewStatus is an Integer, so it is concatenated without quotes; for reviewStatus 2 the
    ''' query ends in where reviewStatus=2. All matching rows are read with no limit. Rows that
    ''' GetClassFromReader could not map are skipped rather than ending the read, and Nothing comes
    ''' back only after a caught exception.
    ''' </summary>
    Public Function GetListByReviewStatusNoLimit(sqlCon As System.Data.IDbConnection, reviewStatus As Integer) As List(Of ClassReceiptOrders) Implements InterfaceSqlCommon(Of ClassReceiptOrders).GetListByFlag
        Try
            Dim sqlStr As String = "select * from ReceiptOrders where reviewStatus=" & reviewStatus
            Using r As System.Data.IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassReceiptOrdersManager_ GetListByReviewStatusNoLimit")
                Dim li As New List(Of ClassReceiptOrders)
                While r.Read
                    Dim cInstance As ClassReceiptOrders = GetClassFromReader(r)
                    If cInstance IsNot Nothing Then
                        li.Add(cInstance)
                    End If
                End While
                Return li
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersManager_ GetListByReviewStatusNoLimit")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and forwards to the connection overload. Nothing means failure; an empty
    ''' list means no rows for that uploader.
    ''' </summary>
    Public Function GetListByUploadMan(dbStr As String, uploadMan As String) As List(Of ClassReceiptOrders) Implements InterfaceSqlCommon(Of ClassReceiptOrders).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetListByUploadMan(sqlCon, uploadMan)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersManager_ GetListByUploadMan")
        End Try
        Return Nothing
    End Function

    Public Function GetListByUploadMan(sqlCon As System.Data.IDbConnection, uploadMan As String) As List(Of ClassReceiptOrders) Implements InterfaceSqlCommon(Of ClassReceiptOrders).GetListByFlag
        Try
            ' uploadMan is trimmed and quote-escaped through SqlText before it is compared with
            ' the column.
            Dim sqlStr As String = "select * from ReceiptOrders where uploadMan='" & SqlText(uploadMan) & "'"
            Using r As System.Data.IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassReceiptOrdersManager_ GetListByUploadMan")
                Dim li As New List(Of ClassReceiptOrders)
                While r.Read
                    Dim cInstance As ClassReceiptOrders = GetClassFromReader(r)
                    If cInstance IsNot Nothing Then
                        li.Add(cInstance)
                    End If
                End While
                Return li
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersManager_ GetListByUploadMan")
        End Try
        Return Nothing
    End Function

    Public Function Insert(dbStr As String, t As ClassReceiptOrders) As Integer Implements InterfaceSqlCommon(Of ClassReceiptOrders).Insert
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Writes one INSERT in which text values are quoted through SqlText and msgType and
    ''' reviewStatus go in unquoted. Dates are formatted as the current culture's default DateTime
    ''' text inside quotes, which the database must be able to parse. createDate is always the local
    ''' time Now at insert, not t.createDate. A reviewStatus that CByte cannot convert, such as 300,
    ''' throws, and the catch turns that into -1.
    ''' </summary>
    Public Function Insert(sqlCon As System.Data.IDbConnection, t As ClassReceiptOrders) As Integer Implements InterfaceSqlCommon(Of ClassReceiptOrders).Insert
        Try
            With t
                Dim sqlStr As String = String.Format("INSERT INTO ReceiptOrders(docNumber, simCard, photoName, uploadTime, uploadMan, createDate, memo, msgType, reviewMan, reviewDate, reviewSuggestion, reviewStatus) VALUES ('{0}','{1}','{2}','{3}','{4}','{5}','{6}',{7},'{8}','{9}','{10}',{11})",
                                                SqlText(.docNumber), SqlText(.simCard), SqlText(.photoName), .uploadTime, SqlText(.uploadMan), Now, SqlText(.memo), .msgType, SqlText(.reviewMan), .reviewDate, SqlText(.reviewSuggestion), CByte(.reviewStatus))
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection for a single Update; the connection overload decides what is written.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassReceiptOrders) As Integer Implements InterfaceSqlCommon(Of ClassReceiptOrders).Update
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Overwrites every column except docNumber, which only selects the row. The object must
    ''' therefore carry complete values, because an untouched property such as an empty memo
    ''' replaces what was stored. Unlike Insert, this writes createDate from the object. If no row
    ''' has that docNumber, nothing changes. Quoting, date text and the CByte rule are the same as
    ''' in Insert.
    ''' </summary>
    Public Function Update(sqlCon As System.Data.IDbConnection, t As ClassReceiptOrders) As Integer Implements InterfaceSqlCommon(Of ClassReceiptOrders).Update
        Try
            With t
                Dim sqlStr As String = String.Format("UPDATE    ReceiptOrders " &
                                            " SET simCard ='{0}', photoName ='{1}', uploadTime ='{2}', uploadMan ='{3}', createDate ='{4}'," &
                                             " memo ='{5}', msgType ={6}, reviewMan ='{7}', reviewDate ='{8}', reviewSuggestion ='{9}', reviewStatus ={10}" &
                                             " where docNumber='{11}' ",
                                             SqlText(.simCard), SqlText(.photoName), .uploadTime, SqlText(.uploadMan), .createDate,
                                             SqlText(.memo), .msgType, SqlText(.reviewMan), .reviewDate, SqlText(.reviewSuggestion), CByte(.reviewStatus), SqlText(.docNumber))
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' This wrapper opens its own connection for the review-only update and is not one of the
    ''' interface members.
    ''' </summary>
    Public Function UpdateReviewInfo(dbStr As String, t As ClassReceiptOrders) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.UpdateReviewInfo(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersManager_ UpdateReviewInfo")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Changes only reviewMan, reviewDate, reviewSuggestion and reviewStatus on the row with this
    ''' docNumber, leaving upload data and createDate as stored. The object therefore needs only
    ''' docNumber and the review members filled in.
    ''' </summary>
    Public Function UpdateReviewInfo(sqlCon As System.Data.IDbConnection, t As ClassReceiptOrders) As Integer
        Try
            With t
                Dim sqlStr As String = String.Format("UPDATE    ReceiptOrders " &
                                            " SET reviewMan ='{0}', reviewDate ='{1}', reviewSuggestion ='{2}', reviewStatus ={3}" &
                                             " where docNumber='{4}' ",
                                             SqlText(.reviewMan), .reviewDate, SqlText(.reviewSuggestion), CByte(.reviewStatus), SqlText(.docNumber))
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersManager_ UpdateReviewInfo")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection and forwards to the re-upload overload.
    ''' </summary>
    Public Function UpdateReUploadPhoto(dbStr As String, t As ClassReceiptOrders) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.UpdateReUploadPhoto(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersManager_ UpdateReUploadPhoto")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites the upload side of the row (simCard, photoName, uploadTime, uploadMan, createDate,
    ''' memo, msgType) and leaves the review columns as stored, the counterpart of UpdateReviewInfo.
    ''' createDate is taken from the object here, so it is written unchanged unless the caller sets
    ''' it first.
    ''' </summary>
    Public Function UpdateReUploadPhoto(sqlCon As System.Data.IDbConnection, t As ClassReceiptOrders) As Integer
        Try
            With t
                Dim sqlStr As String = String.Format("UPDATE    ReceiptOrders " &
                                            " SET simCard ='{0}', photoName ='{1}', uploadTime ='{2}', uploadMan ='{3}', createDate ='{4}'," &
                                             " memo ='{5}', msgType ={6}" &
                                             " where docNumber='{7}' ",
                                             SqlText(.simCard), SqlText(.photoName), .uploadTime, SqlText(.uploadMan), .createDate,
                                             SqlText(.memo), .msgType, SqlText(.docNumber))
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassReceiptOrdersManager_ UpdateReUploadPhoto")
        End Try
        Return -1
    End Function


End Class

''' <summary>
''' Adds the upload-side fields and a list of ClassReceiptOrdersRecord items to the inherited
''' docNumber and review members. ClassReceiptOrdersManager reads and writes these properties column
''' by column.
''' </summary>
Public Class ClassReceiptOrders
    Inherits ClassReceiptOrdersRecord

    ''' <summary>
    ''' Returns a new base-class record holding only docNumber and the four review members. The
    ''' upload fields and roList are not carried over.
    ''' </summary>
    Public Function ToReceiptOrdersRecord() As ClassReceiptOrdersRecord
        Return New ClassReceiptOrdersRecord With {
            .docNumber = Me.docNumber,
            .reviewDate = Me.reviewDate,
            .reviewMan = Me.reviewMan,
            .reviewStatus = Me.reviewStatus,
            .reviewSuggestion = Me.reviewSuggestion
        }
    End Function


    ''' <summary>
    ''' Backing fields for the upload-side properties, given their starting values by the
    ''' constructor.
    ''' </summary>
    Private msgTypeValue As Byte
    Private memoValue As String
    Private createDateValue As DateTime
    Private uploadManValue As String
    Private uploadTimeValue As DateTime
    Private photoNameValue As String
    Private simCardValue As String

    ''' <summary>
    ''' Starts as an empty list so items can be added without a null check. The roList setter can
    ''' replace it with another list or with Nothing.
    ''' </summary>
    Private roListValue As New List(Of ClassReceiptOrdersRecord)

    ''' <summary>
    ''' Sets each upload-side string to an empty string, both timestamps to the moment of
    ''' construction and msgType to 0, so these properties hold no Nothing strings until a caller
    ''' assigns one.
    ''' </summary>
    Sub New()
        simCard = ""
        photoName = ""
        uploadMan = ""
        uploadTime = Now()
        createDate = Now()
        memo = ""
        msgType = 0
    End Sub

    ''' <summary>
    ''' msgType is a Byte, so the manager writes it unquoted as a number, for example msgType=3.
    ''' </summary>
    Public Property msgType() As Byte
        Get
            Return Me.msgTypeValue
        End Get
        Set(ByVal value As Byte)
            Me.msgTypeValue = value
        End Set
    End Property


    Public Property memo() As String
        Get
            Return Me.memoValue
        End Get
        Set(ByVal value As String)
            Me.memoValue = value
        End Set
    End Property

    ''' <summary>
    ''' Insert ignores this value and stores the current time, while Update and UpdateReUploadPhoto
    ''' write it as held here.
    ''' </summary>
    Public Property createDate() As DateTime
        Get
            Return Me.createDateValue
        End Get
        Set(ByVal value As DateTime)
            Me.createDateValue = value
        End Set
    End Property

    Public Property uploadMan() As String
        Get
            Return Me.uploadManValue
        End Get
        Set(ByVal value As String)
            Me.uploadManValue = value
        End Set
    End Property

    Public Property uploadTime() As DateTime
        Get
            Return Me.uploadTimeValue
        End Get
        Set(ByVal value As DateTime)
            Me.uploadTimeValue = value
        End Set
    End Property

    Public Property photoName() As String
        Get
            Return Me.photoNameValue
        End Get
        Set(ByVal value As String)
            Me.photoNameValue = value
        End Set
    End Property

    Public Property simCard() As String
        Get
            Return Me.simCardValue
        End Get
        Set(ByVal value As String)
            Me.simCardValue = value
        End Set
    End Property


    ''' <summary>
    ''' The getter hands out the same list instance stored in roListValue, so items added through
    ''' the returned list are seen by this object.
    ''' </summary>
    Public Property roList As List(Of ClassReceiptOrdersRecord)
        Get
            Return Me.roListValue
        End Get
        Set(ByVal value As List(Of ClassReceiptOrdersRecord))
            Me.roListValue = value
        End Set
    End Property

End Class
