''' <summary>
''' Holds connection settings: communication, database and transmit server addresses and ports, a
''' local listen port and database credentials. Each is a property that reads and writes its own
''' private field with no checks or conversion. Each field keeps exactly what was last assigned.
''' Until then, strings are Nothing and integers are 0. Apart from the fields themselves the class
''' holds no state and needs no call order.
''' </summary>
Public Class GateCfgGB

    Private appCommAddrValue As String
    ''' <summary>
    ''' A property declared without an access modifier is Public in Visual Basic, so every field
    ''' here can be read and changed from outside through its property.
    ''' </summary>
    Property appCommAddr() As String
        Get
            Return appCommAddrValue
        End Get
        Set(ByVal value As String)
            appCommAddrValue = value
        End Set
    End Property
    Private appCommPortValue As Integer
    ''' <summary>
    ''' An Integer port that stays 0 until assigned. Nothing limits it to the valid port range of 1
    ''' to 65535.
    ''' </summary>
    Property AppCommPort() As Integer
        Get
            Return appCommPortValue
        End Get
        Set(ByVal value As Integer)
            appCommPortValue = value
        End Set
    End Property

    Private appDbAddrValue As String
    Property appDbAddr() As String
        Get
            Return appDbAddrValue
        End Get
        Set(ByVal value As String)
            appDbAddrValue = value
        End Set
    End Property

    Private appTransMitServerIPValue As String
    Property AppTransMitServerIP() As String
        Get
            Return appTransMitServerIPValue
        End Get
        Set(ByVal value As String)
            appTransMitServerIPValue = value
        End Set
    End Property
    Private appTransMitServerPortValue As Integer
    Property AppTransMitServerPort() As Integer
        Get
            Return appTransMitServerPortValue
        End Get
        Set(ByVal value As Integer)
            appTransMitServerPortValue = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other ports, this one is a String. Callers must parse it to a number before using
    ''' it as a port, and any text, including non-numeric text, is accepted.
    ''' </summary>
    Private appLocalListenPortValue As String
    Property appLocalListenPort() As String
        Get
            Return appLocalListenPortValue
        End Get
        Set(ByVal value As String)
            appLocalListenPortValue = value
        End Set
    End Property

    Private appDatabaseServerAddrValue As String
    ''' <summary>
    ''' A field separate from appDbAddr. Setting one does not change the other.
    ''' </summary>
    Property appDatabaseServerAddr() As String
        Get
            Return appDatabaseServerAddrValue
        End Get
        Set(ByVal value As String)
            appDatabaseServerAddrValue = value
        End Set
    End Property

    Private appDatabaseServerPortValue As Integer
    ''' <summary>
    ''' Starts at 0 like the other Integer ports and is returned unchanged.
    ''' </summary>
    Property appDatabaseServerPort() As Integer
        Get
            Return appDatabaseServerPortValue
        End Get
        Set(ByVal value As Integer)
            appDatabaseServerPortValue = value
        End Set
    End Property

    Private appDatabaseServerUsernameValue As String
    Property appDatabaseServerUsername() As String
        Get
            Return appDatabaseServerUsernameValue
        End Get
        Set(ByVal value As String)
            appDatabaseServerUsernameValue = value
        End Set
    End Property

    Private appDatabaseServerPassValue As String
    ''' <summary>
    ''' Stored and returned exactly as assigned, as a plain String in memory.
    ''' </summary>
    Property appDatabaseServerPass() As String
        Get
            Return appDatabaseServerPassValue
        End Get
        Set(ByVal value As String)
            appDatabaseServerPassValue = value
        End Set
    End Property


End Class
