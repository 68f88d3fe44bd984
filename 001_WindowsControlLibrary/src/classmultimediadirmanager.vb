''' <summary>
''' Builds storage paths for media files under a root folder in the form root\yyyyMMdd\tid\fileName.
''' It creates the date folder and the tid folder when they are missing, then returns the path with
''' the root removed.
''' </summary>
Public Class ClassMultiMediaDirManager
    Dim _ftpRootDir As String = ""

    Sub New(ByVal ftpRootDir As String)
        _ftpRootDir = ftpRootDir
    End Sub


    Public Function GetFileDir(ByVal tid As String, ByVal fileName As String) As String
        Dim dateString As String = Now.ToString("yyyyMMdd")
        Dim rootPath As String = _ftpRootDir & "\" & dateString
        If Not FileIO.FileSystem.DirectoryExists(rootPath) Then FileIO.FileSystem.CreateDirectory(rootPath)

        Dim orgPath = rootPath & "\" & tid
        If Not FileIO.FileSystem.DirectoryExists(orgPath) Then FileIO.FileSystem.CreateDirectory(orgPath)


        Dim entireFileName As String = orgPath & "\" & fileName

        ' For example, with root D:\ftp, tid T1 and file a.jpg, this returns \yyyyMMdd\T1\a.jpg, a
        ' relative path that starts with a backslash.
        Return entireFileName.Replace(_ftpRootDir, "")
    End Function
End Class
