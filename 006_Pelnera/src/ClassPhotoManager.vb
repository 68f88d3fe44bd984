Imports WindowsControlLibrary

''' <summary>
''' Joins the photo packets that terminals upload through the service center ("tkepho" data,
''' FrmMain.dataManager_RecPhotoData) into whole pictures, one ClassCamera per terminal and camera.
''' A packet holding the JPEG end mark FF D9 closes a picture: when no packet before it is missing
''' RecEntirePhotoData is raised, else NeedResendEvent. A picture that gets no packet for the
''' maximum wait (milliseconds, given to New) is handed on as it is with RecDataError. Each event
''' passes the receive time of the picture as its sender.
''' </summary>
Public Class ClassPhotoManager
    Private ReadOnly cameraList As New Dictionary(Of String, ClassCamera)
    Private ReadOnly cameraLock As New Object
    Private ReadOnly maxWait As Integer
    Private WithEvents checkTimer As New Timers.Timer

    Public Event RecProcess(ByVal camera As Integer, ByVal packet As Integer, ByVal tid As String, ByVal photodata As Array)
    Public Event RecEntirePhotoData(ByVal sender As Object, ByVal c As ClassCamera)
    Public Event RecDataError(ByVal sender As Object, ByVal c As ClassCamera)
    Public Event NeedResendEvent(ByVal sender As Object, ByVal c As ClassCamera)

    Public Sub New(ByVal maxWaitMilliseconds As Integer)
        maxWait = maxWaitMilliseconds
        checkTimer.Interval = Math.Max(1000, maxWaitMilliseconds \ 2)
        checkTimer.Start()
    End Sub

    Private Shared Function GetKey(ByVal tid As String, ByVal cameraNo As Integer) As String
        Return tid & "_" & cameraNo
    End Function

    ''' <summary>
    ''' Adds one packet (packNo counts from 0) of a picture of a terminal's camera.
    ''' </summary>
    Public Sub Add(ByVal tid As String, ByVal cameraNo As Integer, ByVal photoNum As Integer, ByVal packNo As Integer, ByVal packData() As Byte,
                   ByVal flag As EmptyFlag, ByVal systemTime As DateTime, ByVal lng As Single, ByVal lat As Single, ByVal speed As Integer,
                   ByVal mmType As GBPlatform.EnumGBMultiMediaType, ByVal mmFormat As GBPlatform.EnumGBMultiMediaFormatCode,
                   ByVal mmSource As GBPlatform.EnumGBMutiMediaEventCode)
        Dim c As ClassCamera
        Dim key As String = GetKey(tid, cameraNo)
        SyncLock cameraLock
            If Not cameraList.TryGetValue(key, c) OrElse c.PhotoNum <> photoNum Then
                c = New ClassCamera
                c.Terminalid = tid
                c.CameraNo = cameraNo
                c.PhotoNum = photoNum
                c.CreateTime = systemTime
                c.mmType = mmType
                c.mmFormat = mmFormat
                c.mmSource = mmSource
                cameraList(key) = c
            End If
            c.Lng = lng
            c.Lat = lat
            c.Speed = speed
            c.LastRecTime = Now
            c.BatchPhotoPack(packNo, packData)
            If packData IsNot Nothing AndAlso c.GetEndFlagIndex(packData) >= 0 Then c.IsRecEndFlag = True
        End SyncLock
        RaiseEvent RecProcess(cameraNo, packNo, tid, packData)
        If c.IsRecEndFlag Then
            Dim missing As List(Of Integer) = c.CheckRequireList()
            If missing IsNot Nothing AndAlso missing.Count = 0 Then
                Remove(key, c)
                RaiseEvent RecEntirePhotoData(c.CreateTime, c)
            Else
                c.RetryCount += 1
                RaiseEvent NeedResendEvent(c.CreateTime, c)
            End If
        End If
    End Sub

    Private Sub Remove(ByVal key As String, ByVal c As ClassCamera)
        SyncLock cameraLock
            Dim held As ClassCamera = Nothing
            If cameraList.TryGetValue(key, held) AndAlso held Is c Then cameraList.Remove(key)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Pictures that waited longer than the maximum for a packet are handed on as they are.
    ''' </summary>
    Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Dim late As New List(Of KeyValuePair(Of String, ClassCamera))
        SyncLock cameraLock
            For Each kv As KeyValuePair(Of String, ClassCamera) In cameraList
                If (Now - kv.Value.LastRecTime).TotalMilliseconds > maxWait Then late.Add(kv)
            Next
        End SyncLock
        For Each kv As KeyValuePair(Of String, ClassCamera) In late
            Remove(kv.Key, kv.Value)
            RaiseEvent RecDataError(kv.Value.CreateTime, kv.Value)
        Next
    End Sub
End Class
