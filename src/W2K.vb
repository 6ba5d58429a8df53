Imports System.DirectoryServices
Imports System.Runtime.InteropServices
Imports System.DirectoryServices.AccountManagement
Imports System.DirectoryServices.ActiveDirectory
Imports DevComponents.DotNetBar

Module W2K


    ''' <summary>
    '''   Function to Reset Password 
    ''' </summary>
    ''' <param name="Password"></param>
    ''' <param name="User"></param>
    ''' <returns>
    '''   True if Reset password process works; else returns false
    ''' </returns>
    ''' <remarks></remarks>
    Public Function RESETPASSWORD_W2K(ByRef Password As String, ByRef User As String, ByVal ForceChange As Boolean) As Boolean

        Dim Result As String = ""
        Dim Complete As Boolean
        Dim UserPrin As UserPrincipal
        Dim pc As PrincipalContext = Nothing
        Complete = False
        Try
            ' The setting defaults to "Yes" when absent, so confirmation stays on unless it is set
            ' to something else.
            Temp_String = Read_XML_Value(strXMLFile, "Settings/Preferences", "ConfirmResets", "Yes")
            If Temp_String = "Yes" Then
                Result = MessageBoxEx.Show("Change Password for: " & User, "Change Password", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If Result = Windows.Forms.DialogResult.No Then
                    ' Declining returns False, the default for a function whose result is never
                    ' assigned.
                    Exit Function
                End If

            End If


            ' Both a bare DN and a full ADsPath are accepted; the prefix is added only when
            ' missing.
            If User.Substring(0, 7) <> "LDAP://" Then User = "LDAP://" & User

            ' "prompt" in any case asks for the password, and because Password is ByRef the typed
            ' value goes back to the caller.
            If UCase(Password) = "PROMPT" Then
                Password = InputBox("Enter User Password:", "Enter Password")
            End If

            Dim tmp As String = User.Substring(InStr(User, "CN=", CompareMethod.Text) - 1) 'Converts to DN String for PCTXT Identitity-based

            pc = New PrincipalContext(ContextType.Domain, strDomain)

            UserPrin = UserPrincipal.FindByIdentity(pc, IdentityType.DistinguishedName, tmp)

            If Not IsNothing(UserPrin) Then
                ' Never-expires is cleared on every reset, whatever ForceChange is.
                UserPrin.PasswordNeverExpires = False
                UserPrin.UnlockAccount()
                UserPrin.SetPassword(Password)
                UserPrin.Save()
                ' Expiring must follow SetPassword, since setting a password records a new set
                ' time that would undo an earlier expiry; the second Save commits the expiry.
                If ForceChange = True Then UserPrin.ExpirePasswordNow()
                UserPrin.Save()
                Complete = True
                RET = LOG_TAB("GREEN", " Password Reset for: " & UserPrin.Name)
                If Logging = Logging_Mode.debugging Then
                    RET = WriteLog("Password Reset for: " & UserPrin.Name)
                ElseIf Logging <> Logging_Mode.None Then
                    RET = WriteLog("Password Reset for: " & UserPrin.Name)
                End If
            End If

            UserPrin.Dispose()
            pc.Dispose()
            Complete = True
        Catch ex As Exception
            If Not IsNothing(pc) Then pc.Dispose()
            RET = LOG_TAB("RED", " Password Reset failed:")
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error resetting password")
            Complete = False
        End Try
        Return Complete
    End Function

    ''' <summary>
    '''   Function to disable user account in AD 
    ''' </summary>
    ''' <param name="User"></param>
    ''' <param name="Disable"></param>
    ''' <returns>
    '''   True if disabling works; else returns false
    ''' </returns>
    ''' <remarks></remarks>
    Public Function Disable_Account(ByRef User As String, ByRef Disable As Boolean) As Boolean


        Try

            Dim objAd As New DirectoryEntry(User)
            ' NativeObject is a late-bound COM object, so the ADSI property is set through
            ' reflection; nothing is written until CommitChanges.
            objAd.NativeObject.[GetType]().InvokeMember("accountdisabled", Reflection.BindingFlags.SetProperty, Nothing, objAd.NativeObject, New Object() {Disable})
            objAd.CommitChanges()


            If Disable = True Then
                ' Name is the relative name such as "CN=Ann"; Substring(3) drops the "CN=" to log
                ' "Ann".
                RET = LOG_TAB("GREEN", " Account Disabled for: " & objAd.Name.Substring(3))
                If Logging <> Logging_Mode.None Then RET = WriteLog(" Account Disabled for: " & objAd.Name.Substring(3))
            Else
                RET = LOG_TAB("GREEN", " Account Enabled for: " & objAd.Name.Substring(3))
                If Logging <> Logging_Mode.None Then RET = WriteLog(" Account Enabled for: " & objAd.Name.Substring(3))
            End If
            objAd.Dispose()
            Return True

        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    '''   Function to unlock user account 
    ''' </summary>
    ''' <param name="User"></param>
    ''' <returns>
    '''   True if unlocking works; else returns false
    ''' </returns>
    ''' <remarks></remarks>
    Public Function Unlock_Account(ByRef User As String) As Boolean

        Try
            Dim objAd As New DirectoryEntry(User)
            ' Only False is passed, which clears the lockout; this function never locks an
            ' account.
            objAd.NativeObject.[GetType]().InvokeMember("isaccountlocked", Reflection.BindingFlags.SetProperty, Nothing, objAd.NativeObject, New Object() {False})
            objAd.CommitChanges()
            RET = LOG_TAB("GREEN", " Account unlocked for: " & objAd.Name)
            If Logging <> Logging_Mode.None Then RET = WriteLog("Account Unlocked for: " & objAd.Name)
            objAd.Dispose()
            Return True

        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message)
            Return False
        End Try

    End Function


    ''' <summary>
    '''   Function Returns Specified Users Last Logon Time  
    ''' </summary>
    ''' <param name="User"></param>
    ''' <returns>
    '''   Returns Last Logon Time
    ''' </returns>
    ''' <remarks></remarks>
    Public Function LastLogon(ByRef User As String) As String
        Dim tmp_str As String = ""
        Try
            ' Read the last time the user logged in from the domain controllers.
            Dim userLogon As New DirectoryEntry(User)

            tmp_str = userLogon.NativeObject.LastLogin.ToString
            userLogon.Dispose()
            Return tmp_str

        Catch ex As COMException

            ' -2147463155 is 0x8000500D, returned when the property is absent, so an account that
            ' has never logged on yields text rather than an error.
            If ex.ErrorCode = -2147463155 Then 'does not have a last logon time
                Return "Never Logged on"
            Else
                ' Other COM failures return their message, so callers always get display text and
                ' never an exception from this function.
                Return ex.Message
            End If
        Catch ex As Exception
            ' Any non-COM failure also returns fixed text instead of throwing.
            Return "Error Getting last login"
        End Try

    End Function

    ''' <summary>
    '''   Function Returns whether the user account is disabled in AD 
    ''' </summary>
    ''' <returns>
    '''   True if the account is disabled; else returns false
    ''' </returns>
    ''' <remarks></remarks>
    Public Function ListOfDisabledAccount(ByRef user As String) As Boolean

        Try
            Dim userEntry As New DirectoryEntry(user)

            Dim tmp As Boolean = userEntry.NativeObject.accountdisabled

            userEntry.Dispose()

            Return tmp

        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message)
            ' Errors also return False, so False does not prove the account is enabled.
            Return False
        End Try
    End Function

    ''' <summary>
    '''   Function Returns whether the user account is locked in AD 
    ''' </summary>
    ''' <param name="User"></param>
    ''' <returns>
    '''   True if the account is locked; else returns false
    ''' </returns>
    ''' <remarks></remarks>
    Public Function ListLockedAccounts(ByRef User As String) As Boolean
        Try
            Dim userEntry As New DirectoryEntry(User)
            Dim tmp As Boolean = userEntry.NativeObject.isaccountlocked

            userEntry.Dispose()
            Return tmp
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message)
            ' Errors also return False, so False does not prove the account is unlocked.
            Return False
        End Try
    End Function

    ''' <summary>
    '''   Function to Expire Account 
    ''' </summary>
    ''' <param name="user"></param>
    ''' <returns>
    '''   True if expiring account works; else returns false
    ''' </returns>
    ''' <remarks></remarks>
    Public Function ExpireAccount(ByRef user As String) As Boolean
        Dim pc As PrincipalContext = Nothing
        Try
            Dim tmp As String = user.Substring(InStr(user, "CN=", CompareMethod.Text) - 1) 'Converts to DN String for PCTXT Identitity-based

            pc = New PrincipalContext(ContextType.Domain, strDomain)
            Dim u As UserPrincipal = UserPrincipal.FindByIdentity(pc, IdentityType.DistinguishedName, tmp)

            If Not IsNothing(u) Then
                u.ExpirePasswordNow()
                ' Both changes go out in the single Save below.
                u.PasswordNeverExpires = False
                u.Save()
                LOG_TAB("GREEN", " User to change pwd at logon: " & user)
            End If
            u.Dispose()
            pc.Dispose()
            Return True

        Catch ex As Exception
            If Not IsNothing(pc) Then pc.Dispose()
            LOG_TAB("RED", " Error setting User to change pwd: " & user)
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error with Account settings")
            Return False
        End Try
    End Function

    ''' <summary>
    '''   Function to make account password unexpire
    ''' </summary>
    ''' <param name="User"></param>
    ''' <returns>
    '''  True if unexpire process works; else returns false
    ''' </returns>
    ''' <remarks></remarks>
    Public Function AccountNvrExpire(ByRef User As String) As Boolean
        Dim pc As PrincipalContext = Nothing

        Try
            Dim tmp As String = User.Substring(InStr(User, "CN=", CompareMethod.Text) - 1)

            pc = New PrincipalContext(ContextType.Domain, strDomain)
            Dim u As UserPrincipal = UserPrincipal.FindByIdentity(pc, IdentityType.DistinguishedName, tmp)

            If Not IsNothing(u) Then 'Checks if Principal is NULL, if not NULL, set property and save
                u.PasswordNeverExpires = True
                u.Save()
            End If

            u.Dispose()
            pc.Dispose()

            Return True 'True for success operation

        Catch ex As Exception
            If Not IsNothing(pc) Then pc.Dispose()
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error with Account settings")

            Return False
        End Try
    End Function

    ''' <summary>
    '''   Function to Move account to Specifed OU 
    ''' </summary>
    ''' <param name="User"></param>
    ''' <param name="Dest"></param>
    ''' <returns>
    '''  True if move process works; else returns false
    ''' </returns>
    ''' <remarks></remarks>
    Public Function MoveUserOU(ByRef User As String, ByVal Dest As String) As Boolean

        'Dest is DN path similar to User
        Dim sUser As DirectoryEntry = Nothing
        Dim sDest As DirectoryEntry = Nothing
        Try

            sUser = New DirectoryEntry(User)
            sDest = New DirectoryEntry(Dest)

            ' Dest must be a full path in the same form as User; MoveTo keeps the user's relative
            ' name.
            sUser.MoveTo(sDest)
            LOG_TAB("GREEN", sUser.Name.Substring(3) & " Moved OU's")
            If Logging <> Logging_Mode.None Then WriteLog(sUser.Name.Substring(3) & " moved to OU:" & Dest)

            sUser.Dispose()
            Return True
        Catch ex As InvalidOperationException
            ' Only these two exception types are handled here; any other propagates to the caller.
            If Logging = Logging_Mode.debugging Then WriteLog(ex.Message)
            LOG_TAB("RED", "Error Moving " & User & " to " & Dest)
            If Logging <> Logging_Mode.None Then WriteLog("Error moving User " & User & " to OU:" & Dest)
            Return False
        Catch ex As COMException
            If Logging = Logging_Mode.debugging Then WriteLog(ex.Message)
            LOG_TAB("RED", "Error Moving " & User & " to " & Dest)
            If Logging <> Logging_Mode.None Then WriteLog("Error moving User " & User & " to OU:" & Dest)
            Return False
        Finally
            If Not IsNothing(sUser) Then sUser.Dispose()
            If Not IsNothing(sDest) Then sDest.Dispose()
        End Try
    End Function


    ''' <summary>
    '''   Get List of DCs for Domain
    ''' </summary>
    ''' <returns>
    '''   Returns collection of DCs in domain
    ''' </returns>
    ''' <remarks></remarks>
    Function GetDCList() As Collection
        ' Every failure is swallowed, so callers get an empty Collection rather than an error;
        ' items are 1-based.
        GetDCList = New Collection

        Try

            Dim context As New DirectoryContext(DirectoryContextType.Domain, strDomain)
            For Each objDC As DomainController In Domain.GetDomain(context).DomainControllers
                GetDCList.Add(objDC.Name)


            Next
        Catch
        End Try

    End Function


End Module
