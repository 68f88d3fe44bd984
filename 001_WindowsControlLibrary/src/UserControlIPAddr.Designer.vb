<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlIPAddr
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        MaskedTextBoxFourth = New MaskedTextBox()
        MaskedTextBoxThird = New MaskedTextBox()
        MaskedTextBoxSecond = New MaskedTextBox()
        MaskedTextBoxFirst = New MaskedTextBox()
        Label3 = New Label()
        Label2 = New Label()
        Label1 = New Label()
        SuspendLayout()
        ' 
        ' MaskedTextBoxFourth
        ' 
        MaskedTextBoxFourth.BorderStyle = BorderStyle.None
        MaskedTextBoxFourth.Location = New Point(144, 4)
        MaskedTextBoxFourth.Margin = New Padding(4, 4, 4, 4)
        MaskedTextBoxFourth.Mask = "000"
        MaskedTextBoxFourth.Name = "MaskedTextBoxFourth"
        MaskedTextBoxFourth.Size = New Size(27, 18)
        MaskedTextBoxFourth.TabIndex = 10
        MaskedTextBoxFourth.TextAlign = HorizontalAlignment.Right
        ' 
        ' MaskedTextBoxThird
        ' 
        MaskedTextBoxThird.BorderStyle = BorderStyle.None
        MaskedTextBoxThird.Location = New Point(97, 4)
        MaskedTextBoxThird.Margin = New Padding(4, 4, 4, 4)
        MaskedTextBoxThird.Mask = "000"
        MaskedTextBoxThird.Name = "MaskedTextBoxThird"
        MaskedTextBoxThird.Size = New Size(27, 18)
        MaskedTextBoxThird.TabIndex = 9
        MaskedTextBoxThird.TextAlign = HorizontalAlignment.Right
        ' 
        ' MaskedTextBoxSecond
        ' 
        MaskedTextBoxSecond.BorderStyle = BorderStyle.None
        MaskedTextBoxSecond.Location = New Point(51, 4)
        MaskedTextBoxSecond.Margin = New Padding(4, 4, 4, 4)
        MaskedTextBoxSecond.Mask = "000"
        MaskedTextBoxSecond.Name = "MaskedTextBoxSecond"
        MaskedTextBoxSecond.Size = New Size(27, 18)
        MaskedTextBoxSecond.TabIndex = 8
        MaskedTextBoxSecond.TextAlign = HorizontalAlignment.Right
        ' 
        ' MaskedTextBoxFirst
        ' 
        MaskedTextBoxFirst.BorderStyle = BorderStyle.None
        MaskedTextBoxFirst.Location = New Point(4, 4)
        MaskedTextBoxFirst.Margin = New Padding(4, 4, 4, 4)
        MaskedTextBoxFirst.Mask = "000"
        MaskedTextBoxFirst.Name = "MaskedTextBoxFirst"
        MaskedTextBoxFirst.Size = New Size(27, 18)
        MaskedTextBoxFirst.TabIndex = 7
        MaskedTextBoxFirst.TextAlign = HorizontalAlignment.Right
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(131, 6)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(15, 15)
        Label3.TabIndex = 4
        Label3.Text = "."
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(84, 6)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(15, 15)
        Label2.TabIndex = 2
        Label2.Text = "."
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(37, 6)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(15, 15)
        Label1.TabIndex = 1
        Label1.Text = "."
        ' 
        ' UserControlIPAddr
        ' 
        AutoScaleDimensions = New SizeF(8F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = SystemColors.ActiveCaptionText
        BorderStyle = BorderStyle.FixedSingle
        Controls.Add(MaskedTextBoxFourth)
        Controls.Add(MaskedTextBoxThird)
        Controls.Add(MaskedTextBoxSecond)
        Controls.Add(Label1)
        Controls.Add(MaskedTextBoxFirst)
        Controls.Add(Label2)
        Controls.Add(Label3)
        Margin = New Padding(4, 4, 4, 4)
        Name = "UserControlIPAddr"
        Size = New Size(173, 23)
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents MaskedTextBoxFourth As MaskedTextBox
    Friend WithEvents MaskedTextBoxThird As MaskedTextBox
    Friend WithEvents MaskedTextBoxSecond As MaskedTextBox
    Friend WithEvents MaskedTextBoxFirst As MaskedTextBox
End Class
