Imports System.Threading
Imports commondll

Namespace GaoDe
''' <summary>
''' 通过高德API取地址
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class ClassGetGaoDeAddrSync
    ''' <summary>
    ''' A new ClassGaoDeApi is assigned on every call. Because the field is WithEvents, the
    ''' recGaoDeAddr handler is attached to each new instance.
    ''' </summary>
    Dim WithEvents gaoDeApi As ClassGaoDeApi
    ''' <summary>
    ''' 用来保存是否接收到服务器返回的地址
    ''' </summary>
    ''' <remarks></remarks>
    Dim hasRecResult As Boolean = False
    ''' <summary>
    ''' 同步实现
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized()> Dim sp As New AutoResetEvent(False)
    Dim gaoDeResult As New GaoDeAddrResult

    ''' <summary>
    ''' 取地址
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="lng"></param>
    ''' <param name="lat"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAddr(ByVal key As String, ByVal lng As Double, ByVal lat As Double, ByVal rowIndex As Integer) As GaoDeAddrResult
        Try
            gaoDeApi = New ClassGaoDeApi(key)
            hasRecResult = False
            gaoDeResult = New GaoDeAddrResult
            sp.Reset()
            gaoDeApi.GetGaoDeAddr(lng, lat, rowIndex)
            ' The WaitOne result is ignored. hasRecResult decides what success is set to.
            sp.WaitOne(10000)
            If hasRecResult Then
                gaoDeResult.success = True
                Return gaoDeResult
            Else
                gaoDeResult.success = False
                Return gaoDeResult
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, NameOf(ClassGetGaoDeAddrSync) + "_" + NameOf(GetAddr))
            gaoDeResult.success = False
            Return gaoDeResult
        End Try

    End Function

    ''' <summary>
    ''' The flag and the result are stored before Set, so the waiting thread reads them once it
    ''' wakes. A failed lookup comes with no result: the flag stays False and the empty result is
    ''' kept.
    ''' </summary>
    Private Sub gaoDeApi_recGaoDeAddr(o As Object, GaoDeAddrResult As GaoDeAddrResult, lng As Double, lat As Double, recommandStr As String) Handles gaoDeApi.recGaoDeAddr
        hasRecResult = GaoDeAddrResult IsNot Nothing
        ' This replaces the whole result object with the one from the service. GetAddr then sets
        ' success on that object.
        If hasRecResult Then gaoDeResult = GaoDeAddrResult
        sp.Set()
    End Sub


End Class

<Serializable()>
Public Class GaoDeAddrResult
    ''' <summary>
    ''' success is set locally by GetAddr and does not come from the service.
    ''' </summary>
    Public Property success As Boolean
    Public Property status As String
    Public Property info As String
    Public Property regeocode As New GaoDeAddrRegeoCode

End Class

<Serializable>
Public Class GaoDeAddressComp
    ''' <summary>
    ''' 省份
    ''' </summary>
    Public Property province As String
    ''' <summary>
    ''' 城市（这个返回的是空,城市用citycode）
    ''' </summary>    
    Public Property city As New Object
    ''' <summary>
    ''' 城市码，可以认为是区号，如023
    ''' </summary>    
    Public Property citycode As String
    Public Property district As String
    Public Property adcode As String
    Public Property township As String
    Public Property neighborhood As Object
    Public Property building As Object
    Public Property streetNumber As New GaoDeAddrStreetNum
    Public Property businessAreas As Object

    Public Overrides Function ToString() As String
        ' Returns only the type name, not any address text.
        Return MyBase.ToString()
    End Function
End Class
<Serializable()>
Public Class GaoDeAddrStreetNum
    Public Property distance As Object
    Public Property direction As Object
    Public Property location As Object
    Public Property number As Object
    Public Property street As Object

    Public Overrides Function ToString() As String
        ' Joins the parts with no separators, and a Nothing part adds nothing.
        Return String.Format("{0}{1}{2}{3}{4}", street, number, location, direction, distance)
    End Function
End Class
<Serializable()>
Public Class GaoDeAddrRegeoCode
    ''' <summary>
    ''' 具体的行政区划
    ''' </summary>
    ''' <remarks></remarks>
    Public Property addressComponent As New GaoDeAddressComp
    ''' <summary>
    ''' 格式化的地址
    ''' </summary>
    ''' <remarks></remarks>
    Public Property formatted_address As String
    ''' <summary>
    ''' 兴趣点，有距离和定位
    ''' </summary>
    ''' <remarks></remarks>
    Public Property pois As GaoDeAddrPoi()
    ''' <summary>
    ''' 道路，有距离和定位
    ''' </summary>
    ''' <remarks></remarks>
    Public Property roads As GaoDeBasicAddr()
    ''' <summary>
    ''' 道路交叉口，有距离定位
    ''' </summary>
    ''' <remarks></remarks>
    Public Property roadinters As GaoDeAddrRoadinter()
End Class
<Serializable()>
Public Structure GaoDeAddrRoadinter
    Public Property second_name As String
    Public Property second_id As String
    Public Property first_name As String
    Public Property first_id As String
    ''' <summary>
    ''' 经纬度定位，116.530882,40.06606
    ''' </summary>
    ''' <remarks></remarks>
    Public Property location As String
    ''' <summary>
    ''' 距离
    ''' </summary>
    ''' <remarks></remarks>
    Public Property distance As Double
    ''' <summary>
    ''' 和坐标点的相对方向,取值:正东，正南，正西，正北，东北外，东南外，西南外，西北外,
    ''' </summary>
    ''' <remarks></remarks>
    Public Property direction As String
End Structure
Public Class GaoDeAddrPoi
    Inherits GaoDeBasicAddr
    Public Property businessarea As Object
    Public Property poiweight As Object
    Public Property address As Object
    Public Property tel As Object
    Public Property type As Object
End Class
<Serializable()>
Public Class GaoDeBasicAddr
    Public Property id As String
    Public Property name As String
    ''' <summary>
    ''' 取值:正东，正南，正西，正北，东北外，东南外，西南外，西北外，内。注：“内”的定义是表示目标位置在一个AOI内
    ''' </summary>
    ''' <returns></returns>
    Public Property direction As String
    ''' <summary>
    ''' 距离中心点的距离
    ''' </summary>
    ''' <returns></returns>
    Public Property distance As Double
    ''' <summary>
    ''' 经度，纬度坐标串 ，如：116.465654,39.994816
    ''' </summary>
    ''' <returns></returns>
    Public Property location As String
    Public Overrides Function ToString() As String
        ' distance is divided by 1000 and labelled 千米. For example, name "A", direction "正东" and
        ' distance 1530 give "A正东1.5千米". At 100 or below, only the name is returned.
        If distance > 100 Then
            Return String.Format("{0}{1}{2}千米", name, direction, (distance / 1000).ToString("f1"))
        Else
            Return String.Format("{0}", name)
        End If
    End Function
End Class

End Namespace
