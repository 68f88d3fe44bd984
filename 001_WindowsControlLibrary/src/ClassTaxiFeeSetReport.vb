''' <summary>
''' Carries one TaxiFeeSet row: terminal id, vehicle number, operator, creation and update times,
''' acknowledgement result and the fee set as JSON text. ClassTaxiFeeSetManager fills it from
''' readers and writes its fields to the table. ToTaxiFeeSet turns the stored JSON into a
''' ClassTaxiFeeSet whose ToBytes produces the encoded parameter buffer. String fields start as
''' empty text rather than Nothing.
''' </summary>
Public Class ClassTaxiFeeSetReport
    ''' <summary>
    ''' A new report starts as 调价失败 until a read or the caller sets another result. Insert stores
    ''' whatever value is held here.
    ''' </summary>
    Private isAckedValue As WindowsControlLibrary.GBPlatform.EnumTiaoJiaResult = WindowsControlLibrary.GBPlatform.EnumTiaoJiaResult.调价失败

    Private oprManValue As String = ""
    ''' <summary>
    ''' Both dates default to the moment of construction. Insert ignores them and writes Now
    ''' instead, so only rows read back carry the stored times.
    ''' </summary>
    Private updateDateValue As DateTime = Now

    Private createDateValue As DateTime = Now

    Private feeSetJsonStrValue As String = ""

    Private vehicleNoValue As String = ""

    Private terminalidValue As String = ""

    Public Property isAcked As WindowsControlLibrary.GBPlatform.EnumTiaoJiaResult
        Get
            Return Me.isAckedValue
        End Get
        Set(ByVal value As WindowsControlLibrary.GBPlatform.EnumTiaoJiaResult)
            Me.isAckedValue = value
        End Set
    End Property

    Public Property oprMan As String
        Get
            Return Me.oprManValue
        End Get
        Set(ByVal value As String)
            Me.oprManValue = value
        End Set
    End Property

    Public Property updateDate As Date
        Get
            Return Me.updateDateValue
        End Get
        Set(ByVal value As Date)
            Me.updateDateValue = value
        End Set
    End Property

    Public Property createDate As Date
        Get
            Return Me.createDateValue
        End Get
        Set(ByVal value As Date)
            Me.createDateValue = value
        End Set
    End Property

    Public Property feeSetJsonStr As String
        Get
            Return Me.feeSetJsonStrValue
        End Get
        Set(ByVal value As String)
            Me.feeSetJsonStrValue = value
        End Set
    End Property

    Public Property vehicleNo As String
        Get
            Return Me.vehicleNoValue
        End Get
        Set(ByVal value As String)
            Me.vehicleNoValue = value
        End Set
    End Property

    Public Property terminalid As String
        Get
            Return Me.terminalidValue
        End Get
        Set(ByVal value As String)
            Me.terminalidValue = value
        End Set
    End Property
    ''' <summary>
    ''' The returned object is the one JsonDeserializer hands back, which replaces the blank
    ''' instance passed in as its second argument. Its values depend entirely on feeSetJsonStr.
    ''' </summary>
    Public Function ToTaxiFeeSet() As ClassTaxiFeeSet
        Dim feeSet As New ClassTaxiFeeSet
        Dim cj As New CommonDll.ClassJSONHelper
        feeSet = cj.JsonDeserializer(Of ClassTaxiFeeSet)(Me.feeSetJsonStr, feeSet)
        Return feeSet
    End Function
End Class
