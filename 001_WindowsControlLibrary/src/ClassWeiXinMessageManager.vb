' Reads and writes rows of the weiXinMessage table as ClassWeiXinMessage objects, building each
' SQL statement as text and running it through ModuleSql. Operations come in pairs. The overload
' that takes a connection string opens a connection, calls the overload that takes an
' IDbConnection, and disposes the connection afterwards. Callers can therefore share one open
' connection across calls or let each call manage its own. Text values are trimmed and have single
' quotes doubled before going into quoted literals. Failures are logged through ClassMyLog and
' come back as -1 for commands or Nothing for queries.
Imports System
Imports NetLibrary
Imports System.Collections.Generic
Imports System.Data
Imports CommonDll

Public Class ClassWeiXinMessageManager
    Implements InterfaceSqlCommon(Of ClassWeiXinMessage)

    ''' <summary>
    ''' Maps one reader row to a message by column name. A missing column or a DBNull value makes a
    ''' conversion throw; the method then returns Nothing, and the list readers skip that row. isAck
    ''' must fit in a Byte before it becomes the enum.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassWeiXinMessage Implements InterfaceSqlCommon(Of ClassWeiXinMessage).GetClassFromReader
        Try
            Dim t As New ClassWeiXinMessage() With { _
                .ackContent = CStr(r("ackContent")), _
                .ackDate = CDate(r("ackDate")), _
                .acker = CStr(r("acker")), _
                .isAck = CType(CByte(r("isAck")), EnumWeiXinMessageIsAck), _
                .sendContent = CStr(r("sendContent")), _
                .sendDate = CDate(r("sendDate")), _
                .sender = CStr(r("sender")), _
                .sn = CInt(r("sn")), _
                .appID = CStr(r("appID")), _
                .msgType = CType(CInt(r("msgType")), EnumWeiXinMessageType), _
                .memo = CStr(r("memo")), _
                .infoType = CType(CInt(r("infoType")), EnumWeiXinInfoType) _
            }
            Return t
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassWeiXinMessageManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Text fields are trimmed and quote-doubled, and dates use the current culture's default text
    ''' form. isAck is written inside quotes, while msgType and infoType are bare numbers. sn is not
    ''' supplied. The return value is whatever ModuleSql.SqlExecuteNonQuery returns.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassWeiXinMessage) As Integer Implements InterfaceSqlCommon(Of ClassWeiXinMessage).Insert
        Try
            Dim p As ClassWeiXinMessage = t

            ' The enum values are copied to Integer so String.Format writes their numbers rather
            ' than their member names.
            Dim msgtype2 As Integer = p.msgType
            Dim isack2 As Integer = p.isAck
            Dim infotype As Integer = p.infoType
            Dim querystr As String = String.Format("INSERT INTO weiXinMessage " & vbCrLf & _
                                                   "                ( sender, sendContent, sendDate, isAck, ackContent, acker, ackDate,appID,msgType,memo,infoType) " & vbCrLf & _
                                                   "VALUES   ('{0}','{1}','{2}','{3}','{4}','{5}','{6}','{7}',{8},'{9}',{10})", Trim(p.sender).Replace("'", "''"), Trim(p.sendContent).Replace("'", "''"), p.sendDate, _
                                               isack2, Trim(p.ackContent).Replace("'", "''"), Trim(p.acker).Replace("'", "''"), p.ackDate, Trim(p.appID).Replace("'", "''"), msgtype2, Trim(p.memo).Replace("'", "''"), infotype)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, querystr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassWeiXinMessageManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returning from inside Using still disposes the connection. The -1 result also covers a
    ''' failure to open it.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassWeiXinMessage) As Integer Implements InterfaceSqlCommon(Of ClassWeiXinMessage).Insert
        Try
            Using conn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                conn.Open()
                Return Insert(conn, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassWeiXinMessageManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Takes only ackContent, acker and memo from t, and matches the row by t.sn. isAck is always
    ''' set to 1 and ackDate to the current time; t.isAck and t.ackDate are not used.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassWeiXinMessage) As Integer Implements InterfaceSqlCommon(Of ClassWeiXinMessage).Update
        Try
            Dim p As ClassWeiXinMessage = t
            Dim AckedFlag As Integer = 1
            Dim queryStr As String = String.Format("UPDATE  weiXinMessage " & vbCrLf & " SET  isAck ='{0}', ackContent ='{1}', acker ='{2}', ackDate ='{3}',memo='{5}' where sn={4}", AckedFlag, Trim(p.ackContent).Replace("'", "''"), Trim(p.acker).Replace("'", "''"), Now, p.sn, Trim(p.memo).Replace("'", "''"))
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, queryStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassWeiXinMessageManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Same open, delegate and dispose pattern as Insert(dbStr, t).
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassWeiXinMessage) As Integer Implements InterfaceSqlCommon(Of ClassWeiXinMessage).Update
        Try
            Using conn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                conn.Open()
                Return Update(conn, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassWeiXinMessageManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Only t.sn is used; every other field of t plays no part.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassWeiXinMessage) As Integer Implements InterfaceSqlCommon(Of ClassWeiXinMessage).Delete
        Try
            Dim queryStr As String = String.Format("delete from weiXinMessage where sn={0}", t.sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, queryStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassWeiXinMessageManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function Delete(dbStr As String, t As ClassWeiXinMessage) As Integer Implements InterfaceSqlCommon(Of ClassWeiXinMessage).Delete
        Try
            Using conn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                conn.Open()
                Return Delete(conn, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassWeiXinMessageManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Fills the DeleteByFlag slot by deleting the row whose sn is given, through DeleteBySn on a
    ''' freshly opened connection.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassWeiXinMessage).DeleteByFlag
        Try
            Using conn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                conn.Open()
                Return DeleteBySn(conn, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassWeiXinMessageManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    Public Function DeleteBySn(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassWeiXinMessage).DeleteByFlag
        Try
            Dim queryStr As String = String.Format("delete from weiXinMessage where sn={0}", sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, queryStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassWeiXinMessageManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates; returns Nothing if opening or reading fails.
    ''' </summary>
    Public Function GetListByIsAckedNotUse(dbStr As String, isAcked As Integer) As List(Of ClassWeiXinMessage) Implements InterfaceSqlCommon(Of ClassWeiXinMessage).GetListByFlag
        Try
            Using conn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                conn.Open()
                Return GetListByIsAckedNotUse(conn, isAcked)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassWeiXinMessageManager_ GetListByIsAckedNotUse")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' isAcked is compared as a raw number. The result is an empty list when no row matches and
    ''' Nothing only on failure; rows that fail to map are skipped.
    ''' </summary>
    Public Function GetListByIsAckedNotUse(sqlCon As IDbConnection, isAcked As Integer) As List(Of ClassWeiXinMessage) Implements InterfaceSqlCommon(Of ClassWeiXinMessage).GetListByFlag
        Try
            Dim querystr As String = String.Format("select * from weiXinMessage where isAck={0}", isAcked)
            Dim results As New List(Of ClassWeiXinMessage)()
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, querystr, "ClassWeiXinMessageManager_ GetListByIsAckedNotUse")
                While r.Read()
                    Dim t As ClassWeiXinMessage = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        results.Add(t)
                    End If
                End While
            End Using
            Return results
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassWeiXinMessageManager_ GetListByIsAcked")
        End Try
        Return Nothing
    End Function

    Public Function GetListBy(dbStr As String, isAcked As EnumWeiXinMessageIsAck, appID As String, msgType As EnumWeiXinMessageType, startDate As DateTime, endDate As DateTime, infoType As EnumWeiXinInfoType, sender As String) As List(Of ClassWeiXinMessage)
        Try
            Using conn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                conn.Open()
                Return GetListBy(conn, isAcked, appID, msgType, startDate, endDate, infoType, sender)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassWeiXinMessageManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a filter of AND-joined conditions. appID and infoType are always filtered. isAck and
    ''' msgType are filtered only when not the 所有 member. The sendDate range, inclusive at both
    ''' ends, applies only when the two dates differ. sender is filtered only when it is non-blank
    ''' after trimming.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, isAcked As EnumWeiXinMessageIsAck, appID As String, msgType As EnumWeiXinMessageType, startDate As DateTime, endDate As DateTime, infoType As EnumWeiXinInfoType, sender As String) As List(Of ClassWeiXinMessage)
        Try
            Dim querystr As String = String.Format("select * from weiXinMessage where  appID='{0}'", Trim(appID).Replace("'", "''"))


            Dim querydic As New List(Of String)()
            If (isAcked <> EnumWeiXinMessageIsAck.所有) Then
                Dim isack2 As Integer = CInt(isAcked)
                querydic.Add(String.Format(" isAck={0} ", isack2))
            End If
            If msgType <> EnumWeiXinMessageType.所有 Then
                Dim msgtype2 As Integer = CInt(msgType)
                querydic.Add(String.Format(" msgType={0} ", msgtype2))
            End If
            ' Passing equal start and end dates switches the date filter off rather than matching
            ' that exact moment.
            If startDate <> endDate Then
                querydic.Add(String.Format(" sendDate>='{0}' and sendDate<='{1}' ", startDate, endDate))
            End If
            ' Because this infoType condition is always added, querydic is never empty, so the
            ' join below never leaves a dangling "and".
            Dim infotype2 As Integer = CInt(infoType)
            querydic.Add(String.Format(" infoType={0} ", infotype2))
            ' Trim turns a Nothing sender into an empty string, so Nothing counts as blank and
            ' adds no condition.
            sender = Trim(sender)
            If sender.Length > 0 Then
                querydic.Add(String.Format(" sender='{0}' ", sender.Replace("'", "''")))
            End If

            ' Example: appID "a", an isAcked with value 1, msgType 所有, equal dates, infoType 2 and
            ' a blank sender give "select * from weiXinMessage where  appID='a' and  isAck=1  and
            ' infoType=2 ".
            querystr = String.Format("{0} and {1}", querystr, String.Join(" and ", querydic))
            Dim results As New List(Of ClassWeiXinMessage)()
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, querystr, "ClassWeiXinMessageManager_ GetListBy")
                While r.Read()
                    Dim t As ClassWeiXinMessage = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        results.Add(t)
                    End If
                End While
            End Using
            Return results
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassWeiXinMessageManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(dbStr As String, flag As String) As System.Collections.Generic.List(Of ClassWeiXinMessage) Implements InterfaceSqlCommon(Of ClassWeiXinMessage).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(sqlCon As System.Data.IDbConnection, flag As String) As System.Collections.Generic.List(Of ClassWeiXinMessage) Implements InterfaceSqlCommon(Of ClassWeiXinMessage).GetListByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(dbStr As String, flag As String) As ClassWeiXinMessage Implements InterfaceSqlCommon(Of ClassWeiXinMessage).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(sqlCon As System.Data.IDbConnection, flag As String) As ClassWeiXinMessage Implements InterfaceSqlCommon(Of ClassWeiXinMessage).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates the sn lookup; Nothing on any failure.
    ''' </summary>
    Public Function GetClassBySn(dbStr As String, sn As Integer) As ClassWeiXinMessage Implements InterfaceSqlCommon(Of ClassWeiXinMessage).GetClassByFlag
        Try
            Using conn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                conn.Open()
                Return GetClassBySn(conn, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassWeiXinMessageManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Only the first matching row is read, because the loop returns on its first pass. Nothing
    ''' comes back when no row matches or mapping fails.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassWeiXinMessage Implements InterfaceSqlCommon(Of ClassWeiXinMessage).GetClassByFlag
        Try
            Dim querystr As String = String.Format("select * from weiXinMessage where sn={0}", sn)

            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, querystr, "ClassWeiXinMessageManager_ GetClassBySn")
                While r.Read()
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassWeiXinMessageManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function


End Class
