' Holds the data classes for photo records, plus a manager that turns a list of photo reports into
' a delimited string and parses that string back. ClassPhotos carries one photo's bytes together
' with its vehicle, terminal, multimedia, camera, speed, position and time values.
' ClassPhotoReport pairs a Vsn with a photo count and encodes itself as "Vsn*PhotoCount".
' ClassPhotoReportManager joins reports with "#" and parses that form back, rejecting any report
' whose Vsn is still -1. Exceptions raised in Add or FromStr are logged, not rethrown.
Imports WindowsControlLibrary.GBPlatform
Public Class ClassPhotos
    Private addrValue As String = ""
    Public Property addr() As String
        Get
            Return addrValue
        End Get
        Set(ByVal _addr As String)
            addrValue = _addr
        End Set
    End Property
    ''' <summary>
    ''' Starts as an empty array, so reading Length is safe until a caller assigns Nothing through
    ''' the setter.
    ''' </summary>
    Private photoValue() As Byte = New Byte() {}
    Public Property photo() As Byte()
        Get
            Return photoValue
        End Get
        Set(ByVal _photo As Byte())
            photoValue = _photo
        End Set
    End Property
    Private VehicleNOValue As String = ""
    Public Property VehicleNO() As String
        Get
            Return VehicleNOValue
        End Get
        Set(ByVal _vno As String)
            VehicleNOValue = _vno
        End Set
    End Property
    Private TerminalIDValue As String = ""
    Public Property TerminalID() As String
        Get
            Return TerminalIDValue
        End Get
        Set(ByVal _tid As String)
            TerminalIDValue = _tid
        End Set
    End Property

    Private mmSourceValue As EnumGBMutiMediaEventCode
    Public Property mmSource() As EnumGBMutiMediaEventCode
        Get
            Return mmSourceValue
        End Get
        Set(ByVal value As EnumGBMutiMediaEventCode)
            mmSourceValue = value
        End Set
    End Property
    Private mmFormatValue As EnumGBMultiMediaFormatCode
    Public Property mmFormat() As EnumGBMultiMediaFormatCode
        Get
            Return mmFormatValue
        End Get
        Set(ByVal value As EnumGBMultiMediaFormatCode)
            mmFormatValue = value
        End Set
    End Property
    Private mmTypeValue As EnumGBMultiMediaType
    Public Property mmType() As EnumGBMultiMediaType
        Get
            Return mmTypeValue
        End Get
        Set(ByVal value As EnumGBMultiMediaType)
            mmTypeValue = value
        End Set
    End Property
    Private cameraNoValue As Integer
    Public Property cameraNo() As Integer
        Get
            Return cameraNoValue
        End Get
        Set(ByVal value As Integer)
            cameraNoValue = value
        End Set
    End Property

    Private speedValue As Short
    Public Property speed() As Short
        Get
            Return speedValue
        End Get
        Set(ByVal value As Short)
            speedValue = value
        End Set
    End Property

    Private latitudeValue As Double
    Public Property latitude() As Double
        Get
            Return latitudeValue
        End Get
        Set(ByVal value As Double)
            latitudeValue = value
        End Set
    End Property
    Private longititudeValue As Double
    Public Property longititude() As Double
        Get
            Return longititudeValue
        End Get
        Set(ByVal value As Double)
            longititudeValue = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to the local time when the instance was constructed, not when the photo was taken,
    ''' until a caller sets it.
    ''' </summary>
    Private SystemTimeValue As DateTime = Now
    Public Property SystemTime() As Date
        Get
            Return SystemTimeValue
        End Get
        Set(ByVal value As Date)
            SystemTimeValue = value
        End Set
    End Property
    Private VehicleSNValue As Integer
    Public Property VehicleSN() As Integer
        Get
            Return VehicleSNValue
        End Get
        Set(ByVal _vsnn As Integer)
            VehicleSNValue = _vsnn
        End Set
    End Property
End Class
Public Class ClassPhotoReportManager
    ''' <summary>
    ''' ReadOnly fixes only the reference, so callers can still add to PrList directly and skip the
    ''' filtering done in Add.
    ''' </summary>
    Private prListValue As New List(Of ClassPhotoReport)
    Public ReadOnly Property PrList() As List(Of ClassPhotoReport)
        Get
            Return prListValue
        End Get
    End Property
    ''' <summary>
    ''' Skips Nothing and any report still holding the constructor's Vsn of -1. ClassPhotoReport
    ''' does not override Equals, so Contains compares references, and two separate reports with
    ''' equal values are both added.
    ''' </summary>
    Public Sub Add(ByVal cpr As ClassPhotoReport)
        Try

            If cpr IsNot Nothing AndAlso cpr.Vsn <> -1 Then
                If Not PrList.Contains(cpr) Then
                    PrList.Add(cpr)
                End If
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPhotoReportManager_ADD")
        End Try
    End Sub
    Public Sub Clear()
        Me.PrList.Clear()
    End Sub
    ''' <summary>
    ''' Puts "#" after every report, so reports (5,3) and (7,0) give "5*3#7*0#", and an empty list
    ''' gives an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder
        For Each cpr As ClassPhotoReport In Me.PrList
            sb.Append(cpr.ToString + "#")
        Next
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Appends to the current list without clearing it, so call Clear first to replace the
    ''' contents. The trailing "#" leaves an empty last piece, which has no "*" and is skipped. If a
    ''' number fails to convert, the exception is logged, the remaining pieces are dropped, and
    ''' reports already added stay in the list.
    ''' </summary>
    Public Sub FromStr(ByVal recStr As String)
        Try

            If recStr Is Nothing Then Exit Sub
            Dim vali As String() = recStr.Split("#")
            For Each s As String In vali
                If s.Contains("*") Then
                    Dim cpr As New ClassPhotoReport
                    cpr.FromStr(s)
                    Me.Add(cpr)
                End If
            Next
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPhotoReportManager_FromStr")
        End Try
    End Sub
End Class
''' <summary>
''' 照片信息类
''' </summary>
''' <remarks></remarks>
Public Class ClassPhotoReport
    Private vsnValue As Integer
    Private photoCountValue As Integer
    Property Vsn() As Integer
        Get
            Return vsnValue
        End Get
        Set(ByVal _vsn As Integer)
            vsnValue = _vsn
        End Set
    End Property
    Property PhotoCount() As Integer
        Get
            Return photoCountValue
        End Get
        Set(ByVal _PhotoCount As Integer)
            photoCountValue = _PhotoCount
        End Set
    End Property


    ''' <summary>
    ''' Sets -1 in both fields to mark a report as not parsed; ClassPhotoReportManager.Add rejects a
    ''' report whose Vsn is still -1.
    ''' </summary>
    Public Sub New()
        Vsn = -1
        PhotoCount = -1
    End Sub
    Public Overrides Function toString() As String
        Return CStr(Vsn) + "*" + CStr(PhotoCount)
    End Function
    ''' <summary>
    ''' "12*4" gives Vsn 12 and PhotoCount 4, and fields after the second "*" are ignored. With
    ''' fewer than two parts the -1 defaults remain. A non-numeric part makes CInt throw to the
    ''' caller.
    ''' </summary>
    Public Sub FromStr(ByVal s As String)
        If s Is Nothing Then Exit Sub
        Dim valus() As String = s.Split("*")
        If valus.Length >= 2 Then
            Vsn = CInt(valus(0))
            PhotoCount = CInt(valus(1))
        End If
    End Sub
End Class
