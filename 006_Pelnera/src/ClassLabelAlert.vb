''' <summary>
''' Names eight label alert kinds, numbered 0 to 7 in declaration order.
''' </summary>
Public Class ClassLabelAlert
    Enum LabelAlertType
        LabelCutOff
        LabelLongTimeStop
        LabelLowSpeed
        LabelOverSpeed
        LabelPathAway
        LabelPilaojiashi
        LabelZoneIn
        LabelZoneOut
    End Enum
End Class
