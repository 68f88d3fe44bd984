' The constructor starts the SqlDependency listener and registers a column-listed SELECT with
' ClassSubMonitorTableChange, whose TableChangeEvent runs the handler with a SqlConnection. The
' handler loads rows through Toilet.ClassOCSensorConfigManager.GetListFromTmp, raises
' OCSensorConfigChangeEvent synchronously, then deletes each row on that same connection and
' counts the deletions. Dispose stops the listener with DbStr. Errors in construction and in
' handling are logged as critical instead of being rethrown.
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports CommonDll

''' <summary>
''' Watches dbo.OcSensorConfigTmp, passes its rows to listeners, then deletes the rows read.
''' </summary>
Public Class ClassMonitorOcSensorConfigTmpChange
    Implements IDisposable

    Private disposedValue As Boolean ' 检测冗余的调用	
    Private dbStrValue As String
    WithEvents OcSensorConfigTmpTableChangeEvent As New ClassSubMonitorTableChange("OcSensorConfigTmpTableChangeEvent")
    Private isWriteLog As Boolean
    Private OCSensorConfigManager As New Toilet.ClassOCSensorConfigManager
    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Call SqlDependency.Stop(DbStr)
            End If
        End If
        ' The flag is set so a second Dispose call skips Stop.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Visual Basic 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 不要更改此代码。请将清理代码放在上面的Dispose(disposing As Boolean)中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Public Property DbStr() As String
        Get
            Return dbStrValue
        End Get
        Set(ByVal value As String)
            dbStrValue = value
        End Set
    End Property

    ''' <summary>定义类初始化方法，传入参数SqlConnection连接数据库</summary>
    Sub New(ByVal IDbConnection As SqlConnection, ByVal dbStr As String, isWriteLog As Boolean)
        Try
            Me.DbStr = dbStr
            Me.isWriteLog = isWriteLog
            ' Started here and stopped in Dispose with the same connection string, so DbStr must
            ' not change in between.
            Call SqlDependency.Start(dbStr)

            Dim sqlStr As String = ""
            ' Column list and dbo prefix meet the query notification rules for a subscribable
            ' SELECT.
            sqlStr = "SELECT     sn, sensorID, terminalID, displayName, installPos, createDate, sensorType, oprState FROM  dbo.OcSensorConfigTmp"
            OcSensorConfigTmpTableChangeEvent.Register(sqlStr, IDbConnection, dbStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "OcSensorConfigTmpTableChangeEvent_ new")
        End Try

    End Sub

    Public Event OCSensorConfigChangeEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal ocSensorConfigList As List(Of WindowsControlLibrary.Toilet.ClassOCSensorConfig))

    ''' <summary>
    ''' Listeners run on this call before any row is deleted.
    ''' </summary>
    Private Sub OCSensorConfigTableChangeEvent_TableInsertEvent(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, sqlCon As SqlConnection) Handles OcSensorConfigTmpTableChangeEvent.TableChangeEvent
        Try
            Dim tcaList As List(Of WindowsControlLibrary.Toilet.ClassOCSensorConfig) = OCSensorConfigManager.GetListFromTmp(sqlCon)
            Dim recCount As Integer = 0
            If Not (tcaList Is Nothing) Then
                If tcaList.Count > 0 Then
                    RaiseEvent OCSensorConfigChangeEvent(sender, e, tcaList)
                    ' The rows read are deleted only after listeners return, so a row staged
                    ' meanwhile stays for the next notification. If a listener throws, the rows
                    ' stay in the table and are read again on the next notification.
                    For Each oc In tcaList
                        ' Matching on oprState as well as sn keeps a row whose state changed after
                        ' reading. Example: sn 5 read with oprState 1 but now holding 2 deletes 0
                        ' rows and stays staged.
                        Using cmd As New SqlCommand("delete from OcSensorConfigTmp where sn=@sn and oprState=@oprState", sqlCon)
                            cmd.Parameters.AddWithValue("@sn", oc.sn)
                            cmd.Parameters.AddWithValue("@oprState", CInt(oc.oprState))
                            ' ExecuteNonQuery returns rows affected, so 3 rows read with one
                            ' already gone gives recCount 2.
                            recCount += cmd.ExecuteNonQuery()
                        End Using
                    Next
                End If
            End If
            If Me.isWriteLog Then
                ' The If guards the count so an empty read logs 0 rather than failing.
                ClassMyLog.WriteEntry(String.Format(" OCSensorConfig Tmp change:{0},tcaList.Count:{1}", recCount, If(tcaList Is Nothing, 0, tcaList.Count)))
            End If

        Catch ex As Exception
            ' An error partway through the delete loop stops it; rows already deleted stay deleted
            ' and the rest remain staged.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "OCSensorConfigChangeEvent_TableInsertEvent")
        End Try
    End Sub

End Class
