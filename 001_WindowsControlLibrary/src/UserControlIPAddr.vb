''' <summary>
''' A user control that edits an IPv4 address split across four masked text boxes. Each box's
''' TextChanged handler clamps its value to 255. The KeyDown handlers of the first three boxes move
''' focus forward when a dot is pressed. GetIP joins the four boxes into a dotted string, SetIP
''' fills them from one, and the IP property wraps both. Every handler swallows its exceptions, so
''' bad input leaves the boxes unchanged instead of raising an error.
''' </summary>
Public Class UserControlIPAddr

    Private Sub MaskedTextBoxFirst_KeyDown(sender As Object, e As KeyEventArgs) Handles MaskedTextBoxFirst.KeyDown
        Try
            ' Both the keypad and main-keyboard dot move to the next box and clear it, discarding
            ' its value.
            If (e.KeyCode = Keys.Decimal) Or (e.KeyCode = Keys.OemPeriod) Then
                e.Handled = False
                MaskedTextBoxSecond.Focus()
                MaskedTextBoxSecond.Clear()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MaskedTextBoxFirst_TextChanged(sender As Object, e As EventArgs) Handles MaskedTextBoxFirst.TextChanged
        Try
            ' The "000" mask allows up to 999, so larger values are clamped to 255. Reassigning
            ' Text raises this event again, but 255 passes the check.
            If MaskedTextBoxFirst.Text.Length > 0 AndAlso CInt(MaskedTextBoxFirst.Text) > 255 Then
                ' The Integer 255 is implicitly converted to the string "255". If CInt fails on
                ' the text, the exception is swallowed and the text stays as typed.
                MaskedTextBoxFirst.Text = 255
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' No KeyDown handler for the fourth box exists here, so a dot typed in the last box does not
    ''' move focus.
    ''' </summary>
    Private Sub MaskedTextBoxFourth_TextChanged(sender As Object, e As EventArgs) Handles MaskedTextBoxFourth.TextChanged
        Try
            ' Same 255 clamp as the first box.
            If MaskedTextBoxFourth.Text.Length > 0 AndAlso CInt(MaskedTextBoxFourth.Text) > 255 Then
                MaskedTextBoxFourth.Text = 255
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MaskedTextBoxSecond_KeyDown(sender As Object, e As KeyEventArgs) Handles MaskedTextBoxSecond.KeyDown
        Try
            If (e.KeyCode = Keys.Decimal) Or (e.KeyCode = Keys.OemPeriod) Then
                e.Handled = False
                MaskedTextBoxThird.Focus()
                MaskedTextBoxThird.Clear()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MaskedTextBoxSecond_TextChanged(sender As Object, e As EventArgs) Handles MaskedTextBoxSecond.TextChanged
        Try
            If MaskedTextBoxSecond.Text.Length > 0 AndAlso CInt(MaskedTextBoxSecond.Text) > 255 Then
                MaskedTextBoxSecond.Text = 255
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MaskedTextBoxThird_KeyDown(sender As Object, e As KeyEventArgs) Handles MaskedTextBoxThird.KeyDown
        Try
            If (e.KeyCode = Keys.Decimal) Or (e.KeyCode = Keys.OemPeriod) Then
                e.Handled = False
                MaskedTextBoxFourth.Focus()
                MaskedTextBoxFourth.Clear()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MaskedTextBoxThird_TextChanged(sender As Object, e As EventArgs) Handles MaskedTextBoxThird.TextChanged
        Try
            If MaskedTextBoxThird.Text.Length > 0 AndAlso CInt(MaskedTextBoxThird.Text) > 255 Then
                MaskedTextBoxThird.Text = 255
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Function GetIP() As String
        Try
            Dim sRet As String = String.Format("{0}.{1}.{2}.{3}",
                                               CInt(MaskedTextBoxFirst.Text), CInt(MaskedTextBoxSecond.Text), CInt(MaskedTextBoxThird.Text), CInt(MaskedTextBoxFourth.Text))
            Return sRet
        Catch ex As Exception
        End Try
        ' Reached only when a CInt above throws, for example when any box is empty.
        Return Nothing
    End Function

    Public Sub SetIP(ipStr As String)
        Try
            ' Null, empty or dot-free input is ignored and the boxes keep their values.
            If ipStr IsNot Nothing AndAlso ipStr.Length > 0 AndAlso ipStr.Contains(".") Then
                Dim ipArr = ipStr.Split(".")
                ' Anything but exactly four dot-separated parts is ignored and the boxes keep
                ' their values.
                If ipArr.Length = 4 Then
                    ' "d3" pads to fill the three-digit mask, e.g. 7 becomes "007". A non-numeric
                    ' part throws before any box is written, so the boxes keep their values.
                    Dim sFirst As String = CInt(ipArr(0)).ToString("d3")
                    Dim sSecond As String = CInt(ipArr(1)).ToString("d3")
                    Dim sThird As String = CInt(ipArr(2)).ToString("d3")
                    Dim sFourth As String = CInt(ipArr(3)).ToString("d3")
                    ' A part above 255 is still written, e.g. "300" goes in as "300", and that
                    ' box's TextChanged handler then clamps it to 255.
                    MaskedTextBoxFirst.Text = sFirst
                    MaskedTextBoxSecond.Text = sSecond
                    MaskedTextBoxThird.Text = sThird
                    MaskedTextBoxFourth.Text = sFourth
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Property IP() As String
        Get
            ' Returns Nothing while any box is empty or cannot be converted.
            Return GetIP()
        End Get
        Set(value As String)
            ' Malformed values are silently ignored, so assigning the property does not guarantee
            ' the boxes change.
            SetIP(value)
        End Set
    End Property
End Class
