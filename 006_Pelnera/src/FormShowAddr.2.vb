' Sets this form's window caption from the appTitle application setting when the form loads.
Imports Pelnera.My

Public Class FormShowAddr

    Private Sub FormShowAddr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Editing the appTitle setting changes this caption without changing code.
        Me.Text = My.Settings.appTitle
    End Sub

    Private Sub GroupNameLabel2_Click(sender As Object, e As EventArgs) Handles GroupNameLabel2.Click

    End Sub
End Class
