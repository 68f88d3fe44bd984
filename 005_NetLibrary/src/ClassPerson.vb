' Holds one person's record as a plain set of read-write auto-properties, with no methods or
' validation. String properties start as empty strings rather than Nothing, so callers can read
' them without null checks. Date properties take the clock time when the instance is constructed.
' The two integer link fields start at -1, and the enum types come from the imported storage
' module.
Imports CommonDll.ModuleDataStorage.TS

Public Class ClassPerson 
    ''' <summary>
    ''' sn has no initializer, so it reads 0 until assigned. This differs from the -1 used by
    ''' loginUser and departmentSn.
    ''' </summary>
    Public Property sn As Integer
    Public Property full_name As String = ""
    Public Property code As String = ""
    Public Property gender As EnumSex
    Public Property phone As String = ""
    Public Property email As String = ""
    Public Property identity_number As String = ""
    Public Property identity_resource_code As String = ""
    ''' <summary>
    ''' Now is evaluated per instance at construction, so an unassigned date reads as the creation
    ''' moment. It cannot be told apart from a date deliberately set to that time.
    ''' </summary>
    Public Property identity_expiration_date As Date = Now
    Public Property credit_certificate_resource_code As String = ""
    Public Property head_picture_resource_code As String = ""
    Public Property political_status As String = ""
    Public Property marital_status As String = ""
    Public Property native_place As String = ""
    Public Property registed_residence As String = ""
    Public Property identity_card_address As String = ""
    Public Property current_residence As String = ""
    Public Property emergency_contact_person As String = ""
    Public Property emergency_contact_phone As String = ""
    Public Property school_of_graduation As String = ""
    Public Property education As String = ""
    Public Property major As String = ""
    Public Property start_date_of_first_job As Date = Now
    Public Property employment_date As Date = Now
    Public Property position_name As String = ""
    Public Property driver_license_no As String = ""
    Public Property driver_license_resource_code As String = ""
    Public Property driver_license_issuing_authority As String = ""
    Public Property driver_license_start_date As Date = Now
    Public Property driver_license_expiration_date As Date = Now
    Public Property driver_license_accept_type As String = ""
    Public Property qualification_certificate_number As String = ""
    Public Property qualification_certificate_resource_code As String = ""
    Public Property qualification_certificate_expiration_date As Date = Now
    Public Property cert_status As EnumCertStatus
    Public Property audit_description As String = ""
    ''' <summary>
    ''' New records default to inactive until a caller changes user_status.
    ''' </summary>
    Public Property user_status As EnumUserActiveState = EnumUserActiveState.inactive
    Public Property root_flag As Boolean
    ''' <summary>
    ''' Defaults to the 未确定 member rather than the enum's zero value.
    ''' </summary>
    Public Property user_type As EnumPersonUserType = EnumPersonUserType.未确定
    Public Property remark As String = ""
    Public Property disabled As Boolean
    Public Property creator_user_code As String = ""
    Public Property creator_username As String = ""
    Public Property creator As String = ""
    Public Property createDate As Date = Now
    Public Property owner_org_code As String = ""
    Public Property user_code As String = ""
    Public Property owner_user_code As String = ""
    ''' <summary>
    ''' Both loginUser and departmentSn default to -1 as their "not set" value.
    ''' </summary>
    Public Property loginUser As Integer = -1
    Public Property departmentSn As Integer = -1
End Class
