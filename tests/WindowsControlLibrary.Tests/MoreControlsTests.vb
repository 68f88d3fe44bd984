Imports System.Windows.Forms
Imports NetLibrary.Mapx
Imports WindowsControlLibrary

Public Class MoreControlsTests

    Private Shared Function Find(Of T As Control)(host As Control, name As String) As T
        Return DirectCast(host.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Mono's MaskedTextBox raises TextChanged when the designer sets its Mask on the empty box; the
    ''' port boxes of these four controls then convert "" to Integer and show their error MsgBox
    ''' (modal) while the control is being built, so they are not opened here.
    ''' </summary>
    Private Shared ReadOnly MaskedPortBoxControls As String() = {"UserControlComm", "UserControlDatabase", "UserControlTransmit", "UserControlTransmitHeNan"}

    <Fact>
    Public Sub EveryUserControl_OpensOnAFormUnderXvfb()
        Dim types = GetType(UserControlDateTimePicker).Assembly.GetTypes().
            Where(Function(t) t.IsSubclassOf(GetType(UserControl)) AndAlso Not t.IsAbstract AndAlso Not MaskedPortBoxControls.Contains(t.Name)).
            OrderBy(Function(t) t.Name).ToList()
        Assert.True(types.Count >= 14, String.Join(",", types.Select(Function(t) t.Name)))
        Dim failed As New List(Of String)
        For Each t In types
            Try
                Using f As New Form, c = DirectCast(Activator.CreateInstance(t), Control)
                    f.Controls.Add(c)
                    f.Show()
                    Application.DoEvents()
                End Using
            Catch ex As Exception
                failed.Add(t.Name & ": " & ex.GetBaseException().Message)
            End Try
        Next
        Assert.True(failed.Count = 0, String.Join(vbLf, failed))
    End Sub

    <Fact>
    Public Sub LongTimeControl_WeekScheduleParameters()
        Using f As New Form, c As New UserControlLongTimeControl
            f.Controls.Add(c)
            f.Show()
            Find(Of TabControl)(c, "TabControlWorkMode").SelectedIndex = 0
            Find(Of CheckBox)(c, "CheckBoxZhou1").Checked = True
            Find(Of CheckBox)(c, "CheckBoxZhou5").Checked = True
            Assert.StartsWith("1,1,0,0,0,1,0,0,", c.GetParaSet())
        End Using
    End Sub

    <Fact>
    Public Sub ProjManager_Xian80ProjectionRoundTrip_ThroughProjNet()
        Dim geo As New MMapPoint(120.5F, 30.5F)
        Dim prj As MMapPoint = Nothing
        ClassProjManager.GeoToXA1980Prj(6, geo, prj)
        ' 6-degree zone 21 (central meridian 123): the zone number stands in front of the easting.
        Assert.InRange(CDbl(prj.X), 21000000.0, 21500000.0)
        Assert.InRange(CDbl(prj.Y), 3300000.0, 3450000.0)
        Dim back As MMapPoint = Nothing
        ClassProjManager.XA1980PrjToGeo(6, prj, back)
        Assert.Equal(120.5, CDbl(back.X), 3)
        Assert.Equal(30.5, CDbl(back.Y), 3)
    End Sub
End Class
