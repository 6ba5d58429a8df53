' Fills the shared DOMAINNAMES list with the names of reachable domains and returns whether any
' Active Directory domain was found. It first reads the configuration naming context from rootDSE.
' If that fails, it lists the WinNT provider's children instead. Otherwise it searches the
' configuration partition for entries that carry a NetBIOS name. Names are only appended to the
' list.
Imports System.DirectoryServices
Imports UAM.Global_Variables
Imports DevComponents.DotNetBar

Module GetDomainNamesMod

    Public Function GetDomainNames() As Boolean
        Dim configName As String
        Dim i As Short
        Dim strDomainOU As String
        Dim strDomainDNSName As String
        Dim strDomainNTName As String

        configName = ""
        'find the path for the configuration naming context
        Dim rootDSE As DirectoryEntry

        ' A failure here, such as when no directory server answers, sends the function down the
        ' WinNT path and out without setting the result, so the caller gets False.
        Try
            rootDSE = New DirectoryEntry("LDAP://rootDSE")
            configName = rootDSE.Properties("configurationNamingContext").Value.ToString()
            rootDSE.Dispose()
        Catch
            rootDSE.Dispose()
            'This is a nt domain
            'Single domain

            Dim objDomain As DirectoryEntry = New DirectoryEntry("WinNT:")

            For Each tempDirectory As DirectoryEntry In objDomain.Children
                DOMAINNAMES.Add(tempDirectory.Name)
                i += 1
            Next
            objDomain.Dispose()
            Exit Function
        End Try

        Try
            'multiple domains
            Dim directoryEntry1 As DirectoryEntry = New DirectoryEntry(("LDAP://" + configName))
            Dim directorySearcher1 As DirectorySearcher = New DirectorySearcher(directoryEntry1)
            directorySearcher1.Filter = "(NETBIOSName=*)"
            directorySearcher1.PropertiesToLoad.Add("dnsroot")
            directorySearcher1.PropertiesToLoad.Add("ncname")
            directorySearcher1.PropertiesToLoad.Add("netbiosname")

            Dim searchResultCollection2 As SearchResultCollection = directorySearcher1.FindAll
            ' Each match adds two entries, its DNS root and then its NetBIOS name, so two domains
            ' grow the list by four.
            For Each searchResult1 As SearchResult In searchResultCollection2
                strDomainDNSName = searchResult1.Properties("dnsroot")(0).ToString
                strDomainNTName = searchResult1.Properties("netbiosname")(0).ToString
                strDomainOU = searchResult1.Properties("ncname")(0).ToString
                DOMAINNAMES.Add(strDomainDNSName)
                i += 1
                DOMAINNAMES.Add(strDomainNTName)
                i += 1
                GetDomainNames = True
            Next
            searchResultCollection2.Dispose()
            directorySearcher1.Dispose()
            directoryEntry1.Dispose()

        Catch ex As Exception
            ' Errors are shown only in debugging mode, and the result stays True if any domain was
            ' added before the failure.
            If Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error Getting Domain Names")
            End If
        End Try


    End Function
End Module
