Imports System.Drawing.Drawing2D
Namespace MyControls
Public Class YDataGridView
    Inherits DataGridView
    ''' <summary>
    ''' Gradient end colors for the header cells: white fading to a light grey.
    ''' </summary>
    Private color1 As Color = Color.FromArgb(255, 255, 255)
    Private color2 As Color = Color.FromArgb(241, 242, 244)
    Public Sub New()
        ' Without header visual styles and with transparent header back colors, the default header
        ' painting lets the gradient drawn in OnCellPainting show through.
        Me.EnableHeadersVisualStyles = False
        Me.RowTemplate.HeaderCell.Style.BackColor = Color.Transparent '逐行设置
        Me.ColumnHeadersDefaultCellStyle.BackColor = Color.Transparent '设置一开始时候的样式，默认颜色
        Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect
    End Sub
    Protected Overrides Sub OnCellPainting(e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        MyBase.OnCellPainting(e)

        ' Index -1 marks a header: column -1 is a row header with a horizontal gradient, row -1 a
        ' column header with a vertical one; the top-left corner matches both and ends with the
        ' vertical fill.
        If e.ColumnIndex = -1 Then
            Using b As New LinearGradientBrush(e.CellBounds, color1, color2, LinearGradientMode.Horizontal)
                e.Graphics.FillRectangle(b, e.CellBounds)
            End Using
        End If
        If e.RowIndex = -1 Then
            Using b As New LinearGradientBrush(e.CellBounds, color1, color2, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(b, e.CellBounds)
            End Using
        End If

    End Sub
    Protected Overrides Sub OnScroll(ByVal e As ScrollEventArgs)
        MyBase.OnScroll(e)
    End Sub
    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
    End Sub

End Class
End Namespace
