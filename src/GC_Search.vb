' Checks whether any user in the current forest has the given user principal name, by querying the
' Global Catalog. False means either no match or that some step threw, for example when no forest
' can be reached.
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory

Module GC_Search
    Public Function UPN_SEARCH(ByRef UPN As String) As Boolean
        Try
            Dim objforest As Forest = Forest.GetCurrentForest
            Using objEntry As New DirectoryEntry("GC://" & objforest.Name), objSearcher As New DirectorySearcher(objEntry)
                ' Backslash is escaped first so that later escapes keep their single backslash:
                ' "a*b" becomes "a\2ab".
                Dim safeUPN As String = ("" & UPN).Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(vbNullChar, "\00")
                objSearcher.Filter = "(&(objectCategory=person)(objectClass=user)(userprincipalName=" + safeUPN + "))"
                'Just get 1 user and stop processing
                Dim mySearchResult As SearchResult = objSearcher.FindOne

                ' Using disposes the searcher and the catalog entry on every path.
                If mySearchResult Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End Using

        Catch
            Return False
        End Try

    End Function
End Module
