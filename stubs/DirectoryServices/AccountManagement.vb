' Stands in for System.DirectoryServices.AccountManagement (Windows only): the users and groups of
' the domain stand-in's store.
Imports System.Linq
Imports System.Security.Cryptography
Imports System.Security.Principal
Imports System.Text

Namespace System.DirectoryServices.AccountManagement

    Public Enum ContextType
        Machine = 0
        Domain = 1
        ApplicationDirectory = 2
    End Enum

    Public Enum IdentityType
        SamAccountName = 0
        Name = 1
        UserPrincipalName = 2
        DistinguishedName = 3
        Sid = 4
        Guid = 5
    End Enum

    ''' <summary>A domain, reached by its name or a domain controller's; new principals go to the container.</summary>
    Public Class PrincipalContext
        Implements IDisposable

        Friend ReadOnly Server As String
        Friend ReadOnly Container As String

        Public Sub New(ByVal contextType As ContextType, ByVal name As String)
            Me.New(contextType, name, Nothing)
        End Sub

        Public Sub New(ByVal contextType As ContextType, ByVal name As String, ByVal container As String)
            ' Only ContextType.Domain is accepted here. The library also serves Machine and
            ' ApplicationDirectory contexts, which this stub rejects with NotSupportedException.
            If contextType <> ContextType.Domain Then Throw New NotSupportedException("The domain stand-in serves domain contexts only.")
            DirectoryStore.CheckServer(name)
            Server = name
            Me.Container = DirectoryStore.Need(If(container, "CN=Users," & DirectoryStore.DefaultNC())).Dn
        End Sub

        Friend Function PathOf(ByVal dn As String) As String
            Return "LDAP://" & Server & "/" & dn.Replace("/", "\/")
        End Function

        ''' <summary>
        ''' This is empty in this stub, whereas the library's context releases its connections here.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' A user or group. Property changes wait for Save; a new principal is created by Save in its
    ''' context's container.
    ''' </summary>
    Public MustInherit Class Principal
        Implements IDisposable

        Protected ReadOnly mContext As PrincipalContext
        Protected mEntry As DirectoryEntry
        Private ReadOnly mStaged As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private mName As String

        Friend Sub New(ByVal context As PrincipalContext, ByVal entry As DirectoryEntry)
            mContext = context
            mEntry = entry
        End Sub

        Protected MustOverride ReadOnly Property ObjectClasses() As String()

        Protected Function GetValue(ByVal attr As String) As Object
            If mStaged.ContainsKey(attr) Then Return mStaged(attr)
            If mEntry Is Nothing Then Return Nothing
            Return mEntry.Properties(attr).Value
        End Function

        Protected Sub SetValue(ByVal attr As String, ByVal value As Object)
            mStaged(attr) = value
        End Sub

        ''' <summary>
        ''' Writes name/value pairs at once when the principal is stored already, as Windows does for
        ''' passwords and lockouts; a new principal gets them on Save.
        ''' </summary>
        Protected Sub WriteNow(ByVal ParamArray pairs() As Object)
            For i As Integer = 0 To pairs.Length - 1 Step 2
                If mEntry Is Nothing Then SetValue(CStr(pairs(i)), pairs(i + 1)) Else mEntry.Properties(CStr(pairs(i))).Value = pairs(i + 1)
            Next
            If mEntry IsNot Nothing Then mEntry.CommitChanges()
        End Sub

        Friend ReadOnly Property Dn() As String
            Get
                If mEntry Is Nothing Then Throw New InvalidOperationException("The principal has not been saved.")
                Return mEntry.Ads.Where.Dn
            End Get
        End Property

        Public Property Name() As String
            Get
                Return If(mEntry Is Nothing, mName, CStr(GetValue("name")))
            End Get
            Set(ByVal value As String)
                mName = value
            End Set
        End Property

        Public Property SamAccountName() As String
            Get
                Return CStr(GetValue("sAMAccountName"))
            End Get
            Set(ByVal value As String)
                SetValue("sAMAccountName", value)
            End Set
        End Property

        Public Property DisplayName() As String
            Get
                Return CStr(GetValue("displayName"))
            End Get
            Set(ByVal value As String)
                SetValue("displayName", value)
            End Set
        End Property

        Public Property UserPrincipalName() As String
            Get
                Return CStr(GetValue("userPrincipalName"))
            End Get
            Set(ByVal value As String)
                SetValue("userPrincipalName", value)
            End Set
        End Property

        Public ReadOnly Property Sid() As SecurityIdentifier
            Get
                Dim bytes As Byte() = TryCast(GetValue("objectSid"), Byte())
                Return If(bytes Is Nothing, Nothing, New SecurityIdentifier(bytes, 0))
            End Get
        End Property

        Public Function GetUnderlyingObject() As Object
            If mEntry Is Nothing Then Throw New InvalidOperationException("The principal has not been saved.")
            Return mEntry
        End Function

        Protected Overridable Sub BeforeSave()
        End Sub

        Public Sub Save()
            BeforeSave()
            If mEntry Is Nothing Then
                Dim cn As String = If(mName, SamAccountName)
                If cn Is Nothing Then Throw New InvalidOperationException("A new principal needs a Name or SamAccountName to be saved.")
                Dim dn As String = "CN=" & DirectoryStore.EscapeRdnValue(cn) & "," & mContext.Container
                Dim attrs As New Dictionary(Of String, List(Of Object))(StringComparer.OrdinalIgnoreCase)
                attrs("objectClass") = ObjectClasses.Cast(Of Object)().ToList()
                attrs("cn") = New List(Of Object) From {cn}
                For Each kv As KeyValuePair(Of String, Object) In mStaged
                    If kv.Value IsNot Nothing Then attrs(kv.Key) = New List(Of Object) From {kv.Value}
                Next
                DirectoryStore.Add(dn, attrs)
                mEntry = New DirectoryEntry(mContext.PathOf(dn))
            ElseIf mStaged.Count > 0 Then
                For Each kv As KeyValuePair(Of String, Object) In mStaged
                    mEntry.Properties(kv.Key).Value = kv.Value
                Next
                mEntry.CommitChanges()
            End If
            mStaged.Clear()
        End Sub

        ''' <summary>The first entry of the class in the domain that the identity names.</summary>
        Friend Shared Function FindDn(ByVal context As PrincipalContext, ByVal objectClass As String, ByVal type As IdentityType?, ByVal value As String) As String
            ' With no identity type, every kind of identity is tried at once and the first match
            ' in subtree order wins. The library's FindByIdentity throws MultipleMatchesException
            ' when more than one principal matches.
            For Each e As DirEntry In DirectoryStore.Subtree(DirectoryStore.DefaultNC())
                If Not e.IsA(objectClass) OrElse e.IsA("computer") Then Continue For
                Dim sid As Byte() = If(e.Attrs.ContainsKey("objectSid"), TryCast(e.Attrs("objectSid")(0), Byte()), Nothing)
                Dim guid As Byte() = If(e.Attrs.ContainsKey("objectGUID"), TryCast(e.Attrs("objectGUID")(0), Byte()), Nothing)
                Dim found As Boolean =
                    ((type Is Nothing OrElse type = IdentityType.DistinguishedName) AndAlso DirectoryStore.SameDn(e.Dn, value)) OrElse
                    ((type Is Nothing OrElse type = IdentityType.SamAccountName) AndAlso Same(e.First("sAMAccountName"), value.Substring(value.IndexOf("\"c) + 1))) OrElse
                    ((type Is Nothing OrElse type = IdentityType.Name) AndAlso Same(DirectoryStore.RdnValue(e.Dn), value)) OrElse
                    ((type Is Nothing OrElse type = IdentityType.UserPrincipalName) AndAlso Same(e.First("userPrincipalName"), value)) OrElse
                    ((type Is Nothing OrElse type = IdentityType.Sid) AndAlso sid IsNot Nothing AndAlso Same(New SecurityIdentifier(sid, 0).Value, value)) OrElse
                    ((type Is Nothing OrElse type = IdentityType.Guid) AndAlso guid IsNot Nothing AndAlso Same(New Guid(guid).ToString(), value.Trim("{"c, "}"c)))
                If found Then Return e.Dn
            Next
            Return Nothing
        End Function

        Private Shared Function Same(ByVal a As String, ByVal b As String) As Boolean
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class UserPrincipal
        Inherits Principal

        Private Const ACCOUNTDISABLE As Integer = &H2
        Private Const PASSWD_CANT_CHANGE As Integer = &H40
        Private Const DONT_EXPIRE_PASSWORD As Integer = &H10000

        ''' <summary>A new user, created disabled unless Enabled is set.</summary>
        Public Sub New(ByVal context As PrincipalContext)
            MyBase.New(context, Nothing)
            SetValue("userAccountControl", 512 Or ACCOUNTDISABLE)
        End Sub

        Private Sub New(ByVal context As PrincipalContext, ByVal entry As DirectoryEntry)
            MyBase.New(context, entry)
        End Sub

        Public Shared Function FindByIdentity(ByVal context As PrincipalContext, ByVal identityType As IdentityType, ByVal identityValue As String) As UserPrincipal
            Dim dn As String = FindDn(context, "user", identityType, identityValue)
            Return If(dn Is Nothing, Nothing, New UserPrincipal(context, New DirectoryEntry(context.PathOf(dn))))
        End Function

        Protected Overrides ReadOnly Property ObjectClasses() As String()
            Get
                Return New String() {"top", "person", "organizationalPerson", "user"}
            End Get
        End Property

        Private Function Flag(ByVal bit As Integer) As Boolean
            Return (CInt(If(GetValue("userAccountControl"), 512)) And bit) <> 0
        End Function

        Private Sub SetFlag(ByVal bit As Integer, ByVal value As Boolean)
            Dim uac As Integer = CInt(If(GetValue("userAccountControl"), 512))
            SetValue("userAccountControl", If(value, uac Or bit, uac And Not bit))
        End Sub

        Public Property Enabled() As Boolean?
            Get
                ' This never returns Nothing, even for a new principal whose Enabled was never
                ' set, while the library returns null until the principal is saved or the value is
                ' set.
                Return Not Flag(ACCOUNTDISABLE)
            End Get
            Set(ByVal value As Boolean?)
                SetFlag(ACCOUNTDISABLE, Not value.Value)
            End Set
        End Property

        Public Property PasswordNeverExpires() As Boolean
            Get
                Return Flag(DONT_EXPIRE_PASSWORD)
            End Get
            Set(ByVal value As Boolean)
                SetFlag(DONT_EXPIRE_PASSWORD, value)
            End Set
        End Property

        ''' <summary>Kept here as userAccountControl's PASSWD_CANT_CHANGE flag (Windows keeps it in the security descriptor).</summary>
        Public Property UserCannotChangePassword() As Boolean
            Get
                Return Flag(PASSWD_CANT_CHANGE)
            End Get
            Set(ByVal value As Boolean)
                SetFlag(PASSWD_CANT_CHANGE, value)
            End Set
        End Property

        ''' <summary>
        ''' Stores "{SHA256}" and the base64 SHA-256 of the password's UTF-8 bytes in unicodePwd, and
        ''' the time in pwdLastSet.
        ''' </summary>
        Public Sub SetPassword(ByVal newPassword As String)
            Dim hash As Byte()
            Using sha As SHA256 = SHA256.Create()
                hash = sha.ComputeHash(Encoding.UTF8.GetBytes(newPassword))
            End Using
            WriteNow("unicodePwd", "{SHA256}" & Convert.ToBase64String(hash), "pwdLastSet", DateTime.UtcNow.ToFileTimeUtc())
        End Sub

        ''' <summary>pwdLastSet 0: the password must be changed at the next logon.</summary>
        Public Sub ExpirePasswordNow()
            WriteNow("pwdLastSet", 0L)
        End Sub

        Public Sub UnlockAccount()
            WriteNow("lockoutTime", 0L)
        End Sub

        Public Property GivenName() As String
            Get
                Return CStr(GetValue("givenName"))
            End Get
            Set(ByVal value As String)
                SetValue("givenName", value)
            End Set
        End Property

        Public Property MiddleName() As String
            Get
                Return CStr(GetValue("middleName"))
            End Get
            Set(ByVal value As String)
                SetValue("middleName", value)
            End Set
        End Property

        Public Property Surname() As String
            Get
                Return CStr(GetValue("sn"))
            End Get
            Set(ByVal value As String)
                SetValue("sn", value)
            End Set
        End Property

        Public Property HomeDirectory() As String
            Get
                Return CStr(GetValue("homeDirectory"))
            End Get
            Set(ByVal value As String)
                SetValue("homeDirectory", value)
            End Set
        End Property

        Public Property HomeDrive() As String
            Get
                Return CStr(GetValue("homeDrive"))
            End Get
            Set(ByVal value As String)
                SetValue("homeDrive", value)
            End Set
        End Property

        Public Property ScriptPath() As String
            Get
                Return CStr(GetValue("scriptPath"))
            End Get
            Set(ByVal value As String)
                SetValue("scriptPath", value)
            End Set
        End Property

        Public Property PermittedLogonTimes() As Byte()
            Get
                Return TryCast(GetValue("logonHours"), Byte())
            End Get
            Set(ByVal value As Byte())
                SetValue("logonHours", value)
            End Set
        End Property
    End Class

    Public Class GroupPrincipal
        Inherits Principal

        Private ReadOnly mMembers As New PrincipalCollection

        Private Sub New(ByVal context As PrincipalContext, ByVal entry As DirectoryEntry)
            MyBase.New(context, entry)
        End Sub

        Public Shared Function FindByIdentity(ByVal context As PrincipalContext, ByVal identityValue As String) As GroupPrincipal
            Dim dn As String = FindDn(context, "group", Nothing, identityValue)
            Return If(dn Is Nothing, Nothing, New GroupPrincipal(context, New DirectoryEntry(context.PathOf(dn))))
        End Function

        Protected Overrides ReadOnly Property ObjectClasses() As String()
            Get
                Return New String() {"top", "group"}
            End Get
        End Property

        ''' <summary>Members added here join the group on Save.</summary>
        Public ReadOnly Property Members() As PrincipalCollection
            Get
                ' This collection only records additions for Save. Unlike the library's, it does
                ' not list the group's current members and offers no removal.
                Return mMembers
            End Get
        End Property

        Protected Overrides Sub BeforeSave()
            If mMembers.Added.Count = 0 Then Return
            Dim current As New List(Of Object)
            Dim v As Object = GetValue("member")
            If TypeOf v Is Array Then current.AddRange(DirectCast(v, Array).Cast(Of Object)()) Else If v IsNot Nothing Then current.Add(v)
            For Each p As Principal In mMembers.Added
                If Not current.Any(Function(m) DirectoryStore.SameDn(CStr(m), p.Dn)) Then current.Add(p.Dn)
            Next
            SetValue("member", current.ToArray())
            mMembers.Added.Clear()
        End Sub
    End Class

    Public Class PrincipalCollection
        Friend ReadOnly Added As New List(Of Principal)

        Public Sub Add(ByVal principal As Principal)
            Added.Add(principal)
        End Sub
    End Class

End Namespace
