Namespace MyControls
Public Class YNButton
    Inherits Button

    ''' <summary>
    ''' Shared fields load each image once, and every button instance reuses the same Image objects.
    ''' </summary>
    Private Shared ReadOnly normalImage As Image = My.Resources.normal
    Private Shared ReadOnly pressImage As Image = My.Resources.press

    Public Sub New()
        Me.BackgroundImage = normalImage   '按钮背景图片可以在这里设置
        ' Flat style with zero border and transparent hover and press colors leaves the background
        ' image as the only visible state change.
        Me.FlatStyle = Windows.Forms.FlatStyle.Flat
        Me.BackgroundImageLayout = ImageLayout.Stretch
        Me.ForeColor = Color.Black
        Me.BackColor = Color.Transparent '背景色设置为透明可以配合图片背景设置实现效果
        Dim a As FlatButtonAppearance = Me.FlatAppearance
        a.BorderSize = 0
        a.MouseDownBackColor = Color.Transparent
        a.MouseOverBackColor = Color.Transparent
    End Sub

    Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
        Get
            Return False  '重写ShowFocusCues，阻止鼠标点击按钮时出现的虚线
        End Get
    End Property

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        MyBase.OnMouseEnter(e)
        ' Entering swaps in the press image, and OnMouseLeave restores the normal one, so the
        ' "pressed" look tracks hovering rather than clicking.
        Me.BackgroundImage = pressImage      '鼠标进入的背景,可以用设置好的按钮背景图片
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        Me.BackgroundImage = normalImage    '鼠标移开之后的背景，可以设置为原本按钮背景图片
    End Sub

End Class
End Namespace
