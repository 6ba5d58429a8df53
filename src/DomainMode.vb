''' <summary>
''' Detects whether a domain runs Active Directory native, Active Directory mixed or NT4 mode,
''' stores the result in Domain_Mode and shows it on the main status label. A dotted name is treated
''' as Active Directory. RootDSE supplies the configuration context and DNSServer, the Partitions
''' container supplies WinNTDomainName, and the domain object's nTMixedDomain gives the mode. Any
''' exception falls back to NT4.
''' </summary>
Module DomainMode
    ''' <summary>
    ''' The values that Mode returns.
    ''' </summary>
    Public Enum eDomainMode
        ''' <summary>
        ''' The implicit values 0 and 1 line up with the nTMixedDomain values read from the domain
        ''' object.
        ''' </summary>
        DM_NATIVE
        DM_MIXED
        DM_NT4
    End Enum

    'Checks for Domain mode 
    Public Function Mode(ByRef DomainName As String) As Short
        Dim root As ActiveDs.IADs
        Dim strNamingContext As String = ""
        Dim pContainer As ActiveDs.IADsContainer
        Dim dContainer As ActiveDs.IADsContainer
        Dim objDomain As ActiveDs.IADs
        Dim strDnsRoot As String = ""
        Dim name1 As String = ""
        Dim strPartitions As String = ""

        Try
            pos1 = InStr(1, DomainName, ".", CompareMethod.Text)
            WinNTDomainName = DomainName

            ' A name without a dot skips LDAP and leaves WinNTDomainName equal to DomainName.
            If pos1 Then
                root = GetObject("LDAP://RootDSE")
                strNamingContext = root.Get("configurationNamingContext")
                DNSServer = root.Get("dnshostname")
                strPartitions = "cn=Partitions," & strNamingContext
                pContainer = GetObject("LDAP://" & strPartitions)
                For Each dContainer In pContainer
                    strDnsRoot = dContainer.Get("dnsRoot")
                    name1 = dContainer.Get("Name")
                    ' Partitions are matched against strDomain, not DomainName, and the last match
                    ' wins.
                    If (name1 <> "Enterprise Schema") And (name1 <> "Enterprise Configuration") And (UCase(strDnsRoot) = UCase(strDomain)) Then
                        WinNTDomainName = dContainer.Get("name")
                    End If
                Next
                dContainer = Nothing
                pContainer = Nothing
                objDomain = GetObject("LDAP://" & DomainName)
                Mode = CType(objDomain.Get("nTMixedDomain"), Short)
                objDomain = Nothing
            Else
                Mode = eDomainMode.DM_NT4
            End If

            ' Mode is the function's return variable, so this reads the value just assigned. Any
            ' value other than 0, 1 or 2 leaves Domain_Mode and the label unchanged.
            Select Case (Mode)
                Case eDomainMode.DM_NATIVE
                    frmMain.Instance.lbStatus.Text = "AD Mode"
                    Domain_Mode = Domain_Type.DOMAIN_2K_NATIVE
                Case eDomainMode.DM_MIXED
                    frmMain.Instance.lbStatus.Text = "AD Mode."
                    Domain_Mode = Domain_Type.DOMAIN_2K_MIXED
                Case eDomainMode.DM_NT4
                    frmMain.Instance.lbStatus.Text = "WinNT: Mode"
                    Domain_Mode = Domain_Type.DOMAIN_WinNT
            End Select
        Catch
            Mode = eDomainMode.DM_NT4
            Domain_Mode = Domain_Type.DOMAIN_WinNT
            objDomain = Nothing
            dContainer = Nothing
            pContainer = Nothing
            root = Nothing
        End Try
    End Function
End Module
