' Declares private delegate types nested in the partial FrmRegVehicle form, so only the form's own
' code can create them; they hold no state or logic and only fix parameter shapes.
Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports System.Windows.Forms
Imports WindowsControlLibrary
Imports WindowsControlLibrary.MyControls
Imports System.Environment
Imports System.Data.SqlTypes
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Web
Imports Newtonsoft
Imports Newtonsoft.Json
Imports System.Windows.Forms.DataVisualization.Charting


Partial Public Class FrmRegVehicle
    Inherits YWinForm

#Region "委托"
    Private Delegate Sub DelegateComboBoxGroup(ByVal groupName As String)

    Private Delegate Sub DelegateComboBoxVehicle(ByVal vNO As String)

    ''' <summary>
    ''' Takes one ClassVehicleInfo, unlike DelegateFrmRegVehicleDo, which takes a whole List.
    ''' </summary>
    Private Delegate Sub DelegateDataGridViewListAdd(ByVal vi As ClassVehicleInfo)

    ''' <summary>
    ''' Parameterless, so any method bound to it must take no arguments.
    ''' </summary>
    Private Delegate Sub DelegateDataGridViewListModi()

    Private Delegate Sub DelegateFrmRegVehicleDo(ByVal vi As List(Of ClassVehicleInfo))

    Private Delegate Sub DelegateFrmRegVehicleListInvoke()

#End Region


End Class
