''' <summary>
''' Holds one balance record: a company id, the balance yuE, the operator, an operation time that
''' defaults to when the object was created, and the operator IP. ToString joins these with commas
''' in a fixed order, followed by tid and ackCount; vno is left out.
''' </summary>
Public Class ClassTaxiFei
    Property ackCount As Int32
    Property vno As String
    Property tid As String
    Public Property companyId As String
    ''' <summary>
    ''' 客户的余额，单位:元
    ''' </summary>
    Public Property yuE As Double
    Public Property operateUser As String
    ''' <summary>
    ''' yyyy-MM-dd HH:mm:ss
    ''' </summary>
    Public Property oprDate As Date = Now
    Public Property oprIp As String
    Public Overrides Function ToString() As String
        Return companyId & "," &
                           Me.yuE & "," &
                           Me.operateUser & "," & Me.oprDate & "," & Me.oprIp & "," & Me.tid & "," & Me.ackCount
    End Function

End Class
