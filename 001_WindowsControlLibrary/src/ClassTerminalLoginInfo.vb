' Holds the live state of one connected terminal. That state covers its identifier, TCP connection
' object, remote IP and port, login and last-event times, online flag, power and GPS-validity
' states, and last reported heading, speed and position. ToString flattens the main fields into
' one comma-separated line. Dispose resets the fields and disposes the TCP connection, which this
' object therefore owns once assigned.
Imports CommonDll.ClassMyLog
Imports NetLibrary
Imports NetLibrary.TITCP
Imports NetLibrary.PublicTerminalFunc

<Serializable>
Public Class ClassTerminalLoginInfo
    Implements IDisposable

    ''' <summary>
    ''' Starts as an empty string; nothing in this class reads or writes it.
    ''' </summary>
    Public Property tag As String = ""
    '唯一标识
    Public Property terminalID As String

    ''' <summary>
    ''' socket类
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ITcp As TITCP
    ''' <summary>
    ''' 终端IP
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property tIP As String
    ''' <summary>
    ''' 终端port
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property tPort As Integer
    ''' <summary>
    ''' 登录时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property loginTime As DateTime = Now
    ''' <summary>
    ''' 最后一次事件时间包括，停止走开，开始走
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property lastEventTime As DateTime = Now
    ''' <summary>
    ''' 是否在线 包含socket断开，在线时间超过30分钟自动离线
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property isOnline As Boolean

    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so callers can concatenate it before it is
    ''' assigned.
    ''' </summary>
    Public Property tInfoSeq As String = ""

    Public Property IsPowerOn As CommonDll.EnumIsPowerOn
    Public Property IsValide As CommonDll.EnumIsValideGps

    Public Property Angle As Short
    Public Property Speed As Short
    Public Property Lat As Double
    Public Property Lng As Double

    Public Property LoginMode As EnumTerminalLoginMode

    Public Overrides Function ToString() As String
        ' Field order is fixed: terminalID, loginTime, lastEventTime, tIP, tPort, Lng, Lat, Speed,
        ' Angle, LoginMode. Longitude comes before latitude, and dates use the default
        ' current-culture text conversion, so any parser of this line must follow the same order
        ' and format.
        Return terminalID & "," & loginTime & "," & lastEventTime & "," &
            tIP & "," & tPort & "," & Lng & "," & Lat & "," & Speed & "," &
            Angle & "," & LoginMode
    End Function

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' The disposedValue guard turns second and later calls into no-ops, so ITcp is disposed at
        ' most once through this path.
        If Not Me.disposedValue Then
            If disposing Then
                ' Assigning Nothing resets value types to their defaults (0, False,
                ' DateTime.MinValue) and strings to Nothing. Any exception is swallowed, so
                ' Dispose never throws to its caller.
                Try
                    Me.Angle = Nothing
                    Me.isOnline = False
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
                    If Me.ITcp IsNot Nothing Then
                        Me.ITcp.Dispose()
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
        ' Set outside the disposing branch, so a call with disposing False also marks the object
        ' as disposed.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

End Class
