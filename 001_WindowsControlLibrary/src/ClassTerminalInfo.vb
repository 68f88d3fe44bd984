''' <summary>
''' Holds one connected terminal's link and last reported state: identity, TCP object, remote
''' endpoint, login and last-event times, online flag and sequence counter, plus power, GPS
''' validity, heading, speed, coordinates and login mode, grouped as relying on 0x200 uploads.
''' ToString flattens these into one comma-separated line. Disposal follows the standard pattern:
''' the public Dispose calls the protected overload with True, which resets the fields and disposes
''' ITcp once, guarded by a flag.
''' </summary>
Public Class ClassTerminalInfo
    Implements IDisposable

#Region "自身属性"
    Public Property terminalID As String
    Public Property ITcp As NetLibrary.TITCP
    Public Property tIP As String
    Public Property tPort As Integer
    ''' <summary>
    ''' Both times default to the local time at which the instance is built.
    ''' </summary>
    Public Property loginTime As Date = Now
    Public Property lastEventTime As Date = Now
    Public Property isOnline As Boolean
    Public Property tInfoSeq As ULong
#End Region

#Region "依赖于0x200实时上传数据"

    Public Property IsPowerOn As EnumIsPowerOn
    Public Property IsValide As EnumIsValideGps
    Public Property Angle As Short
    Public Property Speed As Short
    Public Property Lat As Double
    Public Property Lng As Double
    Public Property LoginMode As EnumTerminalLoginMode
#End Region

#Region "重载"

    ''' <summary>
    ''' 重载（重写）ToString方法
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Overrides Function ToString() As String
        With Me
            ' Fields appear as ID, login time, last event time, IP, port, longitude, latitude,
            ' speed, angle and login mode; the mode prints as its byte code, not its name.
            Return terminalID & "," & CType(.loginTime, String) & "," & CType(.lastEventTime, String) & "," & .tIP & "," & .tPort & "," & .Lng & "," & .Lat & "," & CType(CInt(.Speed), String) & "," & CType(CInt(.Angle), String) & "," & CType(CByte(.LoginMode), String)
        End With
    End Function
#End Region

#Region "内存管理"
    ''' <summary>
    ''' 释放内存
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                Try
                    Me.Angle = Nothing
                    Me.isOnline = Nothing
                    Me.IsPowerOn = Nothing
                    Me.IsValide = Nothing
                    Me.lastEventTime = Nothing
                    Me.Lat = Nothing
                    Me.Lng = Nothing
                    Me.loginTime = Nothing
                    Me.Speed = Nothing
                    Me.terminalID = Nothing
                    Me.tInfoSeq = Nothing
                    Me.tIP = Nothing
                    Me.tPort = Nothing
                    ' If ITcp is Nothing, the NullReferenceException is swallowed by the empty
                    ' Catch.
                    Me.ITcp.Dispose()

                Catch ex As Exception

                End Try
            End If


        End If

        ' The flag is set outside both branches, so the instance counts as disposed even if
        ' cleanup threw.
        disposedValue = True
    End Sub

    Private disposedValue As Boolean

    '//  添加此代码正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        '//不要更改此代码。请将清理代码放置在上面的 Dispose(ByVal disposing As Boolean) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
