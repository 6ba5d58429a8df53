' Stands in for ADSI (Active Directory Service Interfaces, activeds.dll): the interfaces IADs,
' IADsContainer and IADsClass, and the objects of its LDAP:, GC: and WinNT: providers, over the
' domain stand-in's store.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Linq
Imports ActiveDs

Namespace ActiveDs
    Public Interface IADs
        Function [Get](ByVal bstrName As String) As Object
        ReadOnly Property Parent() As String
    End Interface

    Public Interface IADsContainer
        Inherits IADs, IEnumerable
        Function GetObject(ByVal ClassName As String, ByVal RelativeName As String) As Object
    End Interface

    Public Interface IADsClass
        Inherits IADs
        ReadOnly Property OptionalProperties() As Object
    End Interface
End Namespace

Friend Enum AdsKind
    Entry
    RootDse
    Schema
    SchemaClass
    WinNTRoot
    WinNTDomain
    WinNTAccount
End Enum

''' <summary>
''' An ADsPath taken apart: LDAP://[server/]DN, LDAP://RootDSE, LDAP://Schema[/class],
''' GC://forest[/DN], WinNT:, WinNT://domain[/account].
''' </summary>
Friend Class AdsPath
    Friend Kind As AdsKind
    Friend Provider As String
    Friend Server As String = ""
    Friend Dn As String = ""

    Friend Function Prefix() As String
        Return Provider & "://" & If(Server = "", "", Server & "/")
    End Function

    Friend Function Text() As String
        Select Case Kind
            Case AdsKind.RootDse : Return Prefix() & "RootDSE"
            Case AdsKind.Schema : Return Prefix() & "Schema"
            Case AdsKind.SchemaClass : Return Prefix() & "Schema/" & DirectoryStore.Need(Dn).First("lDAPDisplayName")
            Case AdsKind.WinNTRoot : Return "WinNT:"
            Case AdsKind.WinNTDomain : Return "WinNT://" & Server
            Case AdsKind.WinNTAccount : Return "WinNT://" & Server & "/" & DirectoryStore.Need(Dn).First("sAMAccountName")
            Case Else : Return Prefix() & Dn.Replace("/", "\/")
        End Select
    End Function

    ''' <summary>Another entry reached through the same provider and server.</summary>
    Friend Function Sibling(ByVal dn As String) As AdsPath
        Dim kind As AdsKind = If(Provider = "WinNT", AdsKind.WinNTAccount, AdsKind.Entry)
        Return New AdsPath With {.Kind = kind, .Provider = Provider, .Server = Server, .Dn = dn}
    End Function

    Friend Shared Function Parse(ByVal text As String) As AdsPath
        Dim p As New AdsPath
        Dim colon As Integer = text.IndexOf(":"c)
        Dim rest As String = If(colon < 0, "", text.Substring(colon + 1))
        p.Provider = If(colon < 0, "", text.Substring(0, colon).ToUpperInvariant())
        If p.Provider = "WINNT" Then
            p.Provider = "WinNT"
            If rest = "" Then
                DirectoryStore.RootDse()
                p.Kind = AdsKind.WinNTRoot
                Return p
            End If
        ElseIf p.Provider <> "LDAP" AndAlso p.Provider <> "GC" Then
            rest = ""
        End If
        If Not rest.StartsWith("//") Then Throw DirectoryStore.AdsError(DirectoryStore.E_ADS_BAD_PATHNAME, "An invalid directory pathname was passed.")
        Dim body As String = rest.Substring(2)

        If p.Provider = "WinNT" Then
            Dim parts() As String = body.TrimEnd("/"c).Split("/"c)
            Dim crossRef As DirEntry = DirectoryStore.DomainCrossRef(parts(0))
            If crossRef Is Nothing Then Throw DirectoryStore.AdsError(DirectoryStore.E_SERVER_DOWN, "The network path was not found.")
            p.Server = crossRef.First("nETBIOSName")
            p.Dn = crossRef.First("nCName")
            p.Kind = AdsKind.WinNTDomain
            If parts.Length = 1 Then Return p
            Dim account As String = parts(1).Split(","c)(0)
            Dim found As DirEntry = If(parts.Length = 2, DirectoryStore.Subtree(p.Dn).FirstOrDefault(Function(e) String.Equals(e.First("sAMAccountName"), account, StringComparison.OrdinalIgnoreCase)), Nothing)
            If found Is Nothing Then Throw DirectoryStore.AdsError(DirectoryStore.E_NO_SUCH_OBJECT, "There is no such object on the server.")
            p.Kind = AdsKind.WinNTAccount
            p.Dn = found.Dn
            Return p
        End If

        Dim slash As Integer = body.IndexOf("/"c)
        Dim first As String = If(slash < 0, body, body.Substring(0, slash))
        If Not (first.Contains("=") OrElse first.Equals("RootDSE", StringComparison.OrdinalIgnoreCase) OrElse first.Equals("Schema", StringComparison.OrdinalIgnoreCase)) Then
            DirectoryStore.CheckServer(first)
            p.Server = first
            body = If(slash < 0, "", body.Substring(slash + 1))
        End If
        Dim root As DirEntry = DirectoryStore.RootDse()
        Dim schema As String = root.First("schemaNamingContext")
        p.Kind = AdsKind.Entry
        If body = "" Then
            ' A server alone names its domain; the global catalog answers for the forest.
            p.Dn = root.First(If(p.Provider = "GC", "rootDomainNamingContext", "defaultNamingContext"))
        ElseIf body.Equals("RootDSE", StringComparison.OrdinalIgnoreCase) Then
            p.Kind = AdsKind.RootDse
        ElseIf body.Equals("Schema", StringComparison.OrdinalIgnoreCase) Then
            p.Kind = AdsKind.Schema
            p.Dn = schema
        ElseIf body.StartsWith("Schema/", StringComparison.OrdinalIgnoreCase) Then
            Dim name As String = body.Substring(7)
            Dim cls As DirEntry = DirectoryStore.Children(schema).FirstOrDefault(Function(e) e.IsA("classSchema") AndAlso String.Equals(e.First("lDAPDisplayName"), name, StringComparison.OrdinalIgnoreCase))
            If cls Is Nothing Then Throw DirectoryStore.AdsError(DirectoryStore.E_NO_SUCH_OBJECT, "There is no such object on the server.")
            p.Kind = AdsKind.SchemaClass
            p.Dn = cls.Dn
        Else
            p.Dn = DirectoryStore.Need(body.Replace("\/", "/")).Dn
        End If
        Return p
    End Function
End Class

''' <summary>
''' An ADSI object: a property cache filled from the store at first use and written back by
''' SetInfo (which DirectoryEntry.CommitChanges calls), with its container's children.
''' </summary>
Friend Class AdsObject
    Implements IADsContainer

    Friend ReadOnly Where As AdsPath
    Private mCache As Dictionary(Of String, List(Of Object))
    Private ReadOnly mChanged As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    Protected Sub New(ByVal where As AdsPath)
        Me.Where = where
    End Sub

    Friend Shared Function Bind(ByVal path As String) As AdsObject
        Return Create(AdsPath.Parse(path))
    End Function

    ''' <summary>The object of the class the entry calls for: a user, a group, a schema class or another.</summary>
    Friend Shared Function Create(ByVal where As AdsPath) As AdsObject
        If where.Kind = AdsKind.SchemaClass Then Return New AdsClass(where)
        If where.Kind = AdsKind.Entry OrElse where.Kind = AdsKind.WinNTAccount Then
            Dim e As DirEntry = DirectoryStore.Need(where.Dn)
            If e.IsA("group") Then Return New AdsGroup(where)
            If e.IsA("user") Then Return New AdsUser(where)
        End If
        Return New AdsObject(where)
    End Function

    Friend Function Cache() As Dictionary(Of String, List(Of Object))
        If mCache Is Nothing Then
            If Where.Kind = AdsKind.WinNTRoot Then
                mCache = New Dictionary(Of String, List(Of Object))(StringComparer.OrdinalIgnoreCase)
            Else
                mCache = DirectoryStore.Read(DirectoryStore.Need(Where.Dn))
            End If
            ' The WinNT provider names accounts and domains by their NetBIOS names.
            If Where.Kind = AdsKind.WinNTDomain OrElse Where.Kind = AdsKind.WinNTAccount Then mCache("Name") = New List(Of Object) From {Name}
        End If
        Return mCache
    End Function

    ''' <summary>The cached values of one property; changing them needs Changed before SetInfo.</summary>
    Friend Function Values(ByVal name As String) As List(Of Object)
        Dim v As List(Of Object) = Nothing
        If Not Cache().TryGetValue(name, v) Then
            v = New List(Of Object)
            mCache(name) = v
        End If
        Return v
    End Function

    Friend Sub Changed(ByVal name As String)
        mChanged.Add(name)
    End Sub

    Friend Sub SetInfo()
        If mChanged.Count = 0 Then Return
        DirectoryStore.Modify(Where.Dn, mChanged.ToDictionary(Function(n) n, Function(n) Values(n), StringComparer.OrdinalIgnoreCase))
        mChanged.Clear()
        mCache = Nothing
    End Sub

    ''' <summary>After a move the object answers from its new place.</summary>
    Friend Sub Moved(ByVal newDn As String)
        Where.Dn = newDn
        mCache = Nothing
    End Sub

    Friend ReadOnly Property Name() As String
        Get
            Select Case Where.Kind
                Case AdsKind.RootDse : Return ""
                Case AdsKind.WinNTRoot : Return "WinNT:"
                Case AdsKind.WinNTDomain : Return Where.Server
                Case AdsKind.WinNTAccount : Return DirectoryStore.Need(Where.Dn).First("sAMAccountName")
                Case Else : Return DirectoryStore.Rdn(DirectoryStore.Need(Where.Dn).Dn)
            End Select
        End Get
    End Property

    Friend ReadOnly Property ClassName() As String
        Get
            Select Case Where.Kind
                Case AdsKind.WinNTRoot : Return "Namespace"
                Case AdsKind.WinNTDomain : Return "Domain"
                Case AdsKind.WinNTAccount
                    Dim e As DirEntry = DirectoryStore.Need(Where.Dn)
                    Return If(e.IsA("computer"), "Computer", If(e.IsA("group"), "Group", "User"))
                Case Else
                    Dim classes As List(Of Object) = Values("objectClass")
                    Return If(classes.Count = 0, "", CStr(classes(classes.Count - 1)))
            End Select
        End Get
    End Property

    Friend Function Children() As List(Of AdsObject)
        Select Case Where.Kind
            Case AdsKind.WinNTRoot
                Dim partitions As String = "CN=Partitions," & DirectoryStore.RootDse().First("configurationNamingContext")
                Return DirectoryStore.Children(partitions).Where(Function(e) e.First("nETBIOSName") IsNot Nothing) _
                    .Select(Function(e) Create(AdsPath.Parse("WinNT://" & e.First("nETBIOSName")))).ToList()
            Case AdsKind.WinNTDomain
                Return DirectoryStore.Subtree(Where.Dn).Where(Function(e) e.IsA("user") OrElse e.IsA("group")) _
                    .Select(Function(e) Create(Where.Sibling(e.Dn))).ToList()
            Case AdsKind.Entry, AdsKind.Schema
                Return DirectoryStore.Children(Where.Dn).Select(Function(e) Create(Where.Sibling(e.Dn))).ToList()
            Case Else
                Return New List(Of AdsObject)
        End Select
    End Function

    Public Function [Get](ByVal bstrName As String) As Object Implements IADs.Get
        Dim v As List(Of Object) = Values(bstrName)
        If v.Count = 0 Then Throw DirectoryStore.AdsError(DirectoryStore.E_ADS_PROPERTY_NOT_FOUND, "The directory property cannot be found in the cache.")
        Return If(v.Count = 1, v(0), v.ToArray())
    End Function

    Public ReadOnly Property Parent() As String Implements IADs.Parent
        Get
            Select Case Where.Kind
                Case AdsKind.WinNTRoot : Return ""
                Case AdsKind.WinNTDomain : Return "WinNT:"
                Case AdsKind.WinNTAccount : Return "WinNT://" & Where.Server
                Case AdsKind.SchemaClass : Return Where.Prefix() & "Schema"
                Case AdsKind.Entry : Return Where.Prefix() & DirectoryStore.ParentDn(Where.Dn).Replace("/", "\/")
                Case Else : Return Where.Prefix().TrimEnd("/"c)
            End Select
        End Get
    End Property

    ''' <summary>
    ''' A child by its relative name ("CN=x"); in the schema container, a class or property by its
    ''' LDAP display name.
    ''' </summary>
    Public Function GetObject(ByVal ClassName As String, ByVal RelativeName As String) As Object Implements IADsContainer.GetObject
        Dim child As DirEntry
        If Where.Kind = AdsKind.Schema Then
            child = DirectoryStore.Children(Where.Dn).FirstOrDefault(Function(e) String.Equals(e.First("lDAPDisplayName"), RelativeName, StringComparison.OrdinalIgnoreCase))
            ' Only a classSchema entry gets the IADsClass object; an attribute found by its
            ' display name comes back as a plain object, where ADSI's schema container gives an
            ' IADsProperty.
            If child IsNot Nothing AndAlso child.IsA("classSchema") Then Return Create(New AdsPath With {.Kind = AdsKind.SchemaClass, .Provider = Where.Provider, .Server = Where.Server, .Dn = child.Dn})
        Else
            child = DirectoryStore.Find(RelativeName & "," & Where.Dn)
        End If
        If child Is Nothing Then Throw DirectoryStore.AdsError(DirectoryStore.E_NO_SUCH_OBJECT, "There is no such object on the server.")
        Return Create(Where.Sibling(child.Dn))
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Children().GetEnumerator()
    End Function
