''' <summary>
''' A modal dialog that collects a line colour, width and name, which the caller reads through
''' UColor, UWidth and LineName after ShowDialog returns OK. The constructor sets the defaults:
''' AliceBlue, width 1 and an empty name. The controls' event handlers overwrite those values as the
''' user works.
''' </summary>
Public Class DialogSelectColorWidth

    Private ucolorValue As Color = System.Drawing.Color.AliceBlue
    Private uWidthValue As Integer
    Private lineNameValue As String

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The trimmed name is stored even when it is rejected. On rejection no DialogResult is
        ' set, so the dialog stays open for correction; a name of only spaces, for example, trims
        ' to length 0 and is refused.
        LineName = Trim(TextBoxLineName.Text)
        If LineName.Length = 0 Then
            MsgBox("线名输入无效！")
            Return
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ButtonColor_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ButtonColor.Click
        With ColorDialog1
            ' Cancelling the colour picker resets the colour to AliceBlue instead of keeping the
            ' earlier choice. Either way, the button background previews the result.
            If .ShowDialog = DialogResult.OK Then
                UColor = .Color
            Else
                UColor = Color.AliceBlue
            End If
        End With
        ButtonColor.BackColor = UColor
    End Sub

    Public Property UColor() As Color
        Get
            Return ucolorValue
        End Get
        Set(ByVal Value As Color)
            ucolorValue = Value
        End Set
    End Property

    Public Property UWidth() As Integer
        Get
            Return uWidthValue
        End Get
        Set(ByVal Value As Integer)
            uWidthValue = Value
        End Set
    End Property


    Public Property LineName() As String
        Get
            Return lineNameValue
        End Get
        Set(ByVal Value As String)
            lineNameValue = Value
        End Set
    End Property

    Private Sub ComboBoxWidth_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxWidth.SelectionChangeCommitted
        ' SelectedItem is an Object, so it is converted to Integer implicitly. Until a selection
        ' is committed, UWidth keeps its default of 1.
        Me.UWidth = Me.ComboBoxWidth.SelectedItem
    End Sub

    Private Sub DialogSelectColorWidth_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        UColor = System.Drawing.Color.AliceBlue
        ' A caller gets these values if the user confirms without changing the matching controls.
        UWidth = 1
        LineName = String.Empty
    End Sub

End Class
