' Holds one parcel-tracking query result: the carrier code and name, the document number, a state,
' a serial number, the creation time and the raw detail text. kuaiDiInfo is read-only in effect:
' its getter rebuilds readable text from contextDetails each time it is read, and falls back to
' that raw text when it cannot be parsed. The constructor fills every string with an empty value,
' so no property starts as Nothing.
Imports System.Web.Script.Serialization
Imports CommonDll.ClassJSONHelper

Public Class ClassKuaiDiInfo
    '快递信息查询 结果类
    Private jsHelper As New CommonDll.ClassJSONHelper

    Public Sub New()
        comCode = ""
        contextDetails = ""
        ' The creation time is the local clock when the object is built, and sn stays at its
        ' default of 0.
        createDate = Now
        docNumber = ""
        kdState = EnumKuaiDi100State.未知
        comName = ""
        kuaiDiInfo = ""
    End Sub

    Property kuaiDiInfo() As String
        Get
            Try
                ' The details are expected to be a JSON array whose items carry "time" and
                ' "context" keys, read late-bound; for example [{"time":"t1","context":"c1"}]
                ' yields "t1   c1" followed by a line break.
                Dim context As Object = jsHelper.JsDeserialize(Of Object)(contextDetails)
                Dim str As New System.Text.StringBuilder
                For Each item In context
                    Dim d1 As String = item.Item("time")
                    Dim c1 As String = item.Item("context")
                    str.AppendLine(d1 & "   " & c1)
                Next
                Return str.ToString
            Catch ex As Exception

            End Try
            ' Reached when the text is not such an array or an item lacks a key, so the caller
            ' then gets the raw detail text unchanged.
            Return contextDetailsValue
        End Get
        Set(value As String)
            kuaiDiInfoValue = value
        End Set
    End Property

    Private kuaiDiInfoValue As String
    Public Property sn() As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property
    Private snValue As Integer

    Public Property comName() As String
        Get
            Return comNameValue
        End Get
        Set(ByVal value As String)
            comNameValue = value
        End Set
    End Property
    Private comNameValue As String


    Public Property kdState() As EnumKuaiDi100State
        Get
            Return kdStateValue
        End Get
        Set(ByVal value As EnumKuaiDi100State)
            kdStateValue = value
        End Set
    End Property
    Private kdStateValue As EnumKuaiDi100State

    Public Property contextDetails() As String
        Get
            Return contextDetailsValue
        End Get
        Set(ByVal value As String)
            contextDetailsValue = value
        End Set
    End Property
    Private contextDetailsValue As String

    Public Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(ByVal value As Date)
            createDateValue = value
        End Set
    End Property

    Private createDateValue As Date

    Public Property docNumber() As String
        Get
            Return docNumberValue
        End Get
        Set(ByVal value As String)
            docNumberValue = value
        End Set
    End Property


    Private docNumberValue As String


    Public Property comCode() As String
        Get
            Return comCodeValue
        End Get
        Set(ByVal value As String)
            comCodeValue = value
        End Set
    End Property
    Private comCodeValue As String

End Class
