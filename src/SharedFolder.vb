Imports System.Runtime.InteropServices
Imports System.Security.AccessControl
Imports System.Security.Principal

''' <summary>
''' Shares a folder that already exists on a server, through netapi32's NetShareAdd (Windows only).
''' </summary>
Public Class SharedFolder

    ''' <summary>
    ''' NetShareAdd's result; NERR_Success (0) means the share was made.
    ''' </summary>
    Public Enum NET_API_STATUS As Integer
        NERR_Success = 0
        ERROR_ACCESS_DENIED = 5
        ERROR_INVALID_PARAMETER = 87
        ERROR_INVALID_NAME = 123
        ERROR_INVALID_LEVEL = 124
        NERR_UnknownDevDir = 2116
        NERR_RedirectedPath = 2117
        NERR_DuplicateShare = 2118
    End Enum

    ''' <summary>
    ''' The access masks that a share grants for Read, Change and Full Control.
    ''' </summary>
    Public Enum SharePermissions As Integer
        Read = &H1200A9
        Change = &H1301BF
        FullControl = &H1F01FF
    End Enum

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Private Structure SHARE_INFO_502
        Public shi502_netname As String
        Public shi502_type As Integer
        Public shi502_remark As String
        Public shi502_permissions As Integer
        Public shi502_max_uses As Integer
        Public shi502_current_uses As Integer
        Public shi502_path As String
        Public shi502_passwd As String
        Public shi502_reserved As Integer
        Public shi502_security_descriptor As IntPtr
    End Structure

    <DllImport("netapi32.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function NetShareAdd(ByVal servername As String, ByVal level As Integer, ByRef buf As SHARE_INFO_502, ByRef parm_err As Integer) As NET_API_STATUS
    End Function

    ''' <summary>
    ''' Shares Path (the folder's path on Server) as ShareName. Each entry grants or denies its
    ''' permission to the account whose SID its UserOrGroupName holds, as
    ''' SidFunctions.ConvertUsernameToSidByte gives it. With no entries the share keeps the
    ''' default permissions.
    ''' </summary>
    Public Shared Function ShareExistingFolder(ByVal ShareName As String, ByVal Remark As String, ByVal Path As String, ByVal Permissions As List(Of SharePermissionEntry), ByVal Server As String) As NET_API_STATUS
        Dim info As New SHARE_INFO_502
        Dim parm_err As Integer
        Dim hSD As GCHandle
        info.shi502_netname = ShareName
        info.shi502_type = 0 ' STYPE_DISKTREE
        info.shi502_remark = Remark
        info.shi502_max_uses = -1
        info.shi502_path = Path
        If Permissions IsNot Nothing AndAlso Permissions.Count > 0 Then
            Dim acl As New RawAcl(GenericAcl.AclRevision, Permissions.Count)
            For Each entry As SharePermissionEntry In Permissions
                acl.InsertAce(acl.Count, New CommonAce(AceFlags.None, If(entry.AllowOrDeny, AceQualifier.AccessAllowed, AceQualifier.AccessDenied), entry.Permission, _
                    New SecurityIdentifier(System.Text.Encoding.Unicode.GetBytes(entry.UserOrGroupName), 0), False, Nothing))
            Next
            Dim sd As New RawSecurityDescriptor(ControlFlags.DiscretionaryAclPresent, Nothing, Nothing, Nothing, acl)
            Dim bytes(sd.BinaryLength - 1) As Byte
            sd.GetBinaryForm(bytes, 0)
            hSD = GCHandle.Alloc(bytes, GCHandleType.Pinned)
            info.shi502_security_descriptor = hSD.AddrOfPinnedObject
        End If
        Try
            Return NetShareAdd(Server, 502, info, parm_err)
        Finally
            If hSD.IsAllocated Then hSD.Free()
        End Try
    End Function

End Class
