' Watches one file and forwards each FileSystemWatcher Changed notification as the fileChange
' event with the original sender and arguments. Created, deleted and renamed events are not
' forwarded.
Imports System.IO
Imports CommonDll

Public Class ClassFileWatch
    Private WithEvents fileWatch As New FileSystemWatcher '不能用对象，只能用事件
    Public Event fileChange(ByVal sender As Object, ByVal e As FileSystemEventArgs)
    Dim _file As String = ""
    Sub New(ByVal path As String, ByVal fileName As String)
        'initial file watcher
        Try
            _file = String.Format("{0}{1}", path, fileName)
            ClassMyLog.WriteEntry(String.Format("{0}，{1}", path, fileName))
            '这些新放在 ClassMyLogBase.lockObjLog互斥，单项读取 没加互斥
            With fileWatch
                .Filter = fileName
                .Path = path
                .EnableRaisingEvents = True
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassFileWatch")
        End Try
    End Sub
    Private Sub fileWatch_Changed(ByVal sender As Object, ByVal e As FileSystemEventArgs) Handles fileWatch.Changed
        RaiseEvent fileChange(sender, e)
    End Sub
End Class
