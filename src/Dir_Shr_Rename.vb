''' <summary>
''' Small checks on path strings. One rejects a directory that contains a given substring, and two
''' split a UNC path like \\server\share\dir into server and share using 1-based InStr and Mid.
''' </summary>
Module Dir_Shr_Rename

    Public Function Chk_Profile_Dir(ByRef Directory As String, ByRef Check As String, ByRef Error_Text As String) As Boolean
        Try
            ' The match is case-insensitive, and an empty Check makes InStr return 1, so the
            ' result is False.
            RET = InStr(1, Directory, Check, CompareMethod.Text)
            If RET <> 0 Then
                Beep()
                Return False
            End If
            Return True
        Catch
            Return False
        End Try
    End Function


    Public Function Get_Server_Name(ByRef Name As String) As String
        Try
            Dim backslash As Short

            ' For "\\srv\share", backslash is 6 and Mid(Name, 3, 3) gives "srv". With no later
            ' backslash, Mid gets a negative length and the Catch returns Nothing.
            If Name.Substring(0, 1) = "\" Then
                backslash = InStr(3, Name, "\", CompareMethod.Text)
                Return Mid(Name, 3, backslash - 3)
            Else
                Return Nothing
            End If
        Catch
            Return Nothing
        End Try
    End Function
    Public Function Get_Share_Name(ByRef share As String) As String
        Try
            Dim backslash1, backslash2 As Short

            If share.Substring(0, 2) = "\\" Then
                backslash1 = InStr(3, share, "\", CompareMethod.Text)
                backslash2 = InStr(backslash1 + 1, share, "\", CompareMethod.Text)
                ' For "\\srv\share", backslash2 is 0, so the other branch returns "share". For
                ' "\\srv", both positions come out 0 and 1, giving "".
                If backslash2 <> 0 And backslash2 > backslash1 Then
                    Return Mid(share, backslash1 + 1, backslash2 - backslash1 - 1)
                Else
                    Return Mid(share, backslash1 + 1, share.Length - backslash1)
                End If
            Else
                Return Nothing
            End If

        Catch
            Return Nothing
        End Try
    End Function
End Module
