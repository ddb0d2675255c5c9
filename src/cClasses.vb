''' <summary>
''' Holds two small value records, each pairing an integer ID with a name; both are set once by the
''' constructor and afterwards only read through read-only properties. ToString returns the name, so
''' formatting either object as text shows that name instead of the type name.
''' </summary>
Friend Class Fond
    Private _FondName As String
    Private _FondID As Integer
    Sub New(ID As Integer, Name As String)
        _FondName = Name
        _FondID = ID
    End Sub
    Public Overrides Function ToString() As String
        Return _FondName
    End Function

    Public ReadOnly Property FondName As String
        Get
            Return _FondName
        End Get
    End Property

    Public ReadOnly Property FondID As Integer
        Get
            Return _FondID
        End Get
    End Property


End Class
Friend Class Role
    Private _RoleName As String
    Private _RoleID As Integer
    ''' <summary>
    ''' Takes the ID before the name, the reverse of the field order.
    ''' </summary>
    Sub New(ID As Integer, Name As String)
        _RoleName = Name
        _RoleID = ID
    End Sub
    Public Overrides Function ToString() As String
        Return _RoleName
    End Function

    Public ReadOnly Property RoleName As String
        Get
            Return _RoleName
        End Get
    End Property

    Public ReadOnly Property RoleID As Integer
        Get
            Return _RoleID
        End Get
    End Property


End Class
