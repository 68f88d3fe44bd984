' Stores and loads mail-sending settings in the MailSetting table, and defines ClassMailSetting,
' the object each row maps to. Insert, Delete, Update and Get each come as a pair: the
' connection-string overload opens a connection, passes it to the IDbConnection overload and
' disposes it, and the IDbConnection overload runs the SQL on a connection the caller has already
' opened. Failures are logged through ClassMyLog and returned as -1 for the row-count methods or
' Nothing for the list methods, not thrown. Recipients are stored as one comma-separated string
' through mailToString. The two send timers are comma-separated strings that SendTimer1List and
' SendTimer2List parse into integer lists.
Imports System.Data.SqlClient
Imports NetLibrary.ModuleSql
Imports CommonDll

Public Class ClassMailSettingManager
    ''' <summary>
    ''' Returns the affected row count from the connection overload, or -1 if the connection fails
    ''' to open; the connection overload also returns -1 on its own failures.
    ''' </summary>
    Public Function InsertMailSettings(dbStr As String, cms As ClassMailSetting) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return InsertMailSettings(sqlCon, cms)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertMailSettings")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Expects sqlCon to be open already. Text fields are trimmed and CR LF pairs are removed from
    ''' the recipient string before binding. sn and createDate are not written, so the table
    ''' supplies their values.
    ''' </summary>
    Public Function InsertMailSettings(sqlCon As IDbConnection, cms As ClassMailSetting) As Integer
        Try
            With cms
                Dim sqlStr = "INSERT INTO MailSetting (sendTimer1, smtpServer, smtpPort, smtpUsername, smtpUserPass, mailFrom, mailToList, sendTimer2)" _
                    & "VALUES (@sendTimer1, @smtpServer, @smtpPort, @smtpUsername, @smtpUserPass, @mailFrom, @mailToList, @sendTimer2)"

                Using cmd As IDbCommand = sqlCon.CreateCommand()
                    cmd.CommandText = sqlStr
                    AddParameter(cmd, "@sendTimer1", .sendTimer1)
                    AddParameter(cmd, "@smtpServer", Trim(.smtpServer))
                    AddParameter(cmd, "@smtpPort", .smtpPort)
                    AddParameter(cmd, "@smtpUsername", Trim(.smtpUsername))
                    AddParameter(cmd, "@smtpUserPass", Trim(.smtpUserPass))
                    AddParameter(cmd, "@mailFrom", Trim(.mailFrom))
                    AddParameter(cmd, "@mailToList", .mailToString.Replace(vbCrLf, ""))
                    AddParameter(cmd, "@sendTimer2", .sendTimer2)
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertMailSettings")
        End Try
        Return -1
    End Function

    Public Function DeleteMailSettings(dbStr As String, cms As ClassMailSetting) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteMailSettings(sqlCon, cms)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteMailSettings")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Selects the row by sn alone, which is concatenated into the SQL text; every other field of
    ''' cms is ignored.
    ''' </summary>
    Public Function DeleteMailSettings(sqlCon As IDbConnection, cms As ClassMailSetting) As Integer
        Try
            With cms
                Dim sqlStr = " delete from mailSetting where sn=" & .sn

                Return SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteMailSettings")
        End Try
        Return -1
    End Function

    Public Function UpdateMailSettings(dbStr As String, cms As ClassMailSetting) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateMailSettings(sqlCon, cms)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateMailSettings")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites every column except sn and createDate in the row whose sn matches, so a result of 0
    ''' means no row had that sn. Unlike the insert, string values are bound without Trim; only the
    ''' recipient string has CR LF removed.
    ''' </summary>
    Public Function UpdateMailSettings(sqlCon As IDbConnection, cms As ClassMailSetting) As Integer
        Try
            With cms
                Dim sqlStr = "UPDATE MailSetting SET  sendTimer1 =@sendTimer1, smtpServer =@smtpServer, smtpPort =@smtpPort, smtpUsername =@smtpUsername, smtpUserPass =@smtpUserPass, mailFrom =@mailFrom, mailToList =@mailToList ,sendTimer2=@sendTimer2 where sn=@sn"

                Using cmd As IDbCommand = sqlCon.CreateCommand()
                    cmd.CommandText = sqlStr
                    AddParameter(cmd, "@sendTimer1", .sendTimer1)
                    AddParameter(cmd, "@smtpServer", .smtpServer)
                    AddParameter(cmd, "@smtpPort", .smtpPort)
                    AddParameter(cmd, "@smtpUsername", .smtpUsername)
                    AddParameter(cmd, "@smtpUserPass", .smtpUserPass)
                    AddParameter(cmd, "@mailFrom", .mailFrom)
                    AddParameter(cmd, "@mailToList", .mailToString.Replace(vbCrLf, ""))
                    AddParameter(cmd, "@sendTimer2", .sendTimer2)
                    AddParameter(cmd, "@sn", .sn)
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateMailSettings")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' A Nothing value is bound as an empty string, so a string property left unset is sent as ''.
    ''' </summary>
    Private Shared Sub AddParameter(cmd As IDbCommand, name As String, value As Object)
        Dim p As IDbDataParameter = cmd.CreateParameter()
        p.ParameterName = name
        p.Value = If(value, String.Empty)
        cmd.Parameters.Add(p)
    End Sub

    ''' <summary>
    ''' Nothing means the connection or the query failed. An empty list means the table has no rows.
    ''' </summary>
    Public Function GetMailSettings(dbStr As String) As List(Of ClassMailSetting)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetMailSettings(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetMailSettings")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads every row with no filter or ordering. Rows that GetMailSettingFromReader cannot
    ''' convert come back as Nothing and are skipped, so the list can hold fewer items than the
    ''' table.
    ''' </summary>
    Public Function GetMailSettings(sqlCon As IDbConnection) As List(Of ClassMailSetting)
        Try
            Dim sqlCmdStr As String = "SELECT sn, sendTimer1, smtpServer, smtpPort, smtpUsername, smtpUserPass, mailFrom, mailToList, createDate ,sendTimer2 from dbo.MailSetting"
            Dim retList As New List(Of ClassMailSetting)
            Using sdr As IDataReader = SqlGetReader(sqlCon, sqlCmdStr, "GetMailSettings:" & sqlCmdStr)
                While sdr.Read

                    Dim MailSetting = GetMailSettingFromReader(sdr)
                    If Not MailSetting Is Nothing Then retList.Add(MailSetting)
                End While
            End Using
            Return retList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetMailSettings")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Maps one row by column name through late binding. A DBNull or an unconvertible value in any
    ''' column throws, is logged, and makes this return Nothing for that row.
    ''' </summary>
    Public Function GetMailSettingFromReader(ByVal r As IDataReader) As ClassMailSetting
        Try
            Dim MailSetting As New ClassMailSetting
            With MailSetting
                .createDate = r("createDate")
                .mailFrom = r("mailFrom")
                ' The mailToString setter splits this text on commas into mailToList, so removing
                ' CR LF here keeps line breaks out of the addresses.
                .mailToString = r("mailToList").Replace(vbCrLf, "")
                .sendTimer1 = r("sendTimer1")
                .smtpPort = r("smtpPort")
                .smtpServer = r("smtpServer")
                .smtpUsername = r("smtpUsername")
                .smtpUserPass = r("smtpUserPass")

                .sn = r("sn")
                .sendTimer2 = r("sendTimer2")

            End With

            Return MailSetting
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetMailSettingFromReader")
        End Try
        Return Nothing
    End Function

End Class

Public Class ClassMailSetting
    Private sendTimer1Value As String
    Public Property sendTimer1() As String
        Get
            Return sendTimer1Value
        End Get
        Set(ByVal value As String)
            sendTimer1Value = value
        End Set
    End Property
    Private createDateValue As Date = Now()
    Public Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(ByVal value As Date)
            createDateValue = value
        End Set
    End Property


    ''' <summary>
    ''' The setter of mailToString clears and refills this same list in place, so any reference to
    ''' it taken earlier also sees the new recipients.
    ''' </summary>
    Private mailToListValue As New List(Of String)
    ''' <summary>
    ''' 邮件接受者列表
    ''' </summary>
    Public Property mailToList() As List(Of String)
        Get
            Return mailToListValue
        End Get
        Set(ByVal value As List(Of String))
            mailToListValue = value
        End Set
    End Property

    ''' <summary>
    ''' 邮件接收者集合字符串,以逗号(,)分隔
    ''' </summary>
    Public Property mailToString() As String
        Get
            ' Puts a comma before each non-empty entry and then drops the first character. For
            ' entries a, '' and b, r becomes ',a,b' and the result is 'a,b'. An empty list gives
            ' ''.
            Dim r As String = ""
            For Each s As String In mailToList
                If (s.Length > 0) Then r &= "," & s

            Next
            If r.Length > 0 Then r = Right(r, r.Length - 1)
            Return r
        End Get
        Set(ByVal value As String)
            ' Keeps the non-empty pieces without trimming them: 'x,,y' gives x and y, while 'x, y'
            ' keeps the leading space on ' y'.
            Dim ss = value.Split(",")
            mailToList.Clear()
            For Each s As String In ss
                If (s.Length > 0) Then mailToList.Add(s)

            Next
        End Set
    End Property

    Private mailFromValue As String
    Public Property mailFrom() As String
        Get
            Return mailFromValue
        End Get
        Set(ByVal value As String)
            mailFromValue = value
        End Set
    End Property

    Private smtpUserPassValue As String
    Public Property smtpUserPass() As String
        Get
            Return smtpUserPassValue
        End Get
        Set(ByVal value As String)
            smtpUserPassValue = value
        End Set
    End Property

    Private smtpUsernameValue As String
    Public Property smtpUsername() As String
        Get
            Return smtpUsernameValue
        End Get
        Set(ByVal value As String)
            smtpUsernameValue = value
        End Set
    End Property

    Private smtpPortValue As Integer
    Public Property smtpPort() As Integer
        Get
            Return smtpPortValue
        End Get
        Set(ByVal value As Integer)
            smtpPortValue = value
        End Set
    End Property

    Private smtpServerValue As String
    Public Property smtpServer() As String
        Get
            Return smtpServerValue
        End Get
        Set(ByVal value As String)
            smtpServerValue = value
        End Set
    End Property
    Private sendTimer2Value As String

    Public Property sendTimer2() As String
        Get
            Return sendTimer2Value
        End Get
        Set(ByVal value As String)
            sendTimer2Value = value
        End Set
    End Property

    Public Function SendTimer1List() As List(Of Integer)
        Return ConvertSendTimerstr2List(sendTimer1)
    End Function
    Public Function SendTimer2List() As List(Of Integer)
        Return ConvertSendTimerstr2List(sendTimer2)
    End Function
    ''' <summary>
    ''' Keeps integers from 0 to 23 and skips anything that is not numeric or is out of range. An
    ''' input that is Nothing, empty or has no valid entries gives the single value 0, so the list
    ''' is never empty. '8,25,x,17' gives 8 and 17, and '30' gives 0.
    ''' </summary>
    Private Function ConvertSendTimerstr2List(sendTimerStr As String) As List(Of Integer)
        Dim ret As New List(Of Integer)
        If sendTimerStr IsNot Nothing Then
            Dim s1 = sendTimerStr.Split(",")
            For Each s As String In s1
                If IsNumeric(s) Then
                    ' IsNumeric accepts decimals and CInt rounds them, so '7.6' is kept as 8.
                    Dim i = CInt(s)
                    If i >= 0 And i < 24 Then ret.Add(i)
                End If
            Next
        Else
            ret.Add(0)
        End If
        If ret.Count = 0 Then ret.Add(0)
        Return ret
    End Function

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
    ''' The timers are assigned the number 0, which is stored as the string '0';
    ''' ConvertSendTimerstr2List reads that as a list holding 0. The port defaults to 587.
    ''' </summary>
    Sub New()
        createDate = Now
        mailFrom = "sender@qq.com"
        mailToString = "rec1@qq.com,rec2@qq.com"
        sendTimer2 = 0
        sendTimer1 = 0
        smtpPort = 587
        smtpServer = "smtp.qq.com"
        smtpUsername = "123@qq.com"
        smtpUserPass = "1234"
    End Sub

    ''' <summary>
    ''' Because mailToString can itself contain commas, the number of comma-separated pieces depends
    ''' on how many recipients there are.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return createDate & "," & mailFrom & "," & mailToString & "," & sendTimer1 & "," & smtpPort & "," & smtpServer & "," & smtpUsername & "," & smtpUserPass & "," & sn & "," & sendTimer2
    End Function


End Class
