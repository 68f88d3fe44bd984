' Holds the inputs for a route request in a dockable panel: start point, end point, a
' highway-avoidance flag and a walking flag. These are passed to _frmGisClientNew when the view
' button is clicked. The start and end buttons only set _frmGisClientNew.GMapCursorName, and the
' points arrive later through the NaviStartPoint and NaviEndPoint setters. The checkboxes copy
' their state into the boolean properties. NaviResultLable is set from outside and shown in
' TextBoxResult.
Imports WeifenLuo.WinFormsUI.Docking

Public Class FormNavigation
    Inherits DockContent
    Private naviStartPointValue As GMap.NET.PointLatLng
    Private naviEndPointValue As GMap.NET.PointLatLng
    Private isAvoidHighwayValue As Boolean
    Private isWalkingValue As Boolean
    Private naviResultLableValue As String

    Private Sub FormNavigation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Property NaviStartPoint() As GMap.NET.PointLatLng
        Get
            Return Me.naviStartPointValue
        End Get
        Set(ByVal value As GMap.NET.PointLatLng)
            Me.naviStartPointValue = value
            ' Longitude comes before latitude, so Lng 116.4 and Lat 39.9 display as
            ' "经度：116.4;纬度39.9".
            Me.TextBoxSetStartPnt.Text = "经度：" & value.Lng & ";纬度" & value.Lat
        End Set
    End Property


    Property NaviEndPoint() As GMap.NET.PointLatLng
        Get
            Return Me.naviEndPointValue
        End Get
        Set(ByVal value As GMap.NET.PointLatLng)
            Me.naviEndPointValue = value
            Me.TextBoxSetEndPnt.Text = "经度：" & value.Lng & ";纬度" & value.Lat
        End Set
    End Property

    Property IsAvoidHighway() As Boolean
        Get
            Return Me.isAvoidHighwayValue
        End Get
        Set(ByVal value As Boolean)
            Me.isAvoidHighwayValue = value
        End Set
    End Property

    Property IsWalking() As Boolean
        Get
            Return Me.isWalkingValue
        End Get
        Set(ByVal value As Boolean)
            Me.isWalkingValue = value
        End Set
    End Property


    ''' <summary>
    ''' No point is captured here. NaviStartPoint must be assigned separately, or ButtonNaviView
    ''' sends its default value.
    ''' </summary>
    Private Sub ButtonNaviStartPnt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNaviStartPnt.Click
        '将鼠标指针换成GPS图标
        _frmGisClientNew.GMapCursorName = "navistartpoint"
    End Sub



    Private Sub ButtonNaviEndPnt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNaviEndPnt.Click
        '将鼠标指针换成GPS图标
        _frmGisClientNew.GMapCursorName = "naviendpoint"
    End Sub

    Private Sub CheckBoxIsAvoidHighway_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxIsAvoidHighway.CheckedChanged
        Me.IsAvoidHighway = Me.CheckBoxIsAvoidHighway.Checked
    End Sub

    ''' <summary>
    ''' The flags hold whatever the checkboxes last reported through CheckedChanged, and stay False
    ''' until then.
    ''' </summary>
    Private Sub ButtonNaviView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNaviView.Click
        _frmGisClientNew.SetNavigateValue(Me.NaviStartPoint, Me.NaviEndPoint, Me.IsAvoidHighway, Me.IsWalking)
    End Sub

    ''' <summary>
    ''' The stored points and flags are left unchanged, so a later view click reuses them.
    ''' </summary>
    Private Sub ButtonNaviClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNaviClear.Click
        _frmGisClientNew.ClrTempLyrRoutes()
    End Sub

    Private Sub CheckBoxWalk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxWalk.CheckedChanged
        Me.IsWalking = Me.CheckBoxWalk.Checked
    End Sub

    Property NaviResultLable() As String
        Get
            Return Me.naviResultLableValue
        End Get
        Set(ByVal value As String)
            ' The field and TextBoxResult change together; writing only the field would leave the
            ' text box stale.
            Me.naviResultLableValue = value
            Me.TextBoxResult.Text = value
        End Set
    End Property

End Class
