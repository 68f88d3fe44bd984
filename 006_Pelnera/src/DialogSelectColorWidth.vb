' Dialog that collects a line name, a color and a width, which the caller reads from UColor,
' UWidth and LineName once it closes with OK. OK trims the entered name and keeps the dialog open
' with a message when the result is empty. The color button runs ColorDialog1 and paints itself
' with the result. The width is taken from the combo box's committed selection. The constructor
' sets the defaults: AliceBlue, width 1 and an empty name.
Imports WindowsControlLibrary.MyControls
Public Class DialogSelectColorWidth
    Private ucolorValue As Color = Color.AliceBlue
    Private uWidthValue As Integer
    Private lineNameValue As String

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.LineName = Trim(Me.TextBoxLineName.Text)
        ' A name made only of spaces trims to length zero and is rejected the same way as an empty
        ' one.
        If LineName.Length = 0 Then
            MsgBox("线名输入无效！")
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ButtonColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonColor.Click
        Dim d As DialogResult
        With Me.ColorDialog1
            d = .ShowDialog
            If d = System.Windows.Forms.DialogResult.OK Then
                Me.UColor = .Color
            Else
                ' Cancelling the color picker resets the color to AliceBlue instead of keeping any
                ' earlier pick.
                Me.UColor = Color.AliceBlue
            End If
        End With

        Me.ButtonColor.BackColor = Me.UColor
    End Sub

    Public Property UColor() As Color
        Get
            Return ucolorValue
        End Get
        Set(ByVal value As Color)
            ucolorValue = value
        End Set
    End Property

    Public Property UWidth() As Integer
        Get
            Return uWidthValue
        End Get
        Set(ByVal value As Integer)
            uWidthValue = value
        End Set
    End Property

    Public Property LineName() As String
        Get
            Return lineNameValue
        End Get
        Set(ByVal value As String)
            lineNameValue = value
        End Set
    End Property

    Private Sub ComboBoxWidth_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxWidth.SelectionChangeCommitted
        ' SelectedItem is an Object converted implicitly to Integer, so each combo item must be
        ' convertible to a number. UWidth keeps 1 until the user commits a choice.
        Me.UWidth = ComboBoxWidth.SelectedItem
    End Sub


    Private Sub DialogSelectColorWidth_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.UColor = Color.AliceBlue
        Me.UWidth = 1
        ' VB names are case-insensitive, so this sets the LineName property. LineName therefore
        ' reads as empty, not Nothing, before OK is pressed.
        lineName = String.Empty ''May being null!
    End Sub

End Class
