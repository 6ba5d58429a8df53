' Stands in for System.DirectoryServices.ActiveDirectory (Windows only): the forest, its domains and
' their domain controllers, as the domain stand-in's store describes them.
Imports System.Linq

Namespace System.DirectoryServices.ActiveDirectory

    Public Enum DirectoryContextType
        Domain = 0
        Forest = 1
        DirectoryServer = 2
        ConfigurationSet = 3
        ApplicationPartition = 4
    End Enum

    Public Class DirectoryContext
        Friend ReadOnly Name As String

        Public Sub New(ByVal contextType As DirectoryContextType, ByVal name As String)
            ' The context type is ignored in this stub, so every name is treated as a domain name,
            ' while the library's DirectoryContext keeps it in ContextType.
            Me.Name = name
        End Sub
    End Class

    Public Class Forest
        Private ReadOnly mName As String

        Private Sub New(ByVal name As String)
            mName = name
        End Sub

        ''' <summary>The forest of this machine's domain, named after its root domain.</summary>
        Public Shared Function GetCurrentForest() As Forest
            Dim root As DirEntry = DirectoryStore.RootDse()
            Dim partitions As String = "CN=Partitions," & root.First("configurationNamingContext")
            Dim crossRef As DirEntry = DirectoryStore.Children(partitions).First(Function(e) DirectoryStore.SameDn(e.First("nCName"), root.First("rootDomainNamingContext")))
            Return New Forest(crossRef.First("dnsRoot"))
        End Function

        Public ReadOnly Property Name() As String
            Get
                Return mName
            End Get
        End Property
    End Class

    Public Class Domain
        Private ReadOnly mNamingContext As String

        Private Sub New(ByVal namingContext As String)
            mNamingContext = namingContext
        End Sub

        Public Shared Function GetDomain(ByVal context As DirectoryContext) As Domain
            Dim crossRef As DirEntry = DirectoryStore.DomainCrossRef(context.Name)
            If crossRef Is Nothing Then Throw DirectoryStore.AdsError(DirectoryStore.E_NO_SUCH_OBJECT, "The specified domain does not exist or cannot be contacted.")
            Return New Domain(crossRef.First("nCName"))
        End Function

        ''' <summary>The computers of the domain that are servers of it (userAccountControl SERVER_TRUST_ACCOUNT).</summary>
        Public ReadOnly Property DomainControllers() As DomainController()
            Get
                Return DirectoryStore.Subtree(mNamingContext) _
                    .Where(Function(e) e.IsA("computer") AndAlso (Integer.Parse(If(e.First("userAccountControl"), "0")) And &H2000) <> 0) _
                    .Select(Function(e) New DomainController(e.First("dNSHostName"))).ToArray()
            End Get
        End Property
    End Class

    Public Class DomainController
        Private ReadOnly mName As String

        Friend Sub New(ByVal name As String)
            mName = name
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return mName
            End Get
        End Property
    End Class

End Namespace
