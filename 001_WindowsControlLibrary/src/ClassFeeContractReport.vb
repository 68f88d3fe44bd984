''' <summary>
''' Extends a task fee report row with its contract's name, number and total price.
''' </summary>
Public Class ClassFeeContractReport
    Inherits ClassFeeTaskReport

    Public Property contractName As String = ""

    Public Property contractNo As String = ""
    Public Property totalPrice As Decimal
End Class
