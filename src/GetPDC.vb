Imports System.Runtime.InteropServices
Imports System.Text
Imports UAM.Global_Variables
Imports DevComponents.DotNetBar

Module GetPDC

    Public Function Get_Primary_DCName(ByVal MName As String, ByVal DName As String) As String
        'MName = Machine Name
        'DName = Domain Name

        Dim DCName As IntPtr
        ' 101 bytes receive the copied name: room for 50 UTF-16 characters with the terminating
        ' null.
        Dim byt(100) As Byte
        Dim RetVal As Integer

        Try


            'The Machine Name and the Domain Name are passed
            'in Unicode format with a terminating null char.
            Dim bytMachineName() As Byte = System.Text.Encoding.Unicode.GetBytes(MName & vbNullChar)
            Dim bytDomainName() As Byte = System.Text.Encoding.Unicode.GetBytes(DName & vbNullChar)

            'Here we get the DCName in Unicode format. We call the Netapi32.dll to get DCName
            'from Active Directory.
            RetVal = NetGetDCName(bytMachineName(0), bytDomainName(0), DCName)
            ' Any non-zero status returns "Error", the same text as Global_Variables.ERRORS.
            If Not RetVal = 0 Then
                Return "Error"
            End If
            ' The name is copied out of the API buffer before the buffer is freed; reversing these
            ' two calls would read freed memory.
            RetVal = PtrToStr(byt(0), DCName)
            'Free the buffer that NetGetDCName allocated for the DCName pointer
            RetVal = NetApiBufferFree(DCName)
            ' Only the characters before the copied name's terminating null are kept.
            Return System.Text.Encoding.Unicode.GetString(byt).Split(ChrW(0))(0)
        Catch ex As Exception
            DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error Getting PDC", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return "Error"
        End Try
    End Function

    'This API calls the Netapi32.dll to get the DC name.
    'The names are passed in Unicode format with a null char
    'as the termination character.
    Public Declare Function NetGetDCName Lib "netapi32.dll" (ByRef servername As Byte, ByRef DomainName As Byte, ByRef DCNPtr As IntPtr) As Integer


    'This API is used to free-up the buffer memory allocated by the dll for the
    'Pointer PDCName after converting it to PDCString.
    Public Declare Function NetApiBufferFree Lib "netapi32.dll" (ByVal Ptr As IntPtr) As Integer

    'This is used to convert the pointer value to string value based on value of DCName
    Public Declare Function PtrToStr Lib "kernel32" Alias "lstrcpyW" (ByRef retval As Byte, ByVal Ptr As IntPtr) As Integer

End Module
