' Dialog for requesting a route between two map points. The start and end points are assigned from
' outside this form through NaviStartPoint and NaviEndPoint, whose setters also show them in text
' boxes. The two check boxes update the highway and walking flags. The view button passes all four
' values to FrmGisClientNew.SetNavigateValue, and the clear button calls its ClrTempLyrRoutes.
Imports WindowsControlLibrary.MyControls
Imports GMap.NET

Public Class FormNavigation

    ''' <summary>
    ''' Backing fields for the properties below. The point fields keep their default value until a
    ''' setter runs, and ButtonNaviView_Click sends whatever they hold.
    ''' </summary>
    Private naviStartPointValue As PointLatLng
    Private naviEndPointValue As PointLatLng
    Private isAvoidHighwayValue As Boolean
    Private isWalkingValue As Boolean
    Private naviResultLableValue As String

    Private Sub FormNavigation_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        
    End Sub

    Property NaviStartPoint As PointLatLng
        Get
            Return naviStartPointValue
        End Get
        Set(value As PointLatLng)
            naviStartPointValue = value
            ' Assigning the property is also what displays the point, with longitude shown before
            ' latitude.
            TextBoxSetStartPnt.Text = "经度：" & value.Lng & ";纬度" & value.Lat
        End Set
    End Property


    Property NaviEndPoint As PointLatLng
        Get
            Return naviEndPointValue
        End Get
        Set(value As PointLatLng)
            naviEndPointValue = value
            TextBoxSetEndPnt.Text = "经度：" & value.Lng & ";纬度" & value.Lat
        End Set
    End Property

    Property IsAvoidHighway As Boolean
        Get
            Return isAvoidHighwayValue
        End Get
        Set(value As Boolean)
            isAvoidHighwayValue = value
        End Set
    End Property

    Property IsWalking As Boolean
        Get
            Return isWalkingValue
        End Get
        Set(value As Boolean)
            isWalkingValue = value
        End Set
    End Property


    Private Sub ButtonNaviStartPnt_Click(sender As System.Object, e As System.EventArgs) Handles ButtonNaviStartPnt.Click
        ' Only sets a mode name on the default instance of FrmGisClientNew; what that name
        ' triggers is decided in that form.
        FrmGisClientNew.GMapCursorName = "navistartpoint"
    End Sub

    Private Sub ButtonNaviEndPnt_Click(sender As System.Object, e As System.EventArgs) Handles ButtonNaviEndPnt.Click
        FrmGisClientNew.GMapCursorName = "naviendpoint"
    End Sub

    Private Sub CheckBoxIsAvoidHighway_CheckedChanged(sender As Object, e As System.EventArgs) Handles CheckBoxIsAvoidHighway.CheckedChanged
        ' The flag follows the box on each change, but setting IsAvoidHighway directly does not
        ' tick the box.
        Me.IsAvoidHighway = Me.CheckBoxIsAvoidHighway.Checked
    End Sub

    Private Sub ButtonNaviView_Click(sender As System.Object, e As System.EventArgs) Handles ButtonNaviView.Click
        ' Sends the current values as they stand, with no check that both points have been picked.
        FrmGisClientNew.SetNavigateValue(Me.NaviStartPoint, Me.NaviEndPoint, Me.IsAvoidHighway, Me.IsWalking)
    End Sub

    Private Sub ButtonNaviClear_Click(sender As System.Object, e As System.EventArgs) Handles ButtonNaviClear.Click
        FrmGisClientNew.ClrTempLyrRoutes()
    End Sub

    Private Sub CheckBoxWalk_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxWalk.CheckedChanged
        Me.IsWalking = Me.CheckBoxWalk.Checked
    End Sub

    Public Property NaviResultLable As String
        Get
            Return naviResultLableValue
        End Get
        Set(value As String)
            naviResultLableValue = value
            ' Like the point setters, writing this property also updates TextBoxResult.
            TextBoxResult.Text = value
        End Set
    End Property
End Class
