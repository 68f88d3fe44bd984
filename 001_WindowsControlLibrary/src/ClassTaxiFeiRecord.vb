''' <summary>
''' Extends ClassTaxiFei with the details of one charge: record and call ids, caller phone, amount,
''' fee type, driver and passenger pay states and an address, all as plain stored properties.
''' FromTaxiFei fills the inherited account fields from an existing ClassTaxiFei, and ToString
''' appends the amount and fee type to the base text.
''' </summary>
Public Class ClassTaxiFeiRecord
    Inherits ClassTaxiFei
    Private idValue As Integer
    Private callPhoneValue As String = ""
    Private driverPayStatusValue As EnumPayStatus
    Private passengerPayStatusValue As EnumPayStatus

    Private callIDValue As Integer
    Private feiValue As Decimal
    Private feiTypeValue As EnumTaxiFeiType
    ''' <summary>
    ''' Unlike callPhoneValue this starts as Nothing, so addr is Nothing until set or until
    ''' FromTaxiFei assigns an empty string.
    ''' </summary>
    Private addrValue As String

    ''' <summary>
    ''' Copies companyId, operateUser, oprDate, oprIp, tid and yuE and resets callID, callPhone and
    ''' addr, so a reused instance drops its previous call; vno, ackCount, id, fei, feiType and both
    ''' pay states keep their current values.
    ''' </summary>
    Public Sub FromTaxiFei(tf As ClassTaxiFei)
        Me.companyId = tf.companyId
        Me.operateUser = tf.operateUser
        Me.oprDate = tf.oprDate
        Me.oprIp = tf.oprIp
        Me.tid = tf.tid
        Me.yuE = tf.yuE
        Me.addr = ""
        Me.callID = -1
        Me.callPhone = ""
    End Sub

    Public Property id As Integer
        Get
            Return idValue
        End Get
        Set(value As Integer)
            idValue = value
        End Set
    End Property
    Public Property callPhone As String
        Get
            Return callPhoneValue
        End Get
        Set(value As String)
            callPhoneValue = value
        End Set
    End Property

    Public Property driverPayStatus As EnumPayStatus
        Get
            Return driverPayStatusValue
        End Get
        Set(value As EnumPayStatus)
            driverPayStatusValue = value
        End Set
    End Property
    Public Property passengerPayStatus As EnumPayStatus
        Get
            Return passengerPayStatusValue
        End Get
        Set(value As EnumPayStatus)
            passengerPayStatusValue = value
        End Set
    End Property
    Public Property callID As Integer
        Get
            Return callIDValue
        End Get
        Set(value As Integer)
            callIDValue = value
        End Set
    End Property

    Public Property fei As Decimal
        Get
            Return feiValue
        End Get
        Set(value As Decimal)
            feiValue = value
        End Set
    End Property
    Public Property feiType As EnumTaxiFeiType
        Get
            Return feiTypeValue
        End Get
        Set(value As EnumTaxiFeiType)
            feiTypeValue = value
        End Set
    End Property
    Public Property addr As String
        Get
            Return addrValue
        End Get
        Set(value As String)
            addrValue = value
        End Set
    End Property


    Public Overrides Function ToString() As String
        Return MyBase.ToString() & "," & fei & "," & feiType
    End Function

End Class
