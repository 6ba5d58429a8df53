Imports System.Runtime.InteropServices

''' <summary>
''' The netapi32 share calls that Delete_User makes. They run only on Windows; elsewhere the call
''' throws and the caller's error path runs.
''' </summary>
Module ShareAPI

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Private Structure SHARE_INFO_2
        Public shi2_netname As String
        Public shi2_type As Integer
        Public shi2_remark As String
        Public shi2_permissions As Integer
        Public shi2_max_uses As Integer
        Public shi2_current_uses As Integer
        Public shi2_path As String
        Public shi2_passwd As String
    End Structure

    Private Declare Unicode Function NetShareGetInfo Lib "netapi32.dll" (ByVal servername As String, ByVal netname As String, ByVal level As Integer, ByRef bufptr As IntPtr) As Integer
    Private Declare Function NetApiBufferFree Lib "netapi32.dll" (ByVal Buffer As IntPtr) As Integer
    Public Declare Unicode Function NetShareDel Lib "netapi32.dll" (ByVal servername As String, ByVal netname As String, ByVal reserved As Integer) As Integer

    ''' <summary>
    ''' Returns the local path of the share on the server, or Nothing when it cannot be read.
    ''' </summary>
    Public Function CallAPI_NetShareGetInfo(ByVal Server As String, ByVal ShareName As String) As String
        Dim Buffer As IntPtr = IntPtr.Zero
        If NetShareGetInfo(Server, ShareName, 2, Buffer) <> 0 Then Return Nothing
        Try
            Return CType(Marshal.PtrToStructure(Buffer, GetType(SHARE_INFO_2)), SHARE_INFO_2).shi2_path
        Finally
            NetApiBufferFree(Buffer)
        End Try
    End Function

End Module
