''' <summary>
''' Answers the MsgBox questions of a form that runs on this thread (or of the threads it starts): every 200 ms each
''' open message box gets the answer. The captions of the boxes answered are kept in Asked.
''' </summary>
Public Class MessageBoxAnswer
    Implements IDisposable

    Public ReadOnly Asked As New List(Of String)
    Private ReadOnly timer As New Timer With {.Interval = 200}

    Public Sub New(answer As DialogResult)
        AddHandler timer.Tick,
            Sub()
                For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().DeclaringType Is GetType(MessageBox)).ToList()
                    If Not Asked.Contains(box.Text) Then Asked.Add(box.Text)
                    box.BeginInvoke(Sub() box.DialogResult = answer)
                Next
            End Sub
        timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
