' Stands in for System.DirectoryServices' searches (DirectorySearcher and its results) on Windows:
' the filter is evaluated on the domain stand-in's store.
Imports System.Collections
Imports System.Collections.Specialized
Imports System.Linq

Namespace System.DirectoryServices

    Public Enum SearchScope
        Base = 0
        OneLevel = 1
        Subtree = 2
    End Enum

    Public Class DirectorySearcher
        Implements IDisposable

        Private ReadOnly mRoot As DirectoryEntry

        Public Sub New(ByVal searchRoot As DirectoryEntry)
            mRoot = searchRoot
        End Sub

        Public Property Filter() As String = "(objectClass=*)"
        Public Property SearchScope() As SearchScope = SearchScope.Subtree
        ''' <summary>The properties the results carry (ADsPath always); none named means all.</summary>
        Public ReadOnly Property PropertiesToLoad() As New StringCollection

        Public Function FindOne() As SearchResult
            Return FindAll().Cast(Of SearchResult)().FirstOrDefault()
        End Function

        Public Function FindAll() As SearchResultCollection
            Dim root As AdsPath = mRoot.Ads.Where
            Dim f As LdapFilter = LdapFilter.Parse(Filter)
            Dim candidates As List(Of DirEntry)
            Select Case SearchScope
                Case SearchScope.Base : candidates = New List(Of DirEntry) From {DirectoryStore.Need(root.Dn)}
                Case SearchScope.OneLevel : candidates = DirectoryStore.Children(root.Dn)
                Case Else : candidates = DirectoryStore.Subtree(root.Dn)
            End Select
            Dim results As New List(Of SearchResult)
            For Each e As DirEntry In candidates
                Dim attrs As Dictionary(Of String, List(Of Object)) = DirectoryStore.Read(e)
                If Not f.Matches(attrs) Then Continue For
                Dim path As String = root.Sibling(e.Dn).Text()
                Dim props As New Dictionary(Of String, List(Of Object))(StringComparer.OrdinalIgnoreCase)
                For Each kv As KeyValuePair(Of String, List(Of Object)) In attrs
                    If PropertiesToLoad.Count = 0 OrElse PropertiesToLoad.Cast(Of String)().Contains(kv.Key, StringComparer.OrdinalIgnoreCase) Then props(kv.Key.ToLowerInvariant()) = kv.Value
                Next
                props("adspath") = New List(Of Object) From {path}
                results.Add(New SearchResult(path, New ResultPropertyCollection(props)))
            Next
            Return New SearchResultCollection(results)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class SearchResult
        Private ReadOnly mPath As String
        Private ReadOnly mProperties As ResultPropertyCollection

        Friend Sub New(ByVal path As String, ByVal properties As ResultPropertyCollection)
            mPath = path
            mProperties = properties
        End Sub

        Public ReadOnly Property Path() As String
            Get
                Return mPath
            End Get
        End Property

        Public ReadOnly Property Properties() As ResultPropertyCollection
            Get
                Return mProperties
            End Get
        End Property

        Public Function GetDirectoryEntry() As DirectoryEntry
            Return New DirectoryEntry(mPath)
        End Function
    End Class

    Public Class SearchResultCollection
        Implements IEnumerable, IDisposable

        Private ReadOnly mResults As List(Of SearchResult)

        Friend Sub New(ByVal results As List(Of SearchResult))
            mResults = results
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mResults.GetEnumerator()
        End Function

        ''' <summary>
        ''' Does nothing in this stub; in System.DirectoryServices, disposing the collection
        ''' releases the native search handle it holds.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A result's properties by name (any case); a property not there has no values.</summary>
    Public Class ResultPropertyCollection
        Private ReadOnly mValues As Dictionary(Of String, List(Of Object))

        Friend Sub New(ByVal values As Dictionary(Of String, List(Of Object)))
            mValues = values
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As ResultPropertyValueCollection
            Get
                Dim v As List(Of Object) = Nothing
                If Not mValues.TryGetValue(name, v) Then v = New List(Of Object)
                Return New ResultPropertyValueCollection(v)
            End Get
        End Property
    End Class

    Public Class ResultPropertyValueCollection
        Private ReadOnly mValues As List(Of Object)

        Friend Sub New(ByVal values As List(Of Object))
            mValues = values
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return mValues(index)
            End Get
        End Property
    End Class

End Namespace
