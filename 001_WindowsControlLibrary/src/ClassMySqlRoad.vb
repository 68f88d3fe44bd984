' A plain data holder for one row of the road table: an integer id, a name and a SqlGeography
' shape, with no logic beyond the property accessors.
Imports CommonDll
''' <summary>
''' 数据库表road
''' </summary>
Public Class ClassMySqlRoad
    Public Sub New()

    End Sub

    Private idValue As Integer
    Public Property id() As Integer
        Get
            Return idValue
        End Get
        Set(ByVal value As Integer)
            idValue = value
        End Set
    End Property

    Private nameValue As String
    Public Property name() As String
        Get
            Return nameValue
        End Get
        Set(ByVal value As String)
            nameValue = value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing until assigned; nothing in this class builds or checks the shape.
    ''' </summary>
    Private geomValue As Microsoft.SqlServer.Types.SqlGeography
    Public Property geom() As Microsoft.SqlServer.Types.SqlGeography
        Get
            Return geomValue
        End Get
        Set(ByVal value As Microsoft.SqlServer.Types.SqlGeography)
            geomValue = value
        End Set
    End Property
End Class
