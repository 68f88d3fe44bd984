''' <summary>
''' Holds the outcome of one address lookup and its origin point.
''' </summary>
Public Class ClassAddrResult
    Public Property Total As Integer
    Public Property Index As Integer

    ''' <summary>
    ''' 结果
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Details As String

    ''' <summary>
    ''' 是否找到地址
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsFind As Boolean
    ''' <summary>
    ''' 地址的纬度
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Lat As Single

    ''' <summary>
    ''' 地址的经度
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Lng As Single

    ''' <summary>
    ''' 起始地址的区域名称
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OriAreaname As String

    ''' <summary>
    ''' 起始地址的纬度
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OriLat As Single


    ''' <summary>
    ''' 起始地址的经度
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OriLng As Single

    Public Property FindAddr As EnumFindAddr
    ''' <summary>
    ''' The request object is kept with the result, so the result holds a reference to it.
    ''' </summary>
    Public Property Hrq As Net.HttpWebRequest
End Class
