' Resolves account names to security identifiers with the Win32 LookupAccountName call and grants
' an account an allow rule on a directory's NTFS access list. Each lookup calls the API twice:
' first with empty buffers to learn the sizes it needs, then with buffers of those sizes.
' SetNTFSRights tries the lookup against sSrv, then PDC, then the LOGONSERVER environment value,
' then DNSServer. It maps the requested level to FileSystemRights, adds the rule, optionally sets
' the owner and blocks inheritance, and writes the access list back. Every failure is logged
' through LOG_TAB and, unless Logging is None, to the supplied StreamWriter, and then returns
' False.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Security
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports System.IO

Module SetNTFS

    Public Class SidFunctions

        ''' <summary>
        ''' Binds the ANSI entry point. VBByRefStr passes the strings by reference. Declare
        ''' statements set SetLastError, so Marshal.GetLastWin32Error reports this call's error
        ''' code.
        ''' </summary>
        Public Declare Function LookupAccountName Lib "advapi32.dll" Alias "LookupAccountNameA" (<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpSystemName As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpAccountName As String, <MarshalAs(UnmanagedType.LPArray)> ByVal Sid As Byte(), ByRef cbSid As UInteger, _
     ByVal ReferencedDomainName As Text.StringBuilder, ByRef cchReferencedDomainName As UInteger, ByRef peUse As SID_NAME_USE) As Boolean
        ''' <summary>
        ''' Numbering starts at 1 and each later member adds one, so SidTypeComputer is 9. The API
        ''' writes the account type here through peUse.
        ''' </summary>
        Public Enum SID_NAME_USE
            SidTypeUser = 1
            SidTypeGroup
            SidTypeDomain
            SidTypeAlias
            SidTypeWellKnownGroup
            SidTypeDeletedAccount
            SidTypeInvalid
            SidTypeUnknown
            SidTypeComputer
        End Enum

        Function ConvertUsernameToSidString(ByVal i_AccountName As String, Optional ByVal i_SystemName As String = "") As String
            ' *** For platform invokation, contains identifier of the authority that issued the account. 
            Dim cchReferencedDomainName As UInt32
            Dim ReferencedDomainName As Text.StringBuilder
            Dim SID() As Byte = Nothing
            Dim cbSid As UInt32
            Dim peUse As SID_NAME_USE
            Dim sidString As String

            ' A zero cbSid and a Nothing SID buffer make the first call fail. It reports the
            ' required SID byte count in cbSid and the domain length in cchReferencedDomainName. A
            ' new StringBuilder's default capacity is 16 characters.
            cbSid = 0
            ReferencedDomainName = New Text.StringBuilder
            cchReferencedDomainName = ReferencedDomainName.Capacity
            LookupAccountName(i_SystemName, i_AccountName, SID, cbSid, ReferencedDomainName, cchReferencedDomainName, peUse)

            If Marshal.GetLastWin32Error = 122 Then
                '*** 122 = ERROR_INSUFFICIENT_BUFFER

                ReDim SID(cbSid)
                ReferencedDomainName.EnsureCapacity(cchReferencedDomainName)

                If LookupAccountName(i_SystemName, i_AccountName, SID, cbSid, ReferencedDomainName, cchReferencedDomainName, peUse) Then
                    ' ToString yields the "S-1-..." text form, which SetNTFSRights turns back into
                    ' a SecurityIdentifier.
                    sidString = New SecurityIdentifier(SID, 0).ToString
                End If
            End If

            ' If either lookup fails, sidString is never assigned and Nothing is returned. Callers
            ' test it with String.IsNullOrEmpty.
            Return sidString
        End Function
        Function ConvertUsernameToSidByte(ByVal i_AccountName As String, Optional ByVal i_SystemName As String = "") As String
            ' *** For platform invokation, contains identifier of the authority that issued the account. 
            Dim cchReferencedDomainName As UInt32
            Dim ReferencedDomainName As Text.StringBuilder
            Dim SID() As Byte = Nothing
            Dim cbSid As UInt32
            Dim peUse As SID_NAME_USE
            Dim sidString As String

            cbSid = 0
            ReferencedDomainName = New Text.StringBuilder
            cchReferencedDomainName = ReferencedDomainName.Capacity
            LookupAccountName(i_SystemName, i_AccountName, SID, cbSid, ReferencedDomainName, cchReferencedDomainName, peUse)

            If Marshal.GetLastWin32Error = 122 Then
                '*** 122 = ERROR_INSUFFICIENT_BUFFER

                ReDim SID(cbSid)
                ReferencedDomainName.EnsureCapacity(cchReferencedDomainName)

                If LookupAccountName(i_SystemName, i_AccountName, SID, cbSid, ReferencedDomainName, cchReferencedDomainName, peUse) Then
                    Dim sidd As New SecurityIdentifier(SID, 0)
                    ' Reads the raw binary SID as UTF-16 text, pairing bytes into characters, so
                    ' the result is not the "S-1-..." form.
                    sidString = System.Text.Encoding.Unicode.GetString(SID)
                End If
            End If

            Return sidString
        End Function

        ''' <summary>
        ''' sSrv is ByRef and may be overwritten with the logon server name, so the caller sees the
        ''' change. Returns True only after the access list has been written.
        ''' </summary>
        Function SetNTFSRights(ByRef sSrv As String, ByRef sFilename As String, ByRef szAccount As String, ByRef fNewSetRev As Definitions.fNSR, ByRef Clear_All As Boolean, ByRef inherit As Boolean, ByRef SubFolders As Boolean, ByRef SetOwner As Boolean, ByRef sw As StreamWriter) As Boolean
            Dim fsr As FileSystemRights
            SetNTFSRights = False

            If Directory.Exists(sFilename) = False Then
                LOG_TAB("RED", "Directory Not Found:" & sFilename)
                If Logging <> Logging_Mode.None Then

                    sw.WriteLine(Today & " " & TimeOfDay & " Directory Not Found:" & sFilename)
                End If
                Return False
            End If

            Dim dirInfo As New DirectoryInfo(sFilename)
            Dim dirSec As New DirectorySecurity
            ' Lookup order is sSrv, PDC, logon server, DNSServer. Each later server is tried only
            ' while the SID is still empty.
            Dim sid As String = ConvertUsernameToSidString(szAccount, sSrv)
            If String.IsNullOrEmpty(sid) Then
                sid = ConvertUsernameToSidString(szAccount, PDC)

                If String.IsNullOrEmpty(sid) Then
                    ' LOGONSERVER usually carries a leading "\\", so "\\DC01" becomes "DC01"
                    ' before the lookup.
                    sSrv = Environ("LOGONSERVER")
                    sSrv = sSrv.Replace("\", "")
                    sid = ConvertUsernameToSidString(szAccount, sSrv)

                End If

                If String.IsNullOrEmpty(sid) Then
                    sid = ConvertUsernameToSidString(szAccount, DNSServer)
                End If
            End If

            If String.IsNullOrEmpty(sid) = True Then
                LOG_TAB("RED", "Unable to Lookup User")
                If Logging <> Logging_Mode.None Then
                    sw.WriteLine(Today & " " & TimeOfDay & " Unable to Lookup User:" & szAccount & " On Serrvers:" & PDC & ":" & sSrv & ":" & DNSServer)
                End If

                Return False
            End If

            Dim accountSid As New SecurityIdentifier(sid)

            Try
                ' There is no Case Else, so any other level leaves fsr at zero rights.
                Select Case fNewSetRev
                    Case Definitions.fNSR.f_SET_FULL
                        fsr = FileSystemRights.FullControl
                    Case Definitions.fNSR.f_SET_CHANGE
                        fsr = FileSystemRights.Modify
                    Case Definitions.fNSR.f_SET_READ
                        fsr = FileSystemRights.ReadAndExecute
                End Select
                'Sets a value indicating whether the inherit the permissions of the parent directory.
                inherit = True
                Dim iFlags As InheritanceFlags
                If inherit Then
                    iFlags = InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit
                Else
                    iFlags = InheritanceFlags.None
                End If
                ' Starts from the directory's current access list, so existing rules are kept and
                ' the new rule is added to them.
                Dim dirSecurity As DirectorySecurity = dirInfo.GetAccessControl()
                If SetOwner = True Then
                    dirSecurity.SetOwner(accountSid)
                End If

                ' Object and container inheritance with no propagation flags apply the rule to the
                ' folder, its subfolders and its files.
                dirSecurity.AddAccessRule(New FileSystemAccessRule(accountSid, fsr, InheritanceFlags.ObjectInherit Or InheritanceFlags.ContainerInherit, PropagationFlags.None, AccessControlType.Allow))
                If Clear_All = True Then
                    ' Protects the list from parent inheritance, and passing False drops the rules
                    ' already inherited. The else branch re-enables inheritance, and its second
                    ' argument has no effect there.
                    dirSecurity.SetAccessRuleProtection(True, False)
                Else
                    dirSecurity.SetAccessRuleProtection(False, False)
                End If
                ' Writes the changes back, including the owner when SetOwner is set. Access-denied
                ' or other errors land in the Catch.
                dirInfo.SetAccessControl(dirSecurity)
                Return True
            Catch ex As Exception
                LOG_TAB("RED", "Error Setting Permissions for " & szAccount)
                If Logging <> Logging_Mode.None Then

                    sw.WriteLine(Today & " " & TimeOfDay & " Error Setting Permissions for " & szAccount)
                End If
                ' Shows the exception text only in debugging mode. Other modes get only the log
                ' line.
                If Logging = Logging_Mode.debugging Then DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message)
                Return False
            End Try

        End Function

  
    End Class

End Module
