''' <summary>
''' Holds one share permission entry: a domain, an account identifier, a
''' SharedFolder.SharePermissions level and an allow-or-deny flag. The properties are plain
''' backing-field accessors with no validation, so null or empty values pass straight through. The
''' parameterless constructor starts with empty domain and name strings and AllowOrDeny set to True,
''' leaving Permission at the enum's zero value. The four-argument constructor applies the same
''' defaults and then assigns every property, storing the AccountSID argument in UserOrGroupName.
''' </summary>
Public Class SharePermissionEntry
    'Variables
    Private _DomainName As String
    Private _UserOrGroupName As String
    Private _Permission As SharedFolder.SharePermissions
    Private _AllowOrDeny As Boolean

    'Properties
    Public Property DomainName() As String
        Get
            Return _DomainName
        End Get
        Set(ByVal value As String)
            _DomainName = value
        End Set
    End Property

    Public Property UserOrGroupName() As String
        Get
            Return _UserOrGroupName
        End Get
        Set(ByVal value As String)
            _UserOrGroupName = value
        End Set
    End Property

    Public Property Permission() As SharedFolder.SharePermissions
        Get
            Return _Permission
        End Get
        Set(ByVal value As SharedFolder.SharePermissions)
            _Permission = value
        End Set
    End Property

    Public Property AllowOrDeny() As Boolean
        Get
            Return _AllowOrDeny
        End Get
        Set(ByVal value As Boolean)
            _AllowOrDeny = value
        End Set
    End Property

    'Defualt Constructor
    Public Sub New()
        _DomainName = String.Empty
        _UserOrGroupName = String.Empty
        _AllowOrDeny = True
    End Sub

    Public Sub New(ByVal Domain As String, ByVal AccountSID As String, ByVal DesiredPermission As SharedFolder.SharePermissions, ByVal AlloworDenyPermission As Boolean)
        _DomainName = String.Empty
        _UserOrGroupName = String.Empty
        _AllowOrDeny = True

        DomainName = Domain
        UserOrGroupName = AccountSID
        Permission = DesiredPermission
        AllowOrDeny = AlloworDenyPermission
    End Sub
End Class