End Class

''' <summary>The user object (IADsUser) of the LDAP provider.</summary>
Friend Class AdsUser
    Inherits AdsObject

    Friend Sub New(ByVal where As AdsPath)
        MyBase.New(where)
    End Sub

    ' ADSI's names are not case-sensitive; the program sets these two through reflection under
    ' these lower-case names, so they are declared so.

    ''' <summary>Bit 2 of userAccountControl.</summary>
    Public Property accountdisabled() As Boolean
        Get
            Dim v As List(Of Object) = Values("userAccountControl")
            Return v.Count > 0 AndAlso (CInt(v(0)) And 2) <> 0
        End Get
        Set(ByVal value As Boolean)
            Dim v As List(Of Object) = Values("userAccountControl")
            Dim uac As Integer = If(v.Count > 0, CInt(v(0)), 512)
            v.Clear()
            v.Add(If(value, uac Or 2, uac And Not 2))
            Changed("userAccountControl")
        End Set
    End Property

    ''' <summary>A lockoutTime other than 0; only False can be set, which clears it.</summary>
    Public Property isaccountlocked() As Boolean
        Get
            Dim v As List(Of Object) = Values("lockoutTime")
            Return v.Count > 0 AndAlso CLng(v(0)) <> 0
        End Get
        Set(ByVal value As Boolean)
            If value Then Throw DirectoryStore.AdsError(&H80005008, "One or more input parameters are invalid.")
            Dim v As List(Of Object) = Values("lockoutTime")
            v.Clear()
            v.Add(0L)
            Changed("lockoutTime")
        End Set
    End Property

    ''' <summary>lastLogon; a user who never logged on has none, and reading it fails as in ADSI.</summary>
    Public ReadOnly Property LastLogin() As Date
        Get
            Dim v As List(Of Object) = Values("lastLogon")
            If v.Count = 0 OrElse CLng(v(0)) = 0 Then Throw DirectoryStore.AdsError(DirectoryStore.E_ADS_PROPERTY_NOT_FOUND, "The directory property cannot be found in the cache.")
            Return Date.FromFileTime(CLng(v(0)))
        End Get
    End Property
End Class

''' <summary>The group object (IADsGroup) of the LDAP provider.</summary>
Friend Class AdsGroup
    Inherits AdsObject

    Friend Sub New(ByVal where As AdsPath)
        MyBase.New(where)
    End Sub

    ''' <summary>The direct members, as ADSI objects.</summary>
    Public Function Members() As Object
        Return Values("member").Select(Function(m) Create(Where.Sibling(CStr(m)))).ToList()
    End Function
End Class

''' <summary>A class of the schema (IADsClass), as LDAP://Schema/User gives it.</summary>
Friend Class AdsClass
    Inherits AdsObject
    Implements IADsClass

    Friend Sub New(ByVal where As AdsPath)
        MyBase.New(where)
    End Sub

    Public ReadOnly Property OptionalProperties() As Object Implements IADsClass.OptionalProperties
        Get
            ' Only the class entry's own mayContain values are given here; ADSI's LDAP provider
            ' also counts systemMayContain and what the class inherits from its superclasses and
            ' auxiliary classes.
            Return Values("mayContain").ToArray()
        End Get
    End Property
End Class
