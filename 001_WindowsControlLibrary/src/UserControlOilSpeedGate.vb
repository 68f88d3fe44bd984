''' <summary>
''' Exposes four UShort thresholds, each stored as text in its own MaskedTextBox. Setters write the
''' number as text, and getters parse it through CheckTextValue, so reading a property can also
''' rewrite an invalid box to 10.
''' </summary>
Public Class UserControlOilSpeedGate

    Public Property OilAddGate As UShort
        Get
            Return CheckTextValue(MaskedTextBoxOilAddGate)
        End Get
        Set(value As UShort)
            MaskedTextBoxOilAddGate.Text = value
        End Set
    End Property

    Public Property OilSubGate As UShort
        Get
            Return CheckTextValue(MaskedTextBoxOilSubGate)
        End Get
        Set(value As UShort)
            MaskedTextBoxOilSubGate.Text = value
        End Set
    End Property

    Public Property OverSpeedGate As UShort
        Get
            Return CheckTextValue(MaskedTextBoxOverspeedGate)
        End Get
        Set(value As UShort)
            MaskedTextBoxOverspeedGate.Text = value
        End Set
    End Property
    Public Property LowSpeedGate As UShort
        Get
            Return CheckTextValue(MaskedTextBoxLowSpeedGate)
        End Get
        Set(value As UShort)
            MaskedTextBoxLowSpeedGate.Text = value
        End Set
    End Property

    'Checks Textbox Value, Sets as 10 if value is missing
    '@Param msk, the Maskedtextbox to be checked
    '@Return, returns the converted ushort from the MaskedTextBox
    Private Function CheckTextValue(ByVal msk As MaskedTextBox) As UShort
        Dim str As String = msk.Text
        If str Is Nothing Then
            msk.Text = 10
            Return 10

        ElseIf str.Length = 10 Then
            msk.Text = 10
            Return 10
        Else
            Try
                ' Any text CUShort rejects falls back to 10 in the catch, for example an empty
                ' box, letters, or "70000", which exceeds UShort's 65535 limit.
                Return CUShort(str)
            Catch ex As Exception
                msk.Text = 10
                Return 10
            End Try
        End If

    End Function

End Class
