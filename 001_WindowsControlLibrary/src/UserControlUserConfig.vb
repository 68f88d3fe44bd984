''' <summary>
''' Lets callers read and write a user-configuration group as properties, each forwarding straight
''' to a child control's Text or Checked value, so nothing is stored separately and every read
''' returns what the control currently shows.
''' </summary>
Public Class UserControlUserConfig

    Public Property UserConfigHeader As String
        Set(ByVal value As String)
            ' Text is kept exactly as entered, with no trimming or validation, so any parsing is
            ' up to the caller.
            Me.TextBoxUserCfgHeader.Text = value
        End Set
        Get
            Return Me.TextBoxUserCfgHeader.Text
        End Get
    End Property

    Public Property userConfigFalse As String
        Set(ByVal value As String)
            Me.TextBoxUserCfgFalse.Text = value
        End Set
        Get
            Return Me.TextBoxUserCfgFalse.Text
        End Get
    End Property

    Public Property UserConfigIsEnable As Boolean
        Set(ByVal value As Boolean)
            ' Setting Checked from code raises the check box's CheckedChanged event when the value
            ' differs, just as a user click would.
            Me.CheckBoxIsEnable.Checked = value
        End Set
        Get
            Return Me.CheckBoxIsEnable.Checked
        End Get
    End Property

    Public Property userConfigTrue As String
        Set(ByVal value As String)
            Me.TextBoxUserCfgTrue.Text = value
        End Set
        Get
            Return Me.TextBoxUserCfgTrue.Text
        End Get
    End Property
    Public Property userConfigZero As String
        Set(ByVal value As String)
            Me.TextBoxUserCfgZero.Text = value
        End Set
        Get
            Return Me.TextBoxUserCfgZero.Text
        End Get
    End Property

    Public Property DisplayHeader As String
        Set(ByVal value As String)
            ' Only changes the group box caption, not any configuration value.
            Me.GroupBoxUserConfig.Text = value
        End Set
        Get
            Return Me.GroupBoxUserConfig.Text
        End Get
    End Property

End Class
