''' <summary>
''' Sets the window caption from the appTitle setting when loaded; clicking GroupNameLabel2 does
''' nothing.
''' </summary>
Public Class FormShowAddr
 
    Private Sub FormShowAddr_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = My.Settings.appTitle
    End Sub

    Private Sub GroupNameLabel2_Click(sender As Object, e As EventArgs) Handles GroupNameLabel2.Click

    End Sub

 
End Class
