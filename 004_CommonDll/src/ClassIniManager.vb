''' <summary>
''' Wraps ClassIniOpr so that ini keys are the member names of the enum T, and reports changes to
''' the ini file on disk. The constructor seeds a missing file with every enum name, then watches
''' the path it resolved: iniDir, or pName.ini in the running directory. Each watcher event is
''' stored under the file name with its time and starts the 200 ms timer. Each tick, under the same
''' lock, raises IniFileChange on the timer's thread for entries more than one second old by
''' DateDiff, removes them, and restarts only while entries remain. ReadIniValue and WriteIni pass
''' Enum.GetName of the value as the key.
''' </summary>
Public Class ClassIniManager(Of T)
    Dim iniOpr As ClassIniOpr
    Public Sub New(pName As String, Optional iniDir As String = "")
        iniOpr = New ClassIniOpr(pName)
        iniOpr.InitIniFile(GetType(T), iniDir)

        ' This watches the file that iniDir names, or pName.ini in the running directory when
        ' iniDir is empty.
        Dim iniFile = IO.Path.GetFullPath(If(String.IsNullOrEmpty(iniDir), GetCurrentRunningDir() & $"{pName}.ini", iniDir))
        Me.iniFileMonitor = New ClassFileWatch(IO.Path.GetDirectoryName(iniFile) & IO.Path.DirectorySeparatorChar, IO.Path.GetFileName(iniFile))

        With Me.checkTimer
            .Interval = 200
        End With
    End Sub
#Region "监视ini文件变化"
    Private WithEvents iniFileMonitor As ClassFileWatch


    Public Event IniFileChange(ByVal file As String)
    Private WithEvents checkTimer As New Timers.Timer

    Dim fileChangeHash As New ClassHashtableHelper(Of KvObject)
    Private ReadOnly fileChangeLock As New Object

    Private Sub iniFileMonitor_fileChange(sender As Object, e As System.IO.FileSystemEventArgs) Handles iniFileMonitor.fileChange
        SyncLock fileChangeLock
        checkTimer.Start()

        fileChangeHash.Add(e.Name, New KvObject With {.k = Now, .v = e}, 0)
        End SyncLock
    End Sub
    Private Sub checkTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Try
            checkTimer.Stop()

            SyncLock fileChangeLock
            Dim st_keys = fileChangeHash.GetKeys()
            Dim remove_keys As New List(Of String)
            For Each k In st_keys
                Dim v As KvObject = fileChangeHash.GetValue(k)
                Dim ds = DateDiff(DateInterval.Second, CDate(v.k), Now)
                If ds > 1 Then
                    Dim fileArgs As System.IO.FileSystemEventArgs = v.v
                    ClassMyLog.WriteEntry($"{fileArgs.Name}{fileArgs.ChangeType}")

                    remove_keys.Add(k)

                    RaiseEvent IniFileChange(fileArgs.Name)
                End If
            Next
            For Each item In remove_keys
                fileChangeHash.Remove(item)
            Next
            If fileChangeHash.GetCount() = 0 Then
                checkTimer.Stop()
            Else
                checkTimer.Start()
            End If
            End SyncLock

        Catch ex As Exception
            ClassMyLog.WriteException(ex, "checkTimer_Elapsed")
        End Try
    End Sub


#End Region

    Public Function ReadIniValue(inisec As T, Optional iniDir As String = "") As String
        Dim secName = Me.GetIniSectionName(inisec)
        Return iniOpr.ReadINI(secName, iniDir)
    End Function
    Public Function WriteIni(inisec As T, pvalue As String, Optional iniDir As String = "") As Long
        Return iniOpr.WriteINI(Me.GetIniSectionName(inisec), pvalue, iniDir)
    End Function
    Public Function GetIniSectionName(iniSec As T) As String
        Return [Enum].GetName(GetType(T), iniSec)
    End Function
End Class
