' Stands in for the domain controller of a Windows domain (Active Directory): its entries live in one
' LDIF text file, read at first use and written back on every change.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' One entry of the store: its DN and its attributes as kept in the file (String or Byte()).
''' </summary>
Friend Class DirEntry
    Friend Dn As String
    Friend ReadOnly Attrs As New Dictionary(Of String, List(Of Object))(StringComparer.OrdinalIgnoreCase)

    Friend Function First(ByVal attr As String) As String
        Dim v As List(Of Object) = Nothing
        If Attrs.TryGetValue(attr, v) AndAlso v.Count > 0 AndAlso TypeOf v(0) Is String Then Return CStr(v(0))
        Return Nothing
    End Function

    Friend Function IsA(ByVal objectClass As String) As Boolean
        Dim v As List(Of Object) = Nothing
        If Not Attrs.TryGetValue("objectClass", v) Then Return False
        For Each c As Object In v
            If String.Equals(CStr(c), objectClass, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function
End Class

Friend Module DirectoryStore
    Friend Const HEADER As String = "# Stand-in for the Windows domain uam.test (UAM): its directory entries, kept by the System.DirectoryServices stand-in."

    ' ADSI and LDAP error codes the callers may test for.
    Friend Const E_ADS_BAD_PATHNAME As Integer = &H80005000
    Friend Const E_ADS_PROPERTY_NOT_FOUND As Integer = &H8000500D
    Friend Const E_NO_SUCH_OBJECT As Integer = &H80072030
    Friend Const E_SERVER_DOWN As Integer = &H8007203A
    Friend Const E_ALREADY_EXISTS As Integer = &H80071392
    Friend Const E_NOT_LEAF As Integer = &H80072015
    Friend Const E_BAD_SYNTAX As Integer = &H8007200B
    Friend Const E_ACCOUNT_EXISTS As Integer = &H800708B0

    ' Attribute syntaxes that are not plain strings (what the schema would tell a real server).
    Private ReadOnly IntAttrs As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "userAccountControl", "groupType", "primaryGroupID", "nTMixedDomain", "msDS-Behavior-Version",
        "systemFlags", "badPwdCount"}
    Private ReadOnly LongAttrs As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "lastLogon", "pwdLastSet", "lockoutTime"}
    Private ReadOnly BinaryAttrs As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "objectGUID", "objectSid", "logonHours"}
    ''' <summary>Attributes the server works out itself; they are never stored.</summary>
    Friend ReadOnly Computed As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "distinguishedName", "name", "memberOf", "ADsPath"}

    Private mPath As String
    Private mText As String
    Private mEntries As List(Of DirEntry)

    Friend Function AdsError(ByVal hr As Integer, ByVal message As String) As COMException
        Return New COMException(message, hr)
    End Function

    ''' <summary>
    ''' The store file: UAM_DOMAIN_STORE, else domain.ldif beside this assembly (where it was
    ''' loaded from, also when a test runner runs a shadow copy).
    ''' </summary>
    Friend Function StorePath() As String
        Dim p As String = Environment.GetEnvironmentVariable("UAM_DOMAIN_STORE")
        If String.IsNullOrEmpty(p) Then p = Path.Combine(Path.GetDirectoryName(New Uri(GetType(DirEntry).Assembly.CodeBase).LocalPath), "domain.ldif")
        Return p
    End Function

    ''' <summary>
    ''' The entries, read again whenever the file is another one or was changed by someone else.
    ''' </summary>
    Friend Function Entries() As List(Of DirEntry)
        Dim p As String = StorePath()
        If Not File.Exists(p) Then Throw AdsError(E_SERVER_DOWN, "The server is not operational.")
        Dim text As String = File.ReadAllText(p)
        If p <> mPath OrElse text <> mText Then
            mEntries = Parse(text)
            mPath = p
            mText = text
        End If
        Return mEntries
    End Function

    Friend Sub Save()
        Dim sb As New StringBuilder()
        sb.Append(HEADER).Append(vbLf)
        For Each e As DirEntry In mEntries
            sb.Append(vbLf)
            WriteLine(sb, "dn", e.Dn)
            For Each kv As KeyValuePair(Of String, List(Of Object)) In e.Attrs
                For Each v As Object In kv.Value
                    WriteLine(sb, kv.Key, v)
                Next
            Next
        Next
        mText = sb.ToString()
        File.WriteAllText(mPath, mText)
    End Sub

    Private Sub WriteLine(ByVal sb As StringBuilder, ByVal attr As String, ByVal value As Object)
        Dim bytes As Byte() = TryCast(value, Byte())
        Dim s As String = If(bytes Is Nothing, CStr(value), Nothing)
        ' LDIF (RFC 2849) asks for base64 when a value is binary or not safe as plain text.
        If bytes Is Nothing AndAlso (s.Length > 0 AndAlso (s(0) = " "c OrElse s(0) = ":"c OrElse s(0) = "<"c OrElse s.EndsWith(" ") _
            OrElse s.IndexOfAny(New Char() {ChrW(0), ChrW(10), ChrW(13)}) >= 0 OrElse s.Any(Function(c) AscW(c) > 126))) Then
            bytes = Encoding.UTF8.GetBytes(s)
        End If
        If bytes Is Nothing Then
            sb.Append(attr).Append(If(s.Length = 0, ":", ": ")).Append(s).Append(vbLf)
        Else
            sb.Append(attr).Append(":: ").Append(Convert.ToBase64String(bytes)).Append(vbLf)
        End If
    End Sub

    Private Function Parse(ByVal text As String) As List(Of DirEntry)
        Dim list As New List(Of DirEntry)
        Dim lines As New List(Of String)
        ' A line starting with one space continues the line before it.
        For Each raw As String In text.Replace(vbCr, "").Split(ChrW(10))
            If raw.StartsWith(" ") AndAlso lines.Count > 0 AndAlso lines(lines.Count - 1) <> "" Then
                lines(lines.Count - 1) &= raw.Substring(1)
            Else
                lines.Add(raw)
            End If
        Next
        Dim cur As DirEntry = Nothing
        For Each line As String In lines
            If line = "" Then cur = Nothing : Continue For
            If line.StartsWith("#") OrElse line.StartsWith("version:") Then Continue For
            Dim i As Integer = line.IndexOf(":"c)
            Dim attr As String = line.Substring(0, i)
            Dim value As Object
            If line.Length > i + 1 AndAlso line(i + 1) = ":"c Then
                Dim bytes As Byte() = Convert.FromBase64String(line.Substring(i + 2).Trim())
                value = If(BinaryAttrs.Contains(attr), CObj(bytes), Encoding.UTF8.GetString(bytes))
            Else
                value = line.Substring(i + 1).TrimStart(" "c)
            End If
            If cur Is Nothing Then
                cur = New DirEntry With {.Dn = CStr(value)}
                list.Add(cur)
            Else
                Dim vals As List(Of Object) = Nothing
                If Not cur.Attrs.TryGetValue(attr, vals) Then
                    vals = New List(Of Object)
                    cur.Attrs.Add(attr, vals)
                End If
                vals.Add(value)
            End If
        Next
        Return list
    End Function

#Region "Names"
    ''' <summary>Splits a DN into its RDNs at the commas that are not escaped.</summary>
    Friend Function SplitDn(ByVal dn As String) As List(Of String)
        Dim parts As New List(Of String)
        If String.IsNullOrEmpty(dn) Then Return parts
        Dim start As Integer = 0
        Dim i As Integer = 0
        While i < dn.Length
            If dn(i) = "\"c Then
                i += 1
            ElseIf dn(i) = ","c Then
                parts.Add(dn.Substring(start, i - start).Trim())
                start = i + 1
            End If
            i += 1
        End While
        parts.Add(dn.Substring(start).Trim())
        Return parts
    End Function

    Friend Function NormDn(ByVal dn As String) As String
        Dim parts As List(Of String) = SplitDn(dn)
        For i As Integer = 0 To parts.Count - 1
            Dim eq As Integer = parts(i).IndexOf("="c)
            If eq > 0 Then parts(i) = parts(i).Substring(0, eq).Trim() & "=" & parts(i).Substring(eq + 1).Trim()
            parts(i) = parts(i).ToLowerInvariant()
        Next
        Return String.Join(",", parts)
    End Function

    Friend Function SameDn(ByVal a As String, ByVal b As String) As Boolean
        Return NormDn(a) = NormDn(b)
    End Function

    Friend Function Rdn(ByVal dn As String) As String
        Dim parts As List(Of String) = SplitDn(dn)
        Return If(parts.Count = 0, "", parts(0))
    End Function

    Friend Function RdnValue(ByVal dn As String) As String
        Dim r As String = Rdn(dn)
        Return r.Substring(r.IndexOf("="c) + 1).Replace("\,", ",").Replace("\/", "/")
    End Function

    Friend Function ParentDn(ByVal dn As String) As String
        Dim parts As List(Of String) = SplitDn(dn)
        If parts.Count < 2 Then Return ""
        Return String.Join(",", parts.GetRange(1, parts.Count - 1))
    End Function

    Friend Function IsUnder(ByVal dn As String, ByVal baseDn As String) As Boolean
        Dim n As String = NormDn(dn)
        Dim b As String = NormDn(baseDn)
        Return n = b OrElse n.EndsWith("," & b)
    End Function

    Friend Function EscapeRdnValue(ByVal value As String) As String
        Return value.Replace("\", "\\").Replace(",", "\,").Replace("+", "\+").Replace("""", "\""")
    End Function
#End Region

#Region "Lookups"
    Friend Function Find(ByVal dn As String) As DirEntry
        Dim n As String = NormDn(dn)
        For Each e As DirEntry In Entries()
            If NormDn(e.Dn) = n Then Return e
        Next
        Return Nothing
    End Function

    Friend Function Need(ByVal dn As String) As DirEntry
        Dim e As DirEntry = Find(dn)
        If e Is Nothing Then Throw AdsError(E_NO_SUCH_OBJECT, "There is no such object on the server.")
        Return e
    End Function

    Friend Function RootDse() As DirEntry
        Return Need("")
    End Function

    Friend Function DefaultNC() As String
        Return RootDse().First("defaultNamingContext")
    End Function

    Friend Function Children(ByVal dn As String) As List(Of DirEntry)
        Dim n As String = NormDn(dn)
        Dim others As List(Of String) = OtherContexts(dn)
        Return Entries().Where(Function(e) e.Dn <> "" AndAlso NormDn(ParentDn(e.Dn)) = n AndAlso Not others.Any(Function(nc) IsUnder(e.Dn, nc))).ToList()
    End Function

    Friend Function Subtree(ByVal dn As String) As List(Of DirEntry)
        Dim others As List(Of String) = OtherContexts(dn)
        Return Entries().Where(Function(e) e.Dn <> "" AndAlso IsUnder(e.Dn, dn) AndAlso Not others.Any(Function(nc) IsUnder(e.Dn, nc))).ToList()
    End Function

    ''' <summary>
    ''' The naming contexts below the base (as the configuration lies below the domain): listings
    ''' and searches do not cross into them.
    ''' </summary>
    Private Function OtherContexts(ByVal baseDn As String) As List(Of String)
        Return RootDse().Attrs("namingContexts").Select(Function(nc) CStr(nc)) _
            .Where(Function(nc) Not SameDn(nc, baseDn) AndAlso IsUnder(nc, baseDn)).ToList()
    End Function

    ''' <summary>The crossRef of the domain named by its DNS or NetBIOS name, or Nothing.</summary>
    Friend Function DomainCrossRef(ByVal name As String) As DirEntry
        Dim partitions As String = "CN=Partitions," & RootDse().First("configurationNamingContext")
        For Each e As DirEntry In Children(partitions)
            If e.First("nETBIOSName") IsNot Nothing AndAlso (String.Equals(e.First("dnsRoot"), name, StringComparison.OrdinalIgnoreCase) _
                OrElse String.Equals(e.First("nETBIOSName"), name, StringComparison.OrdinalIgnoreCase)) Then Return e
        Next
        Return Nothing
    End Function

    ''' <summary>A server name in a path: the domain's DNS or NetBIOS name, or the DC's host name.</summary>
    Friend Sub CheckServer(ByVal server As String)
        If DomainCrossRef(server) Is Nothing AndAlso Not String.Equals(RootDse().First("dnsHostName"), server, StringComparison.OrdinalIgnoreCase) Then
            Throw AdsError(E_SERVER_DOWN, "The server is not operational.")
        End If
    End Sub
#End Region

#Region "Values"
    ''' <summary>
    ''' What a reader sees of an entry: the stored values in their syntax, and the values the server
    ''' works out (distinguishedName, name, memberOf).
    ''' </summary>
    Friend Function Read(ByVal e As DirEntry) As Dictionary(Of String, List(Of Object))
        Dim result As New Dictionary(Of String, List(Of Object))(StringComparer.OrdinalIgnoreCase)
        For Each kv As KeyValuePair(Of String, List(Of Object)) In e.Attrs
            If Computed.Contains(kv.Key) Then Continue For
            result(kv.Key) = kv.Value.Select(Function(v) Typed(kv.Key, v)).ToList()
        Next
        If e.Dn = "" Then Return result
        result("distinguishedName") = New List(Of Object) From {e.Dn}
        result("name") = New List(Of Object) From {RdnValue(e.Dn)}
        Dim groups As New List(Of Object)
        Dim n As String = NormDn(e.Dn)
        For Each g As DirEntry In Entries()
            Dim members As List(Of Object) = Nothing
            If g.Attrs.TryGetValue("member", members) AndAlso members.Any(Function(m) NormDn(CStr(m)) = n) Then groups.Add(g.Dn)
        Next
        If groups.Count > 0 Then result("memberOf") = groups
        Return result
    End Function

    Private Function Typed(ByVal attr As String, ByVal raw As Object) As Object
        Dim s As String = TryCast(raw, String)
        If s Is Nothing Then Return raw
        If IntAttrs.Contains(attr) Then Return Integer.Parse(s, CultureInfo.InvariantCulture)
        If LongAttrs.Contains(attr) Then Return Long.Parse(s, CultureInfo.InvariantCulture)
        Return s
    End Function

    ''' <summary>A value as the file keeps it; a value the attribute's syntax refuses fails as on the server.</summary>
    Friend Function ToRaw(ByVal attr As String, ByVal value As Object) As Object
        If TypeOf value Is Byte() Then Return value
        If TypeOf value Is Boolean Then Return If(CBool(value), "TRUE", "FALSE")
        Dim s As String = Convert.ToString(value, CultureInfo.InvariantCulture)
        Dim n As Long
        If (IntAttrs.Contains(attr) OrElse LongAttrs.Contains(attr)) AndAlso Not Long.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, n) Then
            Throw AdsError(E_BAD_SYNTAX, "The attribute syntax specified to the directory service is invalid.")
        End If
        Return s
    End Function
#End Region

#Region "Changes"
    ''' <summary>Replaces the values of attributes of an entry (no values removes the attribute) and saves.</summary>
    Friend Sub Modify(ByVal dn As String, ByVal changes As Dictionary(Of String, List(Of Object)))
        Dim e As DirEntry = Need(dn)
        ' Every value is converted before any is applied, so a refused one changes nothing.
        Dim raw As Dictionary(Of String, List(Of Object)) = changes.Where(Function(kv) Not Computed.Contains(kv.Key)) _
            .ToDictionary(Function(kv) kv.Key, Function(kv) kv.Value.Select(Function(v) ToRaw(kv.Key, v)).ToList())
        For Each kv As KeyValuePair(Of String, List(Of Object)) In raw
            If kv.Value.Count = 0 Then e.Attrs.Remove(kv.Key) Else e.Attrs(kv.Key) = kv.Value
        Next
        Save()
    End Sub

    ''' <summary>
    ''' Adds an entry as a domain controller does: it gives the entry its GUID, a SID to users and
    ''' groups, and the defaults of those classes, then saves.
    ''' </summary>
    Friend Sub Add(ByVal dn As String, ByVal attrs As Dictionary(Of String, List(Of Object)))
        Need(ParentDn(dn))
        If Find(dn) IsNot Nothing Then Throw AdsError(E_ALREADY_EXISTS, "The object already exists.")
        Dim e As New DirEntry With {.Dn = dn}
        For Each kv As KeyValuePair(Of String, List(Of Object)) In attrs
            If Not Computed.Contains(kv.Key) AndAlso kv.Value.Count > 0 Then e.Attrs(kv.Key) = kv.Value.Select(Function(v) ToRaw(kv.Key, v)).ToList()
        Next
        Dim sam As String = e.First("sAMAccountName")
        If sam IsNot Nothing AndAlso Entries().Any(Function(x) String.Equals(x.First("sAMAccountName"), sam, StringComparison.OrdinalIgnoreCase)) Then
            Throw AdsError(E_ACCOUNT_EXISTS, "The account already exists.")
        End If
        Dim schema As String = RootDse().First("schemaNamingContext")
        Dim defaults As New Dictionary(Of String, Object)
        If e.IsA("user") Then
            defaults("objectCategory") = "CN=Person," & schema
            defaults("userAccountControl") = "546"
            defaults("primaryGroupID") = "513"
            defaults("pwdLastSet") = "0"
        ElseIf e.IsA("group") Then
            defaults("objectCategory") = "CN=Group," & schema
            defaults("groupType") = "-2147483646"
        End If
        If e.IsA("user") OrElse e.IsA("group") Then defaults("objectSid") = NextSid()
        defaults("objectGUID") = Guid.NewGuid().ToByteArray()
        For Each d As KeyValuePair(Of String, Object) In defaults
            If Not e.Attrs.ContainsKey(d.Key) Then e.Attrs(d.Key) = New List(Of Object) From {d.Value}
        Next
        Entries().Add(e)
        Save()
    End Sub

    ''' <summary>The domain's SID with the next relative id after the highest one in use.</summary>
    Private Function NextSid() As Byte()
        Dim domainSid As New System.Security.Principal.SecurityIdentifier(CType(Need(DefaultNC()).Attrs("objectSid")(0), Byte()), 0)
        Dim rid As Integer = 1000
        For Each e As DirEntry In Entries()
            Dim v As List(Of Object) = Nothing
            If e.Attrs.TryGetValue("objectSid", v) Then
                Dim sid As New System.Security.Principal.SecurityIdentifier(CType(v(0), Byte()), 0)
                If sid.AccountDomainSid IsNot Nothing AndAlso sid.AccountDomainSid = domainSid AndAlso sid <> domainSid Then
                    rid = Math.Max(rid, Integer.Parse(sid.Value.Substring(sid.Value.LastIndexOf("-"c) + 1)))
                End If
            End If
        Next
        Dim result As New System.Security.Principal.SecurityIdentifier(domainSid.Value & "-" & (rid + 1).ToString())
        Dim bytes(result.BinaryLength - 1) As Byte
        result.GetBinaryForm(bytes, 0)
        Return bytes
    End Function

    ''' <summary>Deletes a leaf entry, and its DN from every group's member list, then saves.</summary>
    Friend Sub Delete(ByVal dn As String)
        Dim e As DirEntry = Need(dn)
        If Children(dn).Count > 0 Then Throw AdsError(E_NOT_LEAF, "The directory service can perform the requested operation only on a leaf object.")
        Entries().Remove(e)
        RelinkMembers(dn, Nothing)
        Save()
    End Sub

    ''' <summary>Moves an entry and everything under it below another parent, then saves.</summary>
    Friend Function Move(ByVal dn As String, ByVal newParentDn As String) As String
        Need(dn)
        Dim target As DirEntry = Need(newParentDn)
        Dim newDn As String = Rdn(dn) & "," & target.Dn
        If Find(newDn) IsNot Nothing Then Throw AdsError(E_ALREADY_EXISTS, "The object already exists.")
        Dim oldLength As Integer = SplitDn(dn).Count
        For Each e As DirEntry In Subtree(dn)
            Dim parts As List(Of String) = SplitDn(e.Dn)
            Dim moved As String = String.Join(",", parts.GetRange(0, parts.Count - oldLength)) & If(parts.Count > oldLength, ",", "") & newDn
            RelinkMembers(e.Dn, moved)
            e.Dn = moved
        Next
        Save()
        Return newDn
    End Function

    ''' <summary>Group members follow their entry, as the server keeps linked attributes.</summary>
    Private Sub RelinkMembers(ByVal oldDn As String, ByVal newDn As String)
        Dim n As String = NormDn(oldDn)
        For Each g As DirEntry In Entries()
            Dim members As List(Of Object) = Nothing
            If Not g.Attrs.TryGetValue("member", members) Then Continue For
            For i As Integer = members.Count - 1 To 0 Step -1
                If NormDn(CStr(members(i))) = n Then
                    If newDn Is Nothing Then members.RemoveAt(i) Else members(i) = newDn
                End If
            Next
            If members.Count = 0 Then g.Attrs.Remove("member")
        Next
    End Sub
#End Region

End Module
