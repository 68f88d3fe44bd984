''' <summary>摄像头资料（表 cameraInfo 的一行），ClassCameraInfoManager 读写</summary>
Public Class ClassCameraInfo
    Public Property sn As Integer
    Public Property centersn As Integer
    ''' <summary>
    ''' Text properties start as an empty string instead of Nothing, so a new instance can be
    ''' compared or concatenated without null checks.
    ''' </summary>
    Public Property cameraName As String = ""
    Public Property cameraIp As String = ""
    Public Property cameraPort As Integer
    Public Property userName As String = ""
    Public Property pass As String = ""
    ''' <summary>安装位置</summary>
    Public Property installPos As String = ""
    ''' <summary>
    ''' lng and lat are Decimal, so their digits are kept exactly rather than rounded to binary
    ''' fractions.
    ''' </summary>
    Public Property lng As Decimal
    Public Property lat As Decimal
    Public Property memo As String = ""
    Public Property terminalID As String = ""
    Public Property canPhoto As Boolean
    Public Property canCut As Boolean
    Public Property groupName As String = ""
    Public Property groupNameL1 As String = ""
    Public Property groupNameL2 As String = ""
    Public Property groupNameL3 As String = ""
End Class
