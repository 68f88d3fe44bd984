Imports WindowsControlLibrary

''' <summary>
''' The vehicle tree docked beside the map after login (appVehicleTree) or from the 车辆列表 menu:
''' the groups of FrmMain.GroupManager with their vehicles. FrmGisClientNew colours a vehicle's node
''' when it goes on or off line (ModuleGroupTree.UpdateGroupTreeCountAndColor on Nodes(0)).
''' </summary>
Public Class FormVehicleTree

    Private Sub FormVehicleTree_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        LoadTree()
    End Sub

    ''' <summary>Builds the tree again from the groups and vehicles FrmMain holds.</summary>
    Public Sub LoadTree()
        Try
            GroupTreeNewHash(Me.TreeViewVehicle, Me, FrmMain.GroupManager.GroupList, FrmMain.vehiclelist)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormVehicleTree.LoadTree")
        End Try
    End Sub

    Private Sub TreeViewVehicle_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeViewVehicle.AfterCheck
        ' Only a user's check goes down to the child nodes; the checks set here raise no more.
        If e.Action <> TreeViewAction.Unknown Then ModuleGroupTree.TreeViewAfterCheck(e.Node)
    End Sub
End Class
