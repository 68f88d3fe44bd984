' Watches one file in a directory and re-raises the watcher's Changed notifications as fileChange;
' creation, deletion and renames are not forwarded.
Imports System.IO

Public Class ClassFileWatch
    Public Event fileChange(sender As Object, e As FileSystemEventArgs)
    Sub New(path As String, fileName As String)
        Try
            _file = String.Format("{0}{1}", path, fileName)
            ClassMyLog.WriteEntry(String.Format("{0}，{1}", path, fileName))
            With fileWatch
                .Filter = fileName
                .Path = path
                .EnableRaisingEvents = True
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, NameOf(ClassFileWatch))
        End Try

    End Sub
    ''' <summary>
    ''' Created before the constructor body runs, so the With block sets up an existing watcher; a
    ''' bad path throws there, is only logged, and events stay off.
    ''' </summary>
    Private WithEvents fileWatch As FileSystemWatcher = New FileSystemWatcher

    Private _file As String = ""

    Private Sub fileWatch_Changed(sender As Object, e As System.IO.FileSystemEventArgs) Handles fileWatch.Changed
        RaiseEvent fileChange(sender, e)
    End Sub



End Class
