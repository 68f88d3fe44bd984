' Exchanges XML commands through one watched file. Outgoing commands are built in a ClassXMLOpr
' through Init, Add and WriteToFile. Incoming commands arrive when the watched file changes. A
' change event only arms a one-second timer. The timer handler disarms it, reads and parses the
' file, and raises recXmlCommand with the timer as sender, or re-arms the timer to retry. The
' watcher's other event handlers are empty, and the constructor logs any setup failure and
' rethrows it.
Imports System.Diagnostics
Imports System.IO
Imports System.Timers
Imports CommonDll
Public Class ClassPGISDataExChange
    WithEvents fsw As New System.IO.FileSystemWatcher
    Private xmlManager As New ClassXMLOpr
    Public Event recXmlCommand(ByVal o As Object, ByVal xmlCmdList As List(Of ClassXmlCmd))
    WithEvents updateTimer As New Timers.Timer
    Dim writeFile As String
    Public Sub New(ByVal dirName As String, ByVal mf As String)
        Try

            With fsw
                .Path = dirName

                .NotifyFilter = NotifyFilters.FileName Or NotifyFilters.DirectoryName _
                Or NotifyFilters.LastWrite Or NotifyFilters.LastAccess


            End With
            ' The filter is the file name itself, so only that file raises events; the same name
            ' is kept in writeFile to build the read path.
            fsw.Filter = mf

            writeFile = mf
            fsw.EnableRaisingEvents = True

            ' The timer starts disabled and has no SynchronizingObject, so Elapsed, and with it
            ' recXmlCommand, runs on a thread-pool thread.
            updateTimer.Interval = 1000

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPGISDataExChange_New")
            Throw
        End Try


    End Sub
    Public Sub Add(ByVal cmd As EnumXMLCommand, ByVal subCmd As EnumXMLSubCommand, ByVal value As String)
        xmlManager.Add(cmd, subCmd, value)
    End Sub
    Public Function WriteToFile(ByVal fileName As String) As Boolean
        Return xmlManager.WriteToFile(fileName)
    End Function
    Public Sub Init()
        xmlManager.Init()
    End Sub
    Public Function ReadFromFile() As List(Of ClassXmlCmd)
        ' The path joins the watched directory and the filter name with a backslash.
        Return xmlManager.ReadFromFile(fsw.Path + "\" + writeFile)
    End Function

    Private Sub fsw_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles fsw.Changed
        Try
            updateTimer.Enabled = True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "fsw_Changed")
        End Try

    End Sub
    Private Sub fsw_Created(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles fsw.Created

    End Sub
    Private Sub fsw_Deleted(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles fsw.Deleted

    End Sub

    Private Sub fsw_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles fsw.Disposed

    End Sub

    Private Sub fsw_Error(ByVal sender As Object, ByVal e As System.IO.ErrorEventArgs) Handles fsw.Error

    End Sub

    Private Sub fsw_Renamed(ByVal sender As Object, ByVal e As System.IO.RenamedEventArgs) Handles fsw.Renamed

    End Sub

    Private Sub updateTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles updateTimer.Elapsed
        Dim xmlCmdList As List(Of ClassXmlCmd)
        Try
            ' The timer is disabled first so that AutoReset cannot fire it again while the read
            ' and the event handlers are still running.
            updateTimer.Enabled = False
            xmlCmdList = Me.ReadFromFile()
            ' ReadFromFile logs a failed read (the writer may still hold the file) and returns
            ' Nothing; the timer then reads again a second later.
            If xmlCmdList Is Nothing Then
                updateTimer.Enabled = True
                Return
            End If
            RaiseEvent recXmlCommand(sender, xmlCmdList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "updateTimer_Elapsed")
        End Try

    End Sub
End Class
