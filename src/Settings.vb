''' <summary>
''' The settings under the names the classes read (Settings.x and the bare names). They are the
''' values of My.Settings that AdminTool_Load fills from Conf\Conf.txt: one store.
''' </summary>
Public Module Settings
    Public ReadOnly Property adminLogon() As String
        Get
            Return My.Settings.adminLogon
        End Get
    End Property

    Public ReadOnly Property adminPassword() As String
        Get
            Return My.Settings.adminPassword
        End Get
    End Property

    Public ReadOnly Property ldapServerName() As String
        Get
            Return My.Settings.ldapServerName
        End Get
    End Property

    Public ReadOnly Property userDNSDomain() As String
        Get
            Return My.Settings.userDNSDomain
        End Get
    End Property

    Public ReadOnly Property ADRoot() As String
        Get
            Return My.Settings.ADRoot
        End Get
    End Property
End Module
