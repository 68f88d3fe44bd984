' A form for building an ordered list of zone names and sending it for the vehicles checked in a
' tree. On load it sends a TANGCI_SEND command, fills the zone list from the zone manager's points
' through the Pts setter, and builds the vehicle tree. The user copies checked zones into
' ListViewTangCi, removes them or reorders them, and the button states follow the check state of
' both lists. Selecting a vehicle node reloads ListViewTangCi from that vehicle's "//"-separated
' string in the tangCI list. Save sends the checked vehicles and the current zone order as one
' TANGCI_UPDATE message.
Option Explicit On

Imports System.Windows.Forms.ListView
Imports System.Windows.Forms.TreeView
Imports WindowsControlLibrary.Mapx
Imports WindowsControlLibrary

Public Class FormTangCI

    Private Sub FormTangCI_FormClosing(ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' The closing event args are passed to HasBatchingInfo as they are.
        HasBatchingInfo(e)

    End Sub

    Private Sub FormTangCI_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' The TANGCI_SEND command has an empty payload and goes out before the zone list and
            ' tree are filled.
            SendMsgToCommReport(EnumCommCmd.TANGCI_SEND, "")
            ' Assigning through the property rather than the field runs the setter, which rebuilds
            ' ListViewZoneList.
            Pts = FrmMain.ZoneManager.Pts

            GroupTreeNewHash(TreeViewVehicleList, Me, FrmMain.GroupManager.GroupList, FrmMain.vehiclelist)

        Catch ex As Exception
            ' Any exception is logged as Critical and swallowed, so the form still opens, possibly
            ' only partly filled.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormTangCI_Load")
        End Try


    End Sub

    Private ptsValue As List(Of MMapPoint)
    Public Property Pts() As List(Of MMapPoint)
        Get
            Return ptsValue
        End Get

        Set(ByVal vNewValue As List(Of MMapPoint))
            Try
                ptsValue = vNewValue

                With ListViewZoneList
                    ' ListView.Clear removes columns as well as items, so the column and checkbox
                    ' mode are set up again on every assignment.
                    .Clear()
                    Dim pt As New MMapPoint
                    .Columns.Add("名称", 200, HorizontalAlignment.Center)
                    .CheckBoxes = True

                    ' A Nothing value leaves the list empty but with its header column.
                    If vNewValue IsNot Nothing Then
                        For Each pt In vNewValue
                            .Items.Add(pt.PtName)
                        Next
                    End If

                End With
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "Pts")
            End Try

        End Set
    End Property


    ''' <summary>
    ''' Adds the single column only when none exists, so repeated calls are harmless and must run
    ''' before items are added.
    ''' </summary>
    Sub CheckListViewTangCICols()
        With ListViewTangCi
            If .Columns.Count = 0 Then
                .Columns.Add("名称", 200, HorizontalAlignment.Center)
                .CheckBoxes = True
            End If
        End With

    End Sub

    Private Sub ButtonMoveIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveIn.Click
        CheckListViewTangCICols()
        Dim lvt As ListViewItem
        ' Only the text is copied, and nothing checks for duplicates: moving zone A in twice gives
        ' two A rows.
        For Each lvt In ListViewZoneList.CheckedItems
            With ListViewTangCi
                .Items.Add(lvt.Text) 'Or other value/text
            End With

        Next

    End Sub

    Private Sub ButtonMoveOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveOut.Click
        Dim lvt As ListViewItem

        For Each lvt In ListViewTangCi.CheckedItems
            ListViewTangCi.Items.Remove(lvt)
        Next
    End Sub

    Private Sub ButtonMoveInAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveInAll.Click
        CheckListViewTangCICols()
        Dim lvt As ListViewItem
        For Each lvt In ListViewZoneList.Items
            With ListViewTangCi
                .Items.Add(lvt.Text) 'Or other value/text
            End With
        Next
    End Sub

    Private Sub ButtonMoveOutAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveOutAll.Click
        ListViewTangCi.Items.Clear()
    End Sub

    Private Sub ButtonMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveUp.Click
        CheckListViewTangCICols()

        Dim mindex As Integer
        Dim lvt As ListViewItem
        ' Only the first checked item that can move is shifted, then the loop exits. With checked
        ' items at indexes 0 and 3, index 0 is skipped and the item at 3 moves to 2.
        For Each lvt In ListViewTangCi.CheckedItems

            mindex = lvt.Index
            If mindex > 0 Then
                ListViewTangCi.Items.RemoveAt(mindex)
                ListViewTangCi.Items.Insert(mindex - 1, lvt)
                Exit For
            End If
        Next
    End Sub

    Private Sub ButtonMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveDown.Click
        CheckListViewTangCICols()
        Dim mindex As Integer
        Dim lvt As ListViewItem
        For Each lvt In ListViewTangCi.CheckedItems

            mindex = lvt.Index
            ' The last index, Count - 1, cannot move down, so the next checked item is tried
            ' instead.
            If mindex < (ListViewTangCi.Items.Count - 1) Then
                ListViewTangCi.Items.RemoveAt(mindex)
                ListViewTangCi.Items.Insert(mindex + 1, lvt)
                Exit For
            End If
        Next

    End Sub

    Private Sub ListViewTangCI_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListViewTangCi.ItemChecked
        BatchButtonState()
    End Sub

    Sub BatchButtonState()
        With ListViewTangCi
            ' Move Out depends on there being checked items, but Move Up and Move Down depend only
            ' on there being at least two items.
            If .CheckedItems.Count > 0 Then
                ButtonMoveOut.Enabled = True
            Else
                ButtonMoveOut.Enabled = False
            End If


            If .Items.Count > 1 Then
                ButtonMoveDown.Enabled = True
                ButtonMoveUp.Enabled = True
            Else
                ButtonMoveDown.Enabled = False
                ButtonMoveUp.Enabled = False
            End If
        End With

    End Sub

    Private Sub ListViewZoneList_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListViewZoneList.ItemChecked
        With ListViewZoneList.CheckedItems

            ' Only Move In depends on zone checks; Move In All stays as it is.
            If .Count > 0 Then
                ButtonMoveIn.Enabled = True

            Else
                ButtonMoveIn.Enabled = False

            End If
        End With
    End Sub

    Private Sub ButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSave.Click
        Dim cars As List(Of ClassCheckedNode) = GetCheckedTreeNode(TreeViewVehicleList, EnumCheckedNodeType.Vehicle)
        Dim tangciliststr As String = String.Empty
        Dim lvt As ListViewItem
        Dim cn As ClassCheckedNode
        For Each lvt In ListViewTangCi.Items
            ' Every zone name gets a "//" prefix, so zones A and B give "//A//B".
            tangciliststr &= "//" & lvt.Text
        Next

        Dim carstr As String = String.Empty
        For Each cn In cars
            ' Each checked vehicle node's NodeName is mapped through GetVsnByTid. With vehicles V1
            ' and V2 and zones A and B, the payload is "//V1//V2,//A//B".
            carstr &= "//" & GetVsnByTid(cn.NodeName, FrmMain.vehiclelist)
        Next
        SendMsgToCommReport(EnumCommCmd.TANGCI_UPDATE, carstr & "," & tangciliststr)
    End Sub

    ''' <summary>
    ''' Starts as an empty list, so GetTangCIStr returns Nothing before any data has been assigned.
    ''' </summary>
    Private tangCIValue As New List(Of TangCI)
    Public Property tangCI() As List(Of TangCI)
        Get
            Return tangCIValue
        End Get
        Set(ByVal value As List(Of TangCI))
            tangCIValue = value
        End Set
    End Property

    Private Sub TreeViewVehicleList_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewVehicleList.AfterSelect
        ' Only nodes tagged "vehicle" react, and the list is cleared before the lookup. A vehicle
        ' with no stored entry is left with an empty list.
        If e.Node.Tag = "vehicle" Then
            ListViewTangCi.Items.Clear()
            Dim tId As String = e.Node.Name

            Dim str As String = Me.GetTangCIStr(tId)
            If str Is Nothing Then Exit Sub

            CheckListViewTangCICols()
            Dim seperators() As String = {"//"}
            ' RemoveEmptyEntries drops the empty piece before the leading "//", so "//A//B" gives
            ' A and B, and pieces that are only whitespace are skipped below.
            Dim arr As String() = str.Split(seperators, StringSplitOptions.RemoveEmptyEntries)
            For Each arrstr As String In arr
                If Trim(arrstr).Length = 0 Then Continue For
                With ListViewTangCi
                    .Items.Add(arrstr) 'Or other value/text
                End With
            Next

        End If
    End Sub

    ''' <summary>
    ''' A linear search in which the first entry with a matching Tid wins. Nothing means the vehicle
    ''' has no entry.
    ''' </summary>
    Public Function GetTangCIStr(ByVal tid As String) As String
        For Each tci As TangCI In Me.tangCI
            If tci.Tid = tid Then
                Return tci.TcStr
            End If
        Next tci
        Return Nothing
    End Function

 
End Class
