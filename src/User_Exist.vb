Imports System.DirectoryServices

Module UserExist

    ''' <summary>
    ''' Searches the domain for an entry whose Attribute (cn, SamAccountName, UserPrincipalName)
    ''' equals Name. Gives back 1 when the name is taken and 0 when it is free; a failed search
    ''' also gives 0, as UPN_SEARCH does. inc is the caller's %n% counter, which the caller raises
    ''' itself after a taken name; the search does not change it.
    ''' </summary>
    Public Function User_Exist(ByVal Name As String, ByVal Attribute As String, ByVal inc As Short) As Short
        Try
            Dim objSearcher As New DirectorySearcher(New DirectoryEntry(LDAP & strDomain))
            ' Escaped as in UPN_SEARCH, the backslash first.
            Dim safeName As String = ("" & Name).Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(vbNullChar, "\00")
            objSearcher.Filter = "(" & Attribute & "=" & safeName & ")"
            Dim objResult As SearchResult = objSearcher.FindOne
            objSearcher.Dispose()
            If objResult Is Nothing Then Return 0
            Return 1
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error searching for " & Name)
            Return 0
        End Try
    End Function

End Module
