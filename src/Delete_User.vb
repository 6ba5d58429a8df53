' Deletes one directory user and, depending on the checkboxes on frmMultiUser, that user's home
' and profile shares, mailbox, account and folders, then optionally runs a configured batch
' command. The user's home and profile paths are read from the directory entry first. They are
' turned into server and share names, and then into deletable folder paths, either through admin
' drive shares or through Find_Upper_Share. The shares, mailbox, account and folders are then
' removed in that order. A log StreamWriter is opened at the start when logging is on, and the
' early-return paths and the final summary write to it and close it. HD starts at 1 and is set to
' 2 by any step that fails without aborting; it picks green or yellow in the summary and decides
' the return value.
Imports System.Text
Imports System.IO
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports System.DirectoryServices.ActiveDirectory
Imports System.Data.OleDb
Imports DevComponents.DotNetBar

Module Delete_User

    ''' <summary>
    ''' User is passed straight to New DirectoryEntry, so it is a directory path, not a bare login
    ''' name. Silent only chooses whether folder deletion shows all dialogs or only error dialogs.
    ''' The function returns False on cancel, on any failure that aborts the run, and whenever HD
    ''' ended at 2.
    ''' </summary>
    Public Function DeleteUser(ByVal User As String, ByRef Silent As Boolean) As Boolean

        Dim Exch As Boolean = True
        Dim sServer As String = ""
        Dim sSharename As String = ""
        Dim pServer As String = ""
        Dim pSharename As String = ""
        Dim ADUser As DirectoryEntry
        ' One-based position of the backslash that ends the server name in a UNC path, found by
        ' searching from character 3 past the leading double backslash.
        Dim firstunc As Short
        Dim UserDisplayName As String = ""
        ' Stays True unless the profile lives under NETLOGON or %LOGONSERVER%, or is a mandatory
        ' profile. While False, it blocks deletion of the profile share, of a common home/profile
        ' share, and of the profile folder.
        Dim NoneExistent As Boolean = True
        Dim STRM As StreamWriter
        ' Position of the backslash after the share name in the home path, or 0 when the home path
        ' is just the share root such as \\srv\jdoe. A value of 0 allows the home share itself to
        ' be deleted, and a nonzero value makes the folder step add the path tail.
        Dim LastSlash As Short
        Dim LastSlashP As Short
        ' 1 while every step has gone cleanly; 2 after a missing parent share, a failed mailbox
        ' delete or a failed folder delete.
        Dim HD As Short = 1
        Dim Profileshare As String
        Dim ProfileFolder As String = ""
        Dim HomeLocalDir As String = ""
        Dim PrfLocalDir As String = ""
        Dim Succeeded As Boolean = False
        ' Filled only after the account is actually removed, so the %UserName% substitution and
        ' the WinNT summary see an empty name when the account was kept or its removal failed.
        Dim UAMUSER As String = ""

        'Establish connection and read each row from the UAM.mdb database into our powershell field.
        Dim com As String = ""
        Dim UAMS1 As String
        Dim strPowerConn As String
        Dim Powercon As OleDbConnection
        Dim debug As Boolean

        'Check and see if the user wants to log the results
        If Logging <> Logging_Mode.None Then

            'open file for output or create if it does not exist
            STRM = New StreamWriter(LOG_Path + LOG_FILE, True)

            STRM.WriteLine("**************************************************************")

            STRM.WriteLine(Today & " " & TimeOfDay & " User:" & Environ("USERNAME"))
            STRM.WriteLine(Today & " " & TimeOfDay & " Delete User: " & User)

        End If

        'Starting the Delete process
        '----------------------------
        If XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "ConfirmDeletes", "Yes") = "Yes" And Not frmMultiUser.chkNoPrompt.Checked Then

            RET = MessageBoxEx.Show("Delete this user ?", "Delete User", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If RET = vbNo Then
                If Logging <> Logging_Mode.None Then
                    STRM.WriteLine(Today & " " & TimeOfDay & " Delete User Cancelled by user")
                    STRM.Close()
                End If
                ' Cancelling returns before anything is read from or changed in the directory.
                Call LOG_TAB("GREEN", " Delete cancelled by user")
                Return False
            End If
        Else
            ' RET is a shared variable, reused later for InStr and Spawn results; setting vbYes
            ' here lets the unprompted path enter the main block.
            RET = vbYes
        End If
        '=================================
        sSharename = Nothing
        pSharename = Nothing
        HomeLocalDir = ""
        PrfLocalDir = ""
        Dim ntuser As String = ""
        Dim Tmp_dir As String = ""
        Dim Dir_PrDir As String = ""
        Dim Tmpp_dir As String = ""
        Dim HomeFolder As String = ""
        Dim tempshare As String
        Dim x_Msg As String = ""
        Dim RunCmd As String = ""
        Dim AccountName As String = ""
        Dim ExchPScript As String = ""
        Dim ExchPshServer As String = ""
        Dim Idx As Integer
        ' The No answer has already returned above, so this block always runs when execution
        ' reaches it.
        If RET = vbYes Then

            frmMultiUser.Refresh()

            'collect the needed user info
            Try

                Err_Text = " Unable to get Domain Data..."
                Err_Log = " Unable to get user info from Domain, User:" & User

                ' In WinNT mode only the "Name" property is read and UserDisplayName stays empty,
                ' which is why the WinNT summary message uses UAMUSER instead.
                If Domain_Mode = Domain_Type.DOMAIN_WinNT Then
                    ADUser = New DirectoryEntry(User)
                    AccountName = ADUser.Properties("Name").Value
                Else
                    ADUser = New DirectoryEntry(User)
                    AccountName = ADUser.Properties("samAccountName").Value

                    If ADUser.Properties.Contains("FullName") Then
                        UserDisplayName = ADUser.Properties("FullName").Value
                        'possible for Fullname to exist but have no data
                        If UserDisplayName.Length = 0 Then
                            ' ADUser.Name is the relative name such as "CN=Jane Roe"; Substring(3)
                            ' drops the "CN=" prefix to give "Jane Roe".
                            UserDisplayName = ADUser.Name.Substring(3)
                        End If
                    Else
                        UserDisplayName = ADUser.Name.Substring(3)
                    End If
                End If

                ' An absent HomeDirectory or ProfilePath leaves the path empty, so the later
                ' StartsWith("\") checks fail and no share is resolved for it.
                If ADUser.Properties.Contains("HomeDirectory") Then
                    HomeLocalDir = ADUser.Properties("HomeDirectory").Value
                End If

                If ADUser.Properties.Contains("ProfilePath") Then
                    PrfLocalDir = ADUser.Properties("ProfilePath").Value
                End If

            Catch ex As Exception
                ' Errors here are swallowed, and processing continues with whatever values were
                ' read before the failure.
                If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error Getting User details from AD")
            End Try

            ' Share and folder paths are only worked out when shares or folders are to be deleted;
            ' otherwise HomeFolder and ProfileFolder stay empty.
            If frmMultiUser.chkDeleteShares.Checked = True Or frmMultiUser.chkDeleteFolders.Checked = True Then
                Try
                    ' Share lookup runs only for UNC home paths. A local, empty or missing path
                    ' leaves sServer and sSharename unset.
                    If HomeLocalDir.StartsWith("\") Then
                        ' For \\srv\home\jdoe, firstunc is 6 and LastSlash is 11; for \\srv\jdoe
                        ' there is no later backslash, so LastSlash is 0.
                        firstunc = InStr(3, HomeLocalDir, "\", CompareMethod.Text)
                        LastSlash = InStr(firstunc + 1, HomeLocalDir, "\", CompareMethod.Text)
                        sServer = Get_Server_Name(HomeLocalDir)
                        sSharename = Get_Share_Name(HomeLocalDir)

                        If Logging <> Logging_Mode.None Then
                            STRM.WriteLine(Today & " " & TimeOfDay & " From Server: " & sServer)
                            STRM.WriteLine(Today & " " & TimeOfDay & " Home Share: " & sSharename)
                        End If

                        Err_Text = " Unable to get Home Share for " & ADUser.Name.Substring(3)
                        Err_Log = " Unable to find Home Share: " & sSharename

                        ' Without admin shares, the folder is reached through another share on the
                        ' server that contains this share's local path; with admin shares, it is
                        ' reached through the drive's admin share.
                        If XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "AdminShares", "Yes") <> "Yes" Then
                            frmMultiUser.Refresh()
                            'Get the Local Share path
                            'Returns Vname ... full local path instead of just the leaf
                            HomeFolder = Find_Upper_Share(sServer, sSharename)
                            ' No containing share was found, so the home folder cannot be reached
                            ' by path; the run continues but is marked partial.
                            If HomeFolder = Nothing Then
                                HD = 2
                                Beep()
                            End If
                            tempshare = CallAPI_NetShareGetInfo(sServer, sSharename)

                        Else
                            'Returns Vname ... full local path instead of just the leaf
                            tempshare = CallAPI_NetShareGetInfo(sServer, sSharename)
                            ' If the share's local path is D:\Users\jdoe, the first character
                            ' gives "D", and Mid from character 3 gives "\Users\jdoe", producing
                            ' \\srv\D$\Users\jdoe.
                            HomeFolder = "\\" & sServer & "\" & tempshare.Substring(0, 1) & "$" & Mid(tempshare, 3, tempshare.Length)
                        End If
                    End If

                Catch ex As Exception

                    Call LOG_TAB("RED", " Error finding home share")

                    If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error finding Home share")
                    If Logging <> Logging_Mode.None Then
                        STRM.WriteLine(Today & " " & TimeOfDay & " Error Number: " & ex.Message)
                        STRM.Close()
                    End If

                    ' Nothing has been deleted yet at this point, so aborting here leaves the user
                    ' fully intact.
                    Return False

                End Try

                'Check for NETLOGON and REPLICATION
                Try

                    ' A False result from either check clears NoneExistent, which keeps
                    ' logon-server locations out of share and folder deletion.
                    If Not Chk_Profile_Dir(PrfLocalDir, "NETLOGON", "Cannot Delete Netlogon Directory.") Then NoneExistent = False
                    If Not Chk_Profile_Dir(PrfLocalDir, "%LOGONSERVER%", "Cannot Delete From %Netlogon% Server.") Then NoneExistent = False

                    If Not PrfLocalDir.EndsWith("\") Then
                        Tmp_dir = PrfLocalDir & "\"
                    Else
                        Tmp_dir = PrfLocalDir
                    End If

                    ' The hidden, read-only and system attributes let Dir find an ntuser.man that
                    ' carries those attributes; Dir returns an empty string when there is no
                    ' match.
                    ntuser = Dir(Tmp_dir & "ntuser.man", FileAttribute.Hidden + FileAttribute.ReadOnly + FileAttribute.System)
                    Tmpp_dir = Environ("TEMP")
                    Dir_PrDir = Dir(Tmpp_dir, FileAttribute.Normal)
                    ' A path ending in ".man", such as \\srv\prof\std.man, or the presence of
                    ' ntuser.man marks a mandatory profile, which is never deleted.
                    If Right(PrfLocalDir, 4).ToUpper = ".MAN" Or ntuser.Length <> 0 Then
                        Beep()
                        If Logging <> Logging_Mode.None Then
                            STRM.WriteLine(Today & " " & TimeOfDay & " Mandatory Profile Detected.")
                            STRM.WriteLine(Today & " " & TimeOfDay & " Not Deleting Mandatory Profile Share.")
                        End If

                        NoneExistent = False
                    End If

                    If NoneExistent Then

                        ' This mirrors the home-share resolution; pServer, pSharename and
                        ' LastSlashP play the same roles for the profile path.
                        If PrfLocalDir.StartsWith("\") Then

                            firstunc = InStr(3, PrfLocalDir, "\", CompareMethod.Text)
                            LastSlashP = InStr(firstunc + 1, PrfLocalDir, "\", CompareMethod.Text)

                            pServer = Get_Server_Name(PrfLocalDir)
                            pSharename = Get_Share_Name(PrfLocalDir)

                            If Logging <> Logging_Mode.None Then
                                STRM.WriteLine(Today & " " & TimeOfDay & " Profile Server: " & pServer)
                                STRM.WriteLine(Today & " " & TimeOfDay & " Profile ShareName: " & pSharename)
                            End If

                            Err_Text = "Unable to get Profile Share for " & ADUser.Name.Substring(3)
                            Err_Log = "Unable to find Profile Share: " & pSharename

                            If XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "AdminShares", "Yes") <> "Yes" Then
                                frmMultiUser.Refresh()
                                If Logging <> Logging_Mode.None Then STRM.WriteLine(Today & " " & TimeOfDay & " " & "Admin shares not in use")
                                'Returns Vname ... full local path instead of just the leaf
                                ProfileFolder = Find_Upper_Share(pServer, pSharename)
                                If ProfileFolder = Nothing Then
                                    HD = 2
                                    Beep()
                                End If
                                Profileshare = CallAPI_NetShareGetInfo(pServer, pSharename)
                            Else
                                'Returns Vname ... full local path instead of just the leaf
                                Profileshare = CallAPI_NetShareGetInfo(pServer, pSharename)
                                ProfileFolder = "\\" & pServer & "\" & Profileshare.Substring(0, 1) & "$" & Mid(Profileshare, 3, Profileshare.Length)
                            End If

                            If Logging <> Logging_Mode.None Then
                                STRM.WriteLine(Today & " " & TimeOfDay & " Profile Dir Path :" & ProfileFolder)
                            End If
                        End If
                    End If

                Catch ex As Exception

                    Call LOG_TAB("RED", " Error finding Profile share")

                    If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error finding Profile share")

                    If Logging <> Logging_Mode.None Then
                        STRM.WriteLine(Today & " " & TimeOfDay & " Error Number: " & ex.Message)
                        STRM.Close()
                    End If

                    Return False
                End Try

                'Starting Deleting Share process for users home and profile
                '--------------------------------------------------------
                If frmMultiUser.chkDeleteShares.Checked = True Then

                    Try

                        ' When neither path was a UNC path, both servers are "" and both share
                        ' names are Nothing, which compare equal; this branch is then taken, and
                        ' the IsNothing test skips the delete.
                        If pServer = sServer And sSharename = pSharename Then
                            If Logging <> Logging_Mode.None Then
                                STRM.WriteLine(Today & " " & TimeOfDay & " Home Share and Profile Share are the Same...")
                            End If
                            If Not IsNothing(sSharename) Then
                                ' A share used for both home and profile is removed only when the
                                ' profile is not protected by NoneExistent.
                                If sSharename.Length <> 0 And NoneExistent Then Call NetShareDel(sServer, sSharename, 0)
                                If Logging <> Logging_Mode.None Then
                                    STRM.WriteLine(Today & " " & TimeOfDay & " Deleted Common Share: " & sSharename)
                                End If
                            End If

                        Else

                            ' The home share is removed on its own only when the home path is the
                            ' share root, meaning the share exists just for this user. A tempshare
                            ' longer than 3 characters excludes a bare drive root such as "D:\".
                            If (LastSlash = 0) And ((sServer <> pServer) Or (sSharename <> pSharename)) Then

                                If Not IsNothing(tempshare) AndAlso tempshare.Length > 3 Then
                                    If sSharename.Length <> 0 Then
                                        Call NetShareDel(sServer, sSharename, 0)
                                    End If
                                    If Logging <> Logging_Mode.None Then
                                        STRM.WriteLine(Today & " " & TimeOfDay & " Deleted Share: " & sSharename)
                                    End If
                                End If

                            End If

                            If Not IsNothing(pSharename) Then
                                ' The profile share is removed only when it is named after the
                                ' account, for example \\srv\jdoe for jdoe; a common share such as
                                ' \\srv\profiles is kept.
                                If pSharename.Length <> 0 And NoneExistent And AccountName = pSharename Then
                                    Call NetShareDel(pServer, pSharename, 0)
                                    If Logging <> Logging_Mode.None Then
                                        STRM.WriteLine(Today & " " & TimeOfDay & " Deleted Share: " & pSharename)
                                    End If
                                Else
                                    If Logging <> Logging_Mode.None Then
                                        STRM.WriteLine(Today & " " & TimeOfDay & " Profile Share: " & pSharename & " - not being deleted")
                                    End If
                                End If
                            End If
                        End If

                    Catch ex As Exception

                        Call LOG_TAB("RED", " Error deleting share")

                        If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error Deleting share")
                        If Logging <> Logging_Mode.None Then
                            STRM.WriteLine(Today & " " & TimeOfDay & " Error Number: " & ex.Message)
                            STRM.Close()
                        End If

                        Return False
                    End Try
                End If
            End If

            'Mail Account must be deleted prior to deleting the User Account
            If frmMultiUser.chkMail.Checked Then

                ' Every row of the PowerShell table is read. Each row replaces debug, and a row
                ' with a non-null CMD_DELETE, DC or PowerShellServer value replaces the command or
                ' the server, so the last such row wins.
                strPowerConn = strProvider & DBPATH & "UAM.mdb;User Id=admin;Password=;"
                UAMS1 = "SELECT * FROM PowerShell"
                Powercon = New OleDbConnection(strPowerConn)
                Using Powercon

                    Dim UAMcm As New OleDbCommand(UAMS1, Powercon)

                    Try                  ' Open the connection and create the reader.
                        Powercon.Open()
                        Dim PSReader As OleDb.OleDbDataReader = UAMcm.ExecuteReader()

                        Do While PSReader.Read()
                            debug = False
                            If Not PSReader.IsDBNull(PSReader.GetOrdinal("Debug")) Then
                                If PSReader.GetBoolean(PSReader.GetOrdinal("Debug")) = True Then
                                    debug = True
                                Else
                                    debug = False
                                End If
                            End If
                            If Not PSReader.IsDBNull(PSReader.GetOrdinal("CMD_DELETE")) Then
                                com = PSReader.GetString(PSReader.GetOrdinal("CMD_DELETE")).Trim
                                ' Placeholders are substituted in order: %Domain% with
                                ' WinNTDomainName, %Username% with AccountName, and then %DC% when
                                ' the row has a DC value. For example, "Remove-Mailbox
                                ' %Domain%\%Username%" becomes "Remove-Mailbox CORP\jdoe".
                                com = FRString(com, "%Domain%", WinNTDomainName)
                                com = FRString(com, "%Username%", AccountName)
                            End If
                            If Not PSReader.IsDBNull(PSReader.GetOrdinal("DC")) Then
                                If PSReader.GetString(PSReader.GetOrdinal("DC")).Length <> 0 Then
                                    com = FRString(com, "%DC%", PSReader.GetString(PSReader.GetOrdinal("DC")).Trim)
                                End If
                            End If
                            If Not PSReader.IsDBNull(PSReader.GetOrdinal("PowerShellServer")) Then
                                ExchPshServer = PSReader.GetString(PSReader.GetOrdinal("PowerShellServer")).Trim 'Connect to Exchange Server
                            End If
                        Loop
                        PSReader.Close()

                    Catch ex As Exception
                        ' A database error is only shown; the mailbox step still runs with
                        ' whatever command and server were read before the error.
                        MessageBoxEx.Show(ex.Message, "Error Deleteing Mailbox")
                    End Try
                End Using
                ' Idx comes from the value of the selected entry in the coEmail list and is passed
                ' through to Exchange_PS.
                Idx = frmMultiUser.coEmail.SelectedItem.value
                ExchPScript = com
                If Logging = Logging_Mode.debugging Then STRM.WriteLine(Today & " " & TimeOfDay & " PowerShell cmd: " & ExchPScript)

                ' A failed mailbox delete does not stop the account delete; it only sets HD to 2,
                ' so the final result is False.
                retval = Exchange_PS(ExchPshServer, AccountName, ExchPScript, STRM, debug, Idx)
                If retval = True Then
                    If Logging <> Logging_Mode.None Then STRM.WriteLine(Today & " " & TimeOfDay & " Deleted mail account")

                Else
                    If Logging <> Logging_Mode.None Then STRM.WriteLine(Today & " " & TimeOfDay & " Failed to delete mail account")
                    HD = 2
                    Call LOG_TAB("RED", "Failed to delete mail account for " & AccountName)
                End If
            End If

            'Finally Delete the User Account
            If frmMultiUser.chkDelAccount.Checked Then
                ' The entry is removed through its parent's Children collection, which deletes the
                ' object from the directory. A failure here returns before any folder is deleted
                ' or any batch command is run.
                Try
                    Err_Text = "Unable to Delete User " & User
                    Err_Log = " Unable to Delete User " & User

                    'delete user ad profile
                    Dim myParent As DirectoryEntry
                    myParent = ADUser.Parent
                    myParent.Children.Remove(ADUser)
                    myParent.Dispose()
                    ADUser.Dispose()

                    If Logging <> Logging_Mode.None Then
                        STRM.WriteLine(Today & " " & TimeOfDay & " Deleted User Account: " & User)
                    End If

                    DeleteUser = True
                    UAMUSER = User

                Catch ex As Exception

                    If Logging <> Logging_Mode.None Then
                        STRM.WriteLine(Today & " " & TimeOfDay & Err_Log)
                        STRM.WriteLine(Today & " " & TimeOfDay & " Error: " & ex.Message)
                        STRM.Close()
                    End If

                    Call LOG_TAB("RED", " " & Err_Text)
                    Return False
                End Try

                'Delete the Useraccount from TreeView
                Try
                    Dim foundnodes() As TreeNode
                    If Domain_Mode <> Domain_Type.DOMAIN_WinNT Then
                        ' Tree nodes are keyed by the full directory path in LDAP mode and by the
                        ' account name in WinNT mode.
                        foundnodes = frmTreeView.TreeView1.Nodes.Find(User, True)
                    Else
                        foundnodes = frmTreeView.TreeView1.Nodes.Find(AccountName, True)
                    End If
                    ' A node is removed only when exactly one node matches; no match or several
                    ' matches leave the tree unchanged.
                    If foundnodes.Length = 1 Then
                        foundnodes(0).Remove()
                    End If
                Catch ex As Exception
                    If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error Removing User from Treeview")
                End Try

            Else
                If Logging <> Logging_Mode.None Then STRM.WriteLine(Today & " " & TimeOfDay & " Not deleting user AD account")
            End If

            'Now Deleting User's folders including Home/ServerName/LoginName
            '-------------------------------------------------------------
            Try

                ' Deleting the home folder depends only on the folders checkbox, not on whether
                ' the account itself was removed.
                If frmMultiUser.chkDeleteFolders.Checked = True Then

                    Err_Text = "Deleting folders error "
                    Err_Log = " Deleting folders error "

                    If LastSlash <> 0 And HomeFolder <> Nothing Then
                        ' Adds the part of the home path below the share to the share's folder.
                        ' For example, \\srv\D$\Users plus \jdoe (the tail of \\srv\home\jdoe)
                        ' gives \\srv\D$\Users\jdoe. With no parent share found, nothing is deleted.
                        HomeFolder = HomeFolder & Mid(HomeLocalDir, LastSlash, HomeLocalDir.Length)
                    End If

                    frmMultiUser.Refresh()

                    Try

                        If Silent Then
                            ' The folder is deleted permanently, bypassing the recycle bin.
                            ' ThrowException turns a user's cancel in a dialog into an exception,
                            ' which the Catch below records as HD 2; TrimEnd removes any trailing
                            ' backslash first.
                            My.Computer.FileSystem.DeleteDirectory(HomeFolder.TrimEnd("\"c), FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.ThrowException)
                        Else
                            My.Computer.FileSystem.DeleteDirectory(HomeFolder.TrimEnd("\"c), FileIO.UIOption.AllDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.ThrowException)
                        End If

                        If Logging <> Logging_Mode.None Then
                            STRM.WriteLine(Today & " " & TimeOfDay & " Deleted Dir: " & HomeFolder)
                        End If

                    Catch ex As Exception
                        If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error deleting folder")
                        HD = 2
                        If Logging <> Logging_Mode.None Then
                            STRM.WriteLine(Today & " " & TimeOfDay & " Error Deleting: " & HomeFolder)
                        End If

                    End Try

                End If

                frmMultiUser.Refresh()

                ' The profile folder is handled separately only when it sits on a different share
                ' from the home folder and is not protected. It runs whenever ProfileFolder was
                ' resolved earlier.
                If (sSharename <> pSharename) And NoneExistent Then
                    If ProfileFolder.Length <> 0 Then
                        If LastSlashP <> 0 Then
                            ProfileFolder += Mid(PrfLocalDir, LastSlashP, PrfLocalDir.Length)
                            ' With ProfileDeleteUserName set to "Yes", the path is cut just before
                            ' the first backslash after the account name. For example,
                            ' \\srv\D$\Profiles\jdoe\V2 becomes \\srv\D$\Profiles\jdoe for jdoe.
                            ' The search uses text comparison, so case is ignored.
                            If XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "ProfileDeleteUserName", Nothing) = "Yes" Then
                                retval = InStr(1, ProfileFolder, AccountName, CompareMethod.Text)
                                If retval <> 0 Then
                                    RET = InStr(retval, ProfileFolder, "\", CompareMethod.Text)
                                    If RET <> 0 Then ProfileFolder = ProfileFolder.Substring(0, RET - 1)
                                End If
                            End If
                        End If
                        frmMultiUser.Refresh()
                        Try
                            If Silent Then
                                My.Computer.FileSystem.DeleteDirectory(ProfileFolder.TrimEnd("\"c), FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.ThrowException)
                            Else
                                My.Computer.FileSystem.DeleteDirectory(ProfileFolder.TrimEnd("\"c), FileIO.UIOption.AllDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.ThrowException)
                            End If

                            If Logging <> Logging_Mode.None Then
                                STRM.WriteLine(Today & " " & TimeOfDay & " Deleted Dir: " & ProfileFolder)
                            End If

                        Catch ex As Exception
                            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error deleting folder")
                            HD = 2
                            If Logging <> Logging_Mode.None Then
                                STRM.WriteLine(Today & " " & TimeOfDay & " Error Deleting: " & ProfileFolder)
                            End If

                        End Try
                    End If
                End If
            Catch ex As Exception
                If Logging <> Logging_Mode.None Then
                    STRM.WriteLine(Today & " " & TimeOfDay & Err_Log)
                    STRM.WriteLine(Today & " " & TimeOfDay & " Error: " & ex.Message)
                    STRM.Close()
                End If
                Call LOG_TAB("RED", " " & Err_Text)
                Return False
            End Try
        End If

        'Run any scripts here
        '-------------------
        Try

            If frmMultiUser.chkRuncmd.Checked Then

                ' The batch command runs only when BatchFileDelete is configured. %UserName% is
                ' filled from UAMUSER, which is empty unless the account was actually removed.
                If XML.Read_XML_Value(strXMLFile, "Settings/RunCommands", "BatchFileDelete", Nothing) <> Nothing Then

                    RunCmd = XML.Read_XML_Value(strXMLFile, "Settings/RunCommands", "BatchFileDelete", Nothing)
                    RunCmd = FRString(RunCmd, "%Domain%", strDomain)
                    RunCmd = FRString(RunCmd, "%UserName%", UAMUSER)

                    Err_Log = " Error Running: " & RunCmd
                    ' Hide_cmd is 0 when DeleteHidden is "Yes" and 1 otherwise; Wait is True only
                    ' when WaitDelete is "Yes". Both are passed to Spawn unchanged.
                    Hide_cmd = IIf(XML.Read_XML_Value(strXMLFile, "Settings/RunCommands", "DeleteHidden", "No") = "Yes", 0, 1)
                    Wait = IIf(XML.Read_XML_Value(strXMLFile, "Settings/RunCommands", "WaitDelete", "No") = "Yes", True, False)

                    If Logging <> Logging_Mode.None Then
                        STRM.WriteLine(Today & " " & TimeOfDay & " Running Script: " & RunCmd)
                    End If

                    RET = Executethis.Spawn(RunCmd, Wait, Hide_cmd)

                    ' A Spawn result of 0 is logged and beeped, but HD is left alone, so a failed
                    ' batch command does not change the return value.
                    If RET = 0 Then

                        If Logging <> Logging_Mode.None Then
                            STRM.WriteLine(Today & " " & TimeOfDay & " Error Running: " & RunCmd)
                        End If
                        Beep()
                    End If
                End If
            End If

        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error Running cmd")

        End Try

        Try

            If frmMultiUser.chkDelAccount.Checked Then
                If Logging <> Logging_Mode.None Then
                    STRM.WriteLine(Today & " " & TimeOfDay & " User Deleted.")

                End If
            Else
                If Logging <> Logging_Mode.None Then
                    STRM.WriteLine(Today & " " & TimeOfDay & " Delete Function Completed.")

                End If
            End If

            ' The WinNT message uses UAMUSER because no display name was read in that mode.
            If Domain_Mode = Domain_Type.DOMAIN_WinNT Then
                frmMultiUser.Refresh()
                If HD = 1 Then
                    LOG_TAB("GREEN", " User " & UAMUSER & " deleted.")
                    Succeeded = True
                Else
                    LOG_TAB("YELLOW", " User " & UAMUSER & " deleted.")
                    Succeeded = False
                End If
            Else
                frmMultiUser.Refresh()
                ' Green is used only for a fully clean run, and yellow marks a run where some step
                ' failed.
                If HD = 1 Then
                    If frmMultiUser.chkDelAccount.Checked Then
                        LOG_TAB("GREEN", " User " & UserDisplayName & " deleted.")
                        Succeeded = True
                    Else
                        LOG_TAB("GREEN", " User " & UserDisplayName & " delete function completed.")
                        Succeeded = True
                    End If
                Else
                    If frmMultiUser.chkDelAccount.Checked Then
                        LOG_TAB("YELLOW", " User " & UserDisplayName & " deleted.")
                        Succeeded = False
                    Else
                        LOG_TAB("YELLOW", " User " & UserDisplayName & " delete function completed.")
                        Succeeded = False
                    End If
                End If
            End If
            If Logging <> Logging_Mode.None Then
                STRM.Close()
            End If

        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error...")
        End Try
        ' Succeeded is True only while HD is 1, so a deleted account with a failed mailbox or
        ' folder step still returns False.
        Return Succeeded

    End Function

    ''' <summary>
    ''' Maps a share to a path through a different share that contains it, so the share's files can
    ''' be reached by UNC path without admin shares. The share's local path is read through the ADSI
    ''' WinNT provider, and up to five ancestor paths are collected. The server's file shares are
    ''' then matched against those ancestors, and \\server\matchingshare plus the remaining tail is
    ''' returned. The function returns Nothing when nothing matches or on any error.
    ''' </summary>
    Public Function Find_Upper_Share(ByRef Server As String, ByRef Sharename As String) As String

        Dim Upper As Short
        Dim Count As Short
        Dim sharedir As ActiveDs.IADsFileShare
        Dim contain As ActiveDs.IADsContainer
        Dim vdirs As ActiveDs.IADsFileShare
        Dim vpath(5) As String
        Dim va(4) As Short
        va(0) = 0
        va(1) = 0
        va(2) = 0
        va(3) = 0
        va(4) = 0

        Dim vva(5) As String
        Dim vdir As String
        Try
            Count = 0
            sharedir = CType(GetObject("WinNT://" & Server & "/lanmanserver/" & Sharename), ActiveDs.IADsFileShare)
            contain = CType(GetObject(sharedir.Parent), ActiveDs.IADsContainer)
            ' Scanning from the right, each backslash yields an ancestor path. For
            ' D:\Users\Home\jdoe, this gives D:\Users\Home, then D:\Users, then D:, and the scan
            ' stops after five ancestors.
            For Upper = sharedir.Path.Length To 1 Step -1
                If Mid(sharedir.Path, Upper, 1) = "\" Then
                    vpath(Count) = sharedir.Path.Substring(0, Upper - 1)
                    Count += 1
                    If Count = 5 Then Exit For
                End If
            Next

            ' The loop stops at the first share whose path matches any ancestor, so the match
            ' depends on enumeration order rather than on which ancestor is nearest. Both sides
            ' are uppercased, so the comparison ignores case.
            For Each vdirs In contain
                If vdirs.Class = "FileShare" Then
                    vdir = UCase(vdirs.Path)
                    If vdir = UCase(vpath(0)) Then
                        va(0) = 1
                        ' For a share named Users at D:\Users, the tail after its path length is
                        ' \Home\jdoe, giving \\srv\Users\Home\jdoe.
                        vva(0) = "\\" & Server & "\" & vdirs.Name & sharedir.Path.Substring(vdirs.Path.Length)
                    ElseIf vdir = UCase(vpath(1)) Then
                        va(1) = 1
                        vva(1) = "\\" & Server & "\" & vdirs.Name & sharedir.Path.Substring(vdirs.Path.Length)
                    ElseIf vdir = UCase(vpath(2)) Then
                        va(2) = 1
                        vva(2) = "\\" & Server & "\" & vdirs.Name & sharedir.Path.Substring(vdirs.Path.Length)
                    ElseIf vdir = UCase(vpath(3)) Then
                        va(3) = 1
                        vva(3) = "\\" & Server & "\" & vdirs.Name & sharedir.Path.Substring(vdirs.Path.Length)
                    ElseIf vdir = UCase(vpath(4)) Then
                        va(4) = 1
                        vva(4) = "\\" & Server & "\" & vdirs.Name & sharedir.Path.Substring(vdirs.Path.Length)
                    Else
                        Continue For
                    End If
                    Exit For
                Else
                    Continue For
                End If
            Next


            'get the true profileshare, in a roundabout way
            For Upper = 0 To 4
                ' Only one slot can be set because of the Exit For above, so this loop returns
                ' that slot's path, or Nothing when no slot was set.
                If va(Upper) = 1 Then
                    Find_Upper_Share = vva(Upper)
                    Exit For
                Else
                    Find_Upper_Share = Nothing
                End If
            Next

            ' The COM references are released on both the success and the error path.
            contain = Nothing
            vdirs = Nothing
            sharedir = Nothing

        Catch

            contain = Nothing
            vdirs = Nothing
            sharedir = Nothing

            ' A missing share, an unreachable server or any other error returns Nothing, which
            ' DeleteUser treats as a partial failure.
            Return Nothing

        End Try
    End Function
End Module
