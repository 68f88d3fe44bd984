Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' The helpers of ModulePublicFunction that the desktop client (006) calls: the tags of the map tools,
''' the command words sent to the service center, the menu colours and the numbering of grid rows.
''' </summary>
Partial Public Module ModulePublicFunction

    ''' <summary>The tag a map cursor carries for a tool: the tool's name.</summary>
    Public Function GetCursorTagStr(ByVal t As EnumCursorType) As String
        Return [Enum].GetName(GetType(EnumCursorType), t)
    End Function

    ''' <summary>The tool a cursor tag names (GetCursorTagStr); Arrow for no tag or an unknown one.</summary>
    Public Function GetCursorTypeFromStr(ByVal tag As Object) As EnumCursorType
        Dim t As EnumCursorType
        If tag IsNot Nothing AndAlso [Enum].TryParse(CStr(tag), t) Then Return t
        Return EnumCursorType.Arrow
    End Function

    ''' <summary>The word a command goes by on the service center's line: its name in lower case.</summary>
    Public Function GetCmdStr(ByVal cmd As EnumCommCmd) As String
        Dim name As String = [Enum].GetName(GetType(EnumCommCmd), cmd)
        If name Is Nothing Then name = CInt(cmd).ToString()
        Return name.ToLower()
    End Function

    ''' <summary>
    ''' A command for the service center, "&lt;cmd&gt;,&lt;CenterSN&gt;,&lt;additional&gt;,&lt;sub command&gt;;" like
    ''' FrmMain.SendMsgToComm(cmd, subCmd, sendStr) writes it; without a sub command (Empty) it ends
    ''' after the additional text.
    ''' </summary>
    Public Function GetSendUpCmdStr(ByVal cmd As EnumCommCmd, ByVal subCmd As EnumSubCmdType, ByVal centerSN As Integer, ByVal additional As String) As String
        If subCmd = EnumSubCmdType.Empty Then
            Return String.Format("{0},{1},{2};", GetCmdStr(cmd), centerSN, additional)
        End If
        Return String.Format("{0},{1},{2},{3};", GetCmdStr(cmd), centerSN, additional, CInt(subCmd))
    End Function

    Public Function GetMenuBackGroundColor() As Color
        Return SystemColors.MenuBar
    End Function

    Public Function GetMenuFontColor() As Color
        Return SystemColors.MenuText
    End Function

    ''' <summary>Numbers a grid's rows in their header cells, from 1.</summary>
    Public Sub DisplayDatagridViewHeader(ByVal dgv As DataGridView)
        For Each r As DataGridViewRow In dgv.Rows
            If Not r.IsNewRow Then r.HeaderCell.Value = (r.Index + 1).ToString()
        Next
    End Sub

    ''' <summary>Numbers one row of a grid in its header cell (a RowsAdded handler calls it).</summary>
    Public Sub DisplayDatagridViewRowHeader(ByVal dgv As DataGridView, ByVal rowIndex As Integer, Optional ByVal caller As String = "")
        If rowIndex >= 0 AndAlso rowIndex < dgv.Rows.Count Then dgv.Rows(rowIndex).HeaderCell.Value = (rowIndex + 1).ToString()
    End Sub

    ''' <summary>Whether a row of the grid holds the value in the column.</summary>
    Public Function IsDataGridViewContainsRow(ByVal dgv As DataGridView, ByVal value As Object, ByVal colName As String) As Boolean
        For Each r As DataGridViewRow In dgv.Rows
            If Not r.IsNewRow AndAlso Object.Equals(CStr(r.Cells(colName).Value), CStr(value)) Then Return True
        Next
        Return False
    End Function
End Module
