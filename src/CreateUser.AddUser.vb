Imports System.Data.OleDb
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports System.IO
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Validator


Partial Module CreateUser


    ''' <summary>
    ''' Returns False when it stops before or while creating the account. That happens for a missing
    ''' selection, a blank name, a name rejected by Check_Name_Len or Check_Names, a clash with no
    ''' alternative format, an existing home folder during import, a declined prompt, or a directory
    ''' error. Once the account step is passed it returns True even if later steps failed. Those
    ''' failures show only in USER_ERROR, the STOP flags and the warning and error counters, so
    ''' callers must read those as well as the return value.
    ''' </summary>
    Function AddUser() As Boolean

        Dim strADUC_Home As String
        Dim strADUC_Profile As String
        ' True when random passwords are on and the SimplePassword preference is exactly "No"; it
        ' is passed to GeneratePassword as its second argument.
        Dim Complex_Password2 As Boolean
        Dim ctxDomain As PrincipalContext
        Dim deUser As DirectoryEntry
        Dim Ex_Version As Integer ' version of Exchange read from the server table
        Dim Create_Home As Boolean  'Create home dir
        Dim strHomeDirDrive As String
        Dim strHomePath As String
        Dim strHomeSharePoint As String
        Dim strLoginScript As String
        Dim strLogonHours As String
        Dim usrPrincipal As UserPrincipal
        ' Length for random passwords, read from the PasswordLength preference, which defaults to
        ' "8"; it is read only when RandomPassword is "Yes".
        Dim PASSWORD_LENGTH As Short
        Dim Create_Profile As Boolean
        Dim strProfilePath As String
        Dim strProfilePathV2 As String
        Dim strProfileSharePoint As String
        Dim Complex_Password As Boolean  'Generate random passwords
        Dim strShareHome As String
        Dim strShareProfile As String
        Dim SL As StreamWriter ' log file writer
        Dim MyDir As String
        ' Results of the two ShareExistingFolder calls. A share that is not attempted keeps the
        ' enum's default of 0, which the share section compares with NERR_Success, so a skipped
        ' share does not count as a failure.
        Dim Home_Share_Status As SharedFolder.NET_API_STATUS
        Dim Profile_Share_Status As SharedFolder.NET_API_STATUS
        Dim Create_Home_Share As Boolean
        Dim Create_Profile_Share As Boolean
        Dim strExchorg As String
        Dim strExchsvr As String
        Dim strExchsite As String
        Dim strExchStore As String
        Dim strNTSRV As String
        Dim Other_Server As String
        ' UserFlags value read from the WinNT user object. UF_SET is the same value with one flag
        ' bit ORed in before it is written back.
        Dim UF As Integer
        Dim UF_SET As Integer
        Dim TESTREG As Boolean
        Dim Profile_Exist As Boolean
        ' Pass counter shared by the CN, SamAccountName and UPN loops, each of which ends when it
        ' equals 50. A free name sets it to 50 directly. A clashing pass adds 1 at the top and 1
        ' at the bottom, so 25 clashing passes in a row also bring it to 50.
        Dim AddUser_EX As Int16
        ' Step outcome code. It is 1 after the account step or when a directory step fails, 2 when
        ' the directory section succeeds, and 3 before the run command. The directory section's
        ' final block treats 2 as success.
        Dim Create_Status As Short
        ' Result of User_Exist for the current candidate; any non-zero value is treated as a
        ' clash.
        Dim UserID_Exist As Short
        Dim PowerShell_Debug As Boolean
        Dim NEWSamAccountName As String
        ' Format used to build the SamAccountName when the import gave a CN but no user ID; it is
        ' read from the SetupID setting.
        Dim SetupID_Format As String
        ' Whether permissions were attempted on the home and profile folders. Together with retval
        ' and RET, these choose which permission outcome is shown.
        Dim Home_done As Boolean
        Dim Profile_done As Boolean

        Dim strLastname As String = ""
        Dim User_str As String = ""
        Dim strFirstName As String = ""
        Dim Profile_directory As String = ""  ' profile directory path with the user name
        Dim strProfileFullPath As String = "" ' UNC path of the profile directory
        Dim Profile_sharename As String = ""
        Dim Home_directory As String = ""     ' home directory path with the user name
        Dim strHomeFullPath As String = ""    ' UNC path of the home directory
        Dim Home_sharename As String = ""
        Dim PROFILE_VAR As String = ""
        Dim HOME_VAR As String = ""
        Dim DisplayName As String = ""
        Dim log_string As String = ""     ' String for logging Data
        Dim FullName As String = ""
        Dim User_Password As String = ""
        Dim Run_script As String = "" 'run script string
        ' SamAccountName candidate. It may come from the import, from the SamAccountName format or
        ' from NEWUSER. It is cleaned, cut to 20 characters and renamed on clashes before the
        ' account is created.
        Dim UserID As String = ""
        Dim objOU2 As String = ""
        Dim Check_Full_Name As String = ""
        Dim Check_Name_Service As String = ""
        Dim strOU As String = ""
        Dim Expires As String = ""
        Dim STR_TEMP As String = ""
        Dim log_file_string As String = ""     ' String for log file data
        ' CN candidate. It starts as NEWUSER and is cleaned and renamed until User_Exist finds no
        ' clash. It later becomes the principal's Name and part of the tree node key.
        Dim cn_Duplcate As String = ""
        Dim PowerShell_Cmd_Full As String = ""
        ' Stays empty, or is reset to Nothing, when the UPN format is unset or still holds an
        ' unresolved % token; the account is then created without a UPN.
        Dim UPN As String = "" 'UPN ACCOUNT NAME
        ' Put in place of %UserName% in every home and profile path and share name. The CNNAME
        ' preference chooses UserID or NEWUSER for it.
        Dim folderNameH As String = ""
        Dim NameFormat As String = ""
        Dim Base1 As String = ""
        Dim Base2 As String = ""
        Dim note As String = ""
        Dim GuidID As String = ""
        Dim Admin_Shares As String = ""
        Dim Server As String = ""
        Dim Sleep_Time As String = ""
        Dim PowerShell_Cmd As String = ""
        Dim UserOU As String = ""
        ' Set while reading the import row when a %CN% or %USERID% column holds a real value, one
        ' without %. These flags choose how the other name is derived.
        Dim cn_Checked As Boolean = False
        Dim Name_checked As Boolean = False
        ' Second profile path built from ProfilePathV2. Temp_Dir2 holds its admin-share UNC form,
        ' or Nothing when the template and account type give none.
        Dim Tem_PD As String = ""
        Dim Temp_Dir2 As String = ""
        Dim STR_LOGON_NAME As String = ""
        Dim Err_Text As String = ""
        ' Server that hosts the profile folder and share. It is the server row's ProfileServer
        ' when the ADUC profile path uses %ProfileServer% and that value is long enough; otherwise
        ' it is the NTSRV server.
        Dim ProfileServer As String = ""
        Dim Name_Len_OK As Boolean = False
        ' Records that the OU came from the template's OU variable rather than the form, so the
        ' log header can say so.
        Dim OU_USED As Boolean = False

        ' Reset the shared outcome flags first so that a result left by the previous user, for
        ' example during a batch import, cannot carry over into this one.
        Global_Variables.STOP_ON_ERROR = False
        Global_Variables.STOP_ON_WARNING = False

        ' Blank every step's status label and clear the orange highlights from an earlier failed
        ' attempt before the selections are checked again.
        Global_Variables.frmCreateUser.CreateDirs.Text = Nothing
        Global_Variables.frmCreateUser.Sharedirs.Text = Nothing
        Global_Variables.frmCreateUser.Security.Text = Nothing
        Global_Variables.frmCreateUser.UserAccount.Text = Nothing
        Global_Variables.frmCreateUser.MailAccount.Text = Nothing
        Global_Variables.frmCreateUser.ADDGROUPS.Text = Nothing
        Global_Variables.frmCreateUser.run.Text = Nothing
        Global_Variables.frmCreateUser.Highlighter1.SetHighlightColor(Global_Variables.frmCreateUser.strOU, eHighlightColor.None)
        Global_Variables.frmCreateUser.Highlighter1.SetHighlightColor(Global_Variables.frmCreateUser.NUSiteName, eHighlightColor.None)
        Global_Variables.frmCreateUser.Highlighter1.SetHighlightColor(Global_Variables.frmCreateUser.NUTemplate, eHighlightColor.None)
        Global_Variables.frmCreateUser.Highlighter1.SetHighlightColor(Global_Variables.frmCreateUser.Copy_user, eHighlightColor.None)
        Global_Variables.frmCreateUser.Refresh()
        ' Start at Green. No later step raises it back, so the final Select Case reports the worst
        ' level any step set.
        Global_Variables.USER_ERROR = ErrorLevel.Green

        Check_Full_Name = "0"
        Check_Name_Service = "0"
        TESTREG = False
        Profile_Exist = False
        Dim AltFormat_Tried As Boolean = False  ' set when the alternate name format has been used
        Base1 = Nothing
        Base2 = Nothing
        ' Empty the template variable list before reloading it, so variables from a previously
        ' selected template are not used. Without a template the list stays empty.
        VariableList.Clear()
        If Global_Variables.frmCreateUser.NUTemplate.Text.Length <> 0 Then
            Get_VariableList()
        End If
        ' GET OU FROM VARIABLE LIST
        Try
            ' The template's OU variable fills the OU box only when the box is empty, so an OU
            ' chosen by hand is kept.
            If Global_Variables.frmCreateUser.strOU.Text.Length = 0 And Global_Variables.frmCreateUser.NUTemplate.Text.Length <> 0 Then
                UserOU = ""
                UserOU = Get_Variable("OU")
                If UserOU <> "" Then
                    Global_Variables.frmCreateUser.strOU.Text = UserOU
                    OU_USED = True
                End If
            End If
        Catch ex As Exception
            ' Exceptions in these preparation blocks are swallowed. They are shown only in
            ' debugging mode, and processing continues with whatever values had been set.
            If Global_Variables.Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error Getting OU variable")
            End If
        End Try
        'CHECK TO SEE IF EVERTHING IS SELECTECTED TO CREATE THE USER

        Try
            ' WinNT mode needs a resolved domain name plus a template and a server. No OU is
            ' checked here because the WinNT branch creates the account directly under the domain.
            If Global_Variables.Domain_Mode = Domain_Type.DOMAIN_WinNT Then
                If Global_Variables.WinNTDomainName = "" Then
                    Global_Variables.retval = DevComponents.DotNetBar.MessageBoxEx.Show("Unable to connect to the Domain" + vbNewLine + "Make sure DNS settings are correct and" + vbNewLine + " a Domain controller is online", "Domain Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' A missing domain connection sets STOP_ON_ERROR, whereas the
                    ' missing-selection cases below set only STOP_ON_WARNING.
                    Global_Variables.STOP_ON_ERROR = True
                    Return False
                ElseIf Global_Variables.frmCreateUser.NUTemplate.Text.Length = 0 Or Global_Variables.frmCreateUser.NUSiteName.Text.Length = 0 Then
                    If Global_Variables.frmCreateUser.NUTemplate.Text.Length = 0 Then 'IF the template textbox is empty then highlight the select template box
                        Global_Variables.frmCreateUser.Highlighter1.SetHighlightColor(Global_Variables.frmCreateUser.NUTemplate, eHighlightColor.Orange)
                    End If
                    If Global_Variables.frmCreateUser.NUSiteName.Text.Length = 0 Then 'IF the server textbox is empty then highlight the select server box
                        Global_Variables.frmCreateUser.Highlighter1.SetHighlightColor(Global_Variables.frmCreateUser.NUSiteName, eHighlightColor.Orange)
                    End If
                    ' Every missing selection is highlighted before the single message box, so the
                    ' operator sees all the gaps together.
                    Global_Variables.RET = DevComponents.DotNetBar.MessageBoxEx.Show("To create a user you must select a Template" + vbNewLine + "and a Server from the dropdown lists", "Template or Server not selected", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Global_Variables.STOP_ON_WARNING = True
                    Return False
                End If
            Else ' IF  the domain is 2k add
                ' For AD modes the OU is required only when a user account is to be created, so
                ' runs that only make folders can proceed without one.
                If Global_Variables.frmCreateUser.NUTemplate.Text.Length = 0 Or Global_Variables.frmCreateUser.NUSiteName.Text.Length = 0 Or (Global_Variables.frmCreateUser.strOU.Text.Length = 0 And Global_Variables.frmCreateUser.Create_User_Account.Checked = True) Then
                    Global_Variables.STOP_ON_WARNING = True
                    If Global_Variables.frmCreateUser.NUTemplate.Text.Length = 0 Then 'IF the template textbox is empty then highlight the select template box
                        Global_Variables.frmCreateUser.Highlighter1.SetHighlightColor(Global_Variables.frmCreateUser.NUTemplate, eHighlightColor.Orange)
                    End If
                    If Global_Variables.frmCreateUser.NUSiteName.Text.Length = 0 Then 'IF the Server NUSitename textbox is empty then highlight the select server box
                        Global_Variables.frmCreateUser.Highlighter1.SetHighlightColor(Global_Variables.frmCreateUser.NUSiteName, eHighlightColor.Orange)
                    End If
                    If Global_Variables.frmCreateUser.strOU.Text.Length = 0 Then 'IF the OU textbox is empty then highlight the OU box
                        Global_Variables.frmCreateUser.Highlighter1.SetHighlightColor(Global_Variables.frmCreateUser.strOU, eHighlightColor.Orange)
                    End If
                    Global_Variables.RET = DevComponents.DotNetBar.MessageBoxEx.Show("To create a user you must select a Template,Server" + vbNewLine + "and an OU on the 'Create User' pane", "Template,Server or selection not selected", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Return False
                ElseIf Global_Variables.frmCreateUser.Copy_user.Checked = True And UserIsSelected() = False Then ' copy user is true but not user selected
                    Global_Variables.STOP_ON_WARNING = True
                    Global_Variables.frmCreateUser.Highlighter1.SetHighlightColor(Global_Variables.frmCreateUser.Copy_user, eHighlightColor.Orange)
                    Global_Variables.RET = DevComponents.DotNetBar.MessageBoxEx.Show("You must select a User in the treeview to create this user" + vbNewLine + "or turn off the copy user function.", "Copy User", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Return False
                End If

            End If
            ' Second copy-user check, for WinNT mode. It is made only when some tree node is
            ' selected; with no selected node it is skipped.
            If IsNothing(Global_Variables.frmTreeView.TreeView1.SelectedNode) = False Then
                If Global_Variables.Domain_Mode = Domain_Type.DOMAIN_WinNT And UserIsSelected() = False And Global_Variables.frmCreateUser.Copy_user.Checked = True Then
                    Global_Variables.retval = DevComponents.DotNetBar.MessageBoxEx.Show("You must select a User in the treeview to create this user" + vbNewLine + "or turn off the copy user function.", "Can't Create User", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
            End If
            ' Switch to the wait cursor and show the first progress step before the slower
            ' directory lookups begin.
            Global_Variables.frmCreateUser.Cursor = Cursors.WaitCursor
            Global_Variables.frmCreateUser.ProgressBar1.Value = 0
            Global_Variables.frmCreateUser.ProgressBar1.Value = 5
            Global_Variables.frmCreateUser.Progress.Text = "Initalizing..."
            Global_Variables.frmCreateUser.Progress.Refresh()
            frmMain.Instance.Refresh()      'STATUS BAR AT BOTTOM OF FORM
        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error checking if templates and server are selected")
            End If
        End Try
        ' GETTING UserID CAN BE DONE FROM THE IMPORT SCREEN OR TAKEN FROM THE FORM

        Try
            '=================================
            'THIS CODE BLOCK GETS THE VALUE FOR THE USERID AND USES IT TO CREATE THE CN NAME
            '=================================

            If Global_Variables.ImportUser = True Then  'Get User ID from import is importing a user
                ' Scan the import row's columns starting at index 1, so column 0 is never read. A
                ' %USERID% or %CN% column counts only if its value contains no %; a value that
                ' still holds a token is ignored.
                For i As Short = 1 To Global_Variables.frmImportUsers.DataGridView1.ColumnCount - 1
                    If Global_Variables.frmImportUsers.DataGridView1.Columns(i).HeaderText = "%USERID%" Then 'get User ID info
                        ' Current_Import_Record picks the grid row this call imports. The same
                        ' index is used later for the UPN columns and the password column.
                        User_str = Global_Variables.frmImportUsers.DataGridView1.Rows(Global_Variables.Current_Import_Record).Cells(i).Value
                        If InStr(1, User_str, "%", CompareMethod.Text) = 0 Then
                            UserID = User_str
                            Name_checked = True
                        End If
                    End If
                    If Global_Variables.frmImportUsers.DataGridView1.Columns(i).HeaderText = "%CN%" Then 'get cn
                        User_str = Global_Variables.frmImportUsers.DataGridView1.Rows(Global_Variables.Current_Import_Record).Cells(i).Value
                        If InStr(1, User_str, "%", CompareMethod.Text) = 0 Then
                            ' An imported CN goes straight into NEWUSER, the name the CN checks
                            ' start from.
                            NEWUSER = User_str
                            cn_Checked = True
                        End If

                    End If
                Next

                ' Only a user ID was imported. With no SetupID format, the user ID doubles as the
                ' CN and is shown in the box; with a format, the CN comes from the box text and is
                ' formatted below.
                If Name_checked = True And cn_Checked = False Then
                    NameFormat = XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "SetupID")
                    If NameFormat = vbNullString Then
                        NEWUSER = UserID
                        Global_Variables.frmCreateUser.UserID_Box.Text = NEWUSER
                    Else
                        NEWUSER = Global_Variables.frmCreateUser.UserID_Box.Text
                    End If
                Else
                    NEWUSER = Global_Variables.frmCreateUser.UserID_Box.Text
                End If
            Else
                NEWUSER = Global_Variables.frmCreateUser.UserID_Box.Text
            End If

            ' A box value containing % is a pattern. Template variables are filled first, then
            ' UserNameFormat.UserName receives the trimmed first, middle and last names. The
            ' result replaces both the box text and NEWUSER.
            If NEWUSER.Contains("%") = True Then ' if % in name need to change the name text portion
                NEWUSER = Replace_Variables(Global_Variables.frmCreateUser.UserID_Box.Text)

                'CHANGE XML VALUES TO VALUE FROM FORM
                Global_Variables.frmCreateUser.UserID_Box.Text = (UserNameFormat.UserName(NEWUSER, Trim(Global_Variables.frmCreateUser.strFirst.Text), Trim(Global_Variables.frmCreateUser.strMiddle.Text), Trim(Global_Variables.frmCreateUser.strLast.Text)))
                NEWUSER = Global_Variables.frmCreateUser.UserID_Box.Text
            End If
            ' check if name was created from fields then create a SamAccount name
            If cn_Checked = True And Name_checked = False Then
                ' Imported CN without a user ID: the SamAccountName is built from the SetupID
                ' format, with variables filled and the trimmed name fields passed in.
                SetupID_Format = XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "SetupID")
                SetupID_Format = Replace_Variables(SetupID_Format)
                UserID = (UserNameFormat.UserName(SetupID_Format, Trim(Global_Variables.frmCreateUser.strFirst.Text), Trim(Global_Variables.frmCreateUser.strMiddle.Text), Trim(Global_Variables.frmCreateUser.strLast.Text)))
            End If
        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error Getting UserID")
            End If
        End Try
        ' =============================================
        ' COMPLEX PASSWORD GENERATION CODE 

        RET = False
        AddUser_EX = 0
        Try ' errot checking
            ' GET SETTINGS FOR GENERATE RANDOM PASSWORDS AND GET THE LENGTH OF THE PASSWORD
            Temp_String = XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "RandomPassword", "No")
            ' RandomPassword must equal "Yes" exactly; any other spelling leaves random passwords
            ' off. A non-numeric PasswordLength makes CShort throw, which lands in the Catch with
            ' Complex_Password already True.
            If Temp_String = "Yes" Then ' find out if random passwords are used if=yes then read password length
                Complex_Password = True
                Temp_String = XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "PasswordLength", "8")
                PASSWORD_LENGTH = CShort(Temp_String)
                ' CHECK TO SEE IF SIMPLE PASSWORDS ARE TURNED ON
                Temp_String = XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "SimplePassword", "No") 'check to see if setting simple passwords is on
                If Temp_String = "No" Then ' simple passwords are off so complex passwords are created
                    Complex_Password2 = True
                Else ' simple passwords are on
                    Complex_Password2 = False
                End If
            Else
                Complex_Password = False
            End If
        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error Getting Rnd Password")
            End If
        End Try

        ' =======================================
        ' CREATE NEW USER NAME
        ' ======================================
        Try  ' error checking
            ' Build the SamAccountName from its format only outside WinNT and only when no CN came
            ' from the import. When the format is set, it replaces any user ID read from the
            ' import.
            If Global_Variables.Domain_Mode <> Domain_Type.DOMAIN_WinNT And cn_Checked = False Then ' if mode is not WinNT then create new username
                ' CREATE UESR NAME
                NameFormat = XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "SamAccountName")
                If Not NameFormat = vbNullString Then
                    ' replace any variables
                    NameFormat = Replace_Variables(NameFormat)
                    '================================
                    'CREATE SAMACCOUNT NAME
                    '================================
                    User_str = UserNameFormat.UserName(NameFormat, Global_Variables.frmCreateUser.strFirst.Text, Global_Variables.frmCreateUser.strMiddle.Text, Global_Variables.frmCreateUser.strLast.Text)
                    ' %Domain% is filled before the check for leftovers, so only other tokens
                    ' trigger the second round of variable substitution and formatting with the
                    ' trimmed names.
                    User_str = FRString(User_str, "%Domain%", strDomain)
                    If User_str.Contains("%") = True Then
                        User_str = Replace_Variables(User_str)
                        User_str = UserNameFormat.UserName(User_str, Trim(Global_Variables.frmCreateUser.strFirst.Text), Trim(Global_Variables.frmCreateUser.strMiddle.Text), Trim(Global_Variables.frmCreateUser.strLast.Text))
                    End If
                    UserID = User_str
                Else
                    ' Without a SamAccountName format, the CN doubles as the SamAccountName.
                    UserID = NEWUSER
                End If
            End If
        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error Getting SamAccountName")
            End If
        End Try
        ' =============================================
        ' PRINT LOG HEADERS AND SETTINGS
        ' ============================================
        Try
            ' The log is opened in append mode, so each user's block follows the previous one in
            ' the same file, separated by the line of stars.
            If Global_Variables.Logging <> Logging_Mode.None Then
                ' open a log file to write the info
                SL = New StreamWriter(Global_Variables.LOG_Path + Global_Variables.LOG_FILE, True)
                SL.WriteLine("**************************************************************")

                ' log info for current administrator
                SL.WriteLine(Today & " " & TimeOfDay & " " & "User:" & Environ("USERNAME"))

                ' ***********************************
                ' Print headers and settings
                ' ***********************************

                SL.WriteLine(Today & " " & TimeOfDay & " " & "Creating Account:" & NEWUSER) ' print the startup info into the log file
                If UserID.Length <> 0 Then
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "SAMAccountName:" & UserID) ' print the startup info into the log file
                End If
                SL.WriteLine(Today & " " & TimeOfDay & " " & "Server: " & Global_Variables.frmCreateUser.NUSiteName.Text)
                SL.WriteLine(Today & " " & TimeOfDay & " " & "Template: " & Global_Variables.frmCreateUser.NUTemplate.Text)

                ' SelectedIndex -1 means no account type is chosen; the account-type lookup later
                ' uses the same test.
                If Global_Variables.frmCreateUser.CUTemplates.SelectedIndex <> -1 Then
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "AccountType: " & Global_Variables.frmCreateUser.CUTemplates.Text)
                End If

                If Global_Variables.ImportUser = True Then
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "ImportUser: True")
                End If
                If Complex_Password = True Then
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Random passwords: True")
                End If

                If OU_USED = True Then
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Template OU Used: " & Global_Variables.frmCreateUser.strOU.Text)
                End If
                ' Debug mode also writes the import header row and the current row as comma lists,
                ' and every name format from the XML file, with "Not Set:" for missing ones.
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    If Global_Variables.ImportUser = True Then
                        Temp_String = ""
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Importing User")

                        ' NameFormat serves here as a buffer for the row's values. It is read
                        ' again from XML before any later use, so the buffer content does not leak
                        ' into naming.
                        For i As Short = 1 To Global_Variables.frmImportUsers.DataGridView1.ColumnCount - 1
                            Temp_String = Temp_String & Global_Variables.frmImportUsers.DataGridView1.Columns(i).HeaderText & ","
                            NameFormat = NameFormat & Global_Variables.frmImportUsers.DataGridView1.CurrentRow.Cells(i).Value & ","
                        Next
                        SL.WriteLine(Today & " " & TimeOfDay & " " & Temp_String)
                        SL.WriteLine(Today & " " & TimeOfDay & " " & NameFormat)

                    End If
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "====================================")
                    If Complex_Password = True Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Random passwords: True")
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Password length:" & PASSWORD_LENGTH)
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Complex Password:" & Complex_Password2)
                    End If
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "xml file Values:")
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "SamAccountName XML:" & XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "SamAccountName", "Not Set:"))
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "ALT SamAccountName XML:" & XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "AltSamAccountName", "Not Set:"))
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "SetupID (CN) XML:" & XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "SetupID", "Not Set:"))
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Alt SetupID (CN) XML:" & XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "AltSetupID", "Not Set:"))
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "UPN XML:" & XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "UPN", "Not Set:"))
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "ALT UPN XML:" & XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "AltUPN", "Not Set:"))
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Display Name XML:" & XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "DisplayName", "Not Set:"))
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "====================================")

                End If
            End If
        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error opening log File")
            End If
        End Try

        ' checks to see if there is a problem with the SamAccount Name

        Try

            ' An empty SamAccountName falls back to the CN. Only an empty CN stops the run, since
            ' the account would have no name at all.
            If UserID.Length = 0 Then UserID = NEWUSER
            If NEWUSER.Length = 0 Then
                If Global_Variables.Logging <> Logging_Mode.None Then
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Error - No User name defined")
                End If
                LogFile.LOG_TAB("RED", "User not created - User Name blank ")
                Global_Variables.frmCreateUser.ProgressBar1.Value = 5
                Global_Variables.frmCreateUser.Progress.Text = ("User Name Error")
                Global_Variables.frmCreateUser.Cursor = Cursors.Default
                If Global_Variables.Logging <> Logging_Mode.None Then
                    SL.Close()
                End If
                Global_Variables.STOP_ON_ERROR = True
                If Global_Variables.ImportUser = True Then
                    ' During import, LogFile.WriteErrorLog is given NextLine so the failure is
                    ' recorded for this row; the same call appears on each later import failure
                    ' path.
                    LogFile.WriteErrorLog(NextLine)
                End If
                Return False
            End If
        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error Checking SamAccountName - Exists")
            End If
        End Try

        '=========================
        'CHECK CN Name
        '=========================
        If Global_Variables.frmCreateUser.Create_User_Account.Checked = True Then
            ' The whole name-checking stage runs only when an account is to be created. Characters
            ' listed under ChrsToRemoveSAMAccountName are removed before the length check, so they
            ' do not count toward the limit.
            Try ' error checking
                ' Remove non allowed chars
                UserID = Check_Name.RemoveChrs(UserID, "ChrsToRemoveSAMAccountName", SL)

                ' Check_Name_Len decides whether the name is acceptable; a False result closes the
                ' log and ends the run.
                Name_Len_OK = Check_Name_Len(UserID, SL)
                If Name_Len_OK = False Then
                    If Global_Variables.Logging <> Logging_Mode.None Then
                        SL.Close()
                    End If
                    Return False
                End If
                'check to see what length the samaccountname should be if > 20 trim the length
                If UserID.Length > 20 Then
                    ' SamAccountNames are limited to 20 characters, so the name is cut to its
                    ' first 20. Example: a 23-character name loses its last 3.
                    UserID = UserID.Substring(0, 20)
                End If


                Global_Variables.frmCreateUser.Progress.Text = ""
                Global_Variables.frmCreateUser.Progress.Text = ("Checking for duplicate names...")
                Global_Variables.frmCreateUser.Progress.Refresh()
                frmMain.Instance.Refresh()      'STATUS BAR AT BOTTOM OF FORM
                ' The CN search starts from NEWUSER. From here on cn_Duplcate carries the accepted
                ' CN through account creation and the tree-view update.
                cn_Duplcate = NEWUSER
                Global_Variables.Inc_number = False 'variable that gets reset if inc name is used becuase a name already exists
                ' WinNT has no separate CN, so the CN loop runs only in AD modes.
                If Global_Variables.Domain_Mode <> Domain_Type.DOMAIN_WinNT Then
                    '===============================
                    'Check cn name
                    '===============================
                    Do ' begin check user loop
                        ' Each pass cleans the candidate, checks its characters and looks it up.
                        ' It then either accepts the name by setting the counter to 50, builds the
                        ' next candidate, or ends the run.
                        AddUser_EX = AddUser_EX + 1
                        Err_Text = "Checking Invalid Chars"
                        cn_Duplcate = Check_Name.RemoveChrs(cn_Duplcate, "ChrsToRemoveCNName", SL)
                        ' Check_Names returns the literal "INVAILD_CHAR" when it rejects the name;
                        ' any other return value is the name to continue with.
                        cn_Duplcate = Check_Name.Check_Names(cn_Duplcate, False, SL)
                        ' A rejected CN ends the run before anything is written to the directory,
                        ' and the failure counts as a stop-on-error.
                        If cn_Duplcate = "INVAILD_CHAR" Then
                            Beep()
                            frmMain.Instance.lbStatus.Text = "Invalid Char in name."
                            Global_Variables.frmCreateUser.ProgressBar1.Value = 0
                            Global_Variables.frmCreateUser.Progress.Text = Nothing
                            Global_Variables.frmCreateUser.Progress.Refresh()
                            ' WRITE TO LOG FILE IF NEEDED
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.Close()
                            End If
                            If Global_Variables.ImportUser = True Then
                                Err_Text = "Writing Import Log file"
                                LogFile.WriteErrorLog(NextLine)
                            End If
                            frmMain.Instance.Cursor = Cursors.Default 'CHANGE CURSOR BACK TO A NORMAL ARROW
                            LogFile.LOG_TAB("RED", "Invalid Char in user name: " & cn_Duplcate)
                            Global_Variables.STOP_ON_ERROR = True
                            Return False
                        End If
                        If Global_Variables.Logging = Logging_Mode.debugging Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Checking if CN name Exists: " & cn_Duplcate)
                        End If
                        Err_Text = "Checking cn Name"
                        cn_Duplcate = Check_Name.RemoveChrs(cn_Duplcate, "ChrsToRemoveCNName", SL) ' REMOVE BAD CHARS
                        '===========================
                        'check to see if the cn name exists
                        '===========================
                        UserID_Exist = User_Exist(cn_Duplcate, "cn", inc)
                        ' A non-zero User_Exist result for the cn attribute is a clash, and the
                        ' SetupID format decides the next candidate. If that format has %n%, %nn%
                        ' or %nnn%, inc is raised and the same format rebuilt; between passes inc
                        ' is the only value that changes, so the new name is expected to differ
                        ' through it.
                        If UserID_Exist <> 0 Then ' the cn name already exists

                            NameFormat = XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "SetupID")

                            NameFormat = Replace_Variables(NameFormat)
                            ' if the cn name exists then check to see if the xml file uses inc letters or numbers.
                            ' if inc variables are set then the cn name is incremented
                            If InStr(NameFormat, "%n%") <> 0 Or InStr(NameFormat, "%nn%") <> 0 Or InStr(NameFormat, "%nnn%") <> 0 Then
                                ' Example: a first clash raises inc by one and the format is
                                ' rebuilt. If that name is also taken, the next pass raises inc
                                ' again, until a free name is found or the pass counter reaches
                                ' 50.
                                inc = inc + 1
                                '  WRITE THE INFO TO THE LOG FILE
                                If Global_Variables.Logging <> Logging_Mode.None Then
                                    SL.WriteLine(Today & " " & TimeOfDay & " " & "User ID " & Global_Variables.frmCreateUser.UserID_Box.Text & " already exists")
                                End If
                                cn_Duplcate = (UserNameFormat.UserName(NameFormat, Global_Variables.frmCreateUser.strFirst.Text, Global_Variables.frmCreateUser.strMiddle.Text, Global_Variables.frmCreateUser.strLast.Text))
                            Else ' if cn name exists then try the alt cn name
                                ' Without numbering tokens the AltSetupID format is tried instead.
                                ' If that format has numbering tokens, it is retried with a higher
                                ' inc on every pass. If not, AltFormat_Tried makes it a one-time
                                ' attempt, and a second clash ends the run.
                                NameFormat = XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "AltSetupID")
                                If NameFormat <> vbNullString And AltFormat_Tried = False Then
                                    NameFormat = Replace_Variables(NameFormat)
                                    If InStr(NameFormat, "%n%") <> 0 Or InStr(NameFormat, "%nn%") <> 0 Or InStr(NameFormat, "%nnn%") <> 0 Then
                                        inc = inc + 1
                                    Else
                                        AltFormat_Tried = True
                                    End If
                                    If Global_Variables.Logging <> Logging_Mode.None Then
                                        SL.WriteLine(Today & " " & TimeOfDay & " " & "User ID " & cn_Duplcate & " already exists")
                                    End If
                                    cn_Duplcate = UserNameFormat.UserName(NameFormat, Global_Variables.frmCreateUser.strFirst.Text, Global_Variables.frmCreateUser.strMiddle.Text, Global_Variables.frmCreateUser.strLast.Text)
                                Else 'no alternate name can be used so the user must change the name
                                    Beep()
                                    If Global_Variables.Logging <> Logging_Mode.None Then
                                        SL.WriteLine(Today & " " & TimeOfDay & " " & "CN name " & cn_Duplcate & " already exists")
                                    End If
                                    ' The message box is skipped during import so a batch does not
                                    ' wait for input; the row goes to the error log instead.
                                    If Global_Variables.ImportUser <> True Then
                                        RET = DevComponents.DotNetBar.MessageBoxEx.Show("Can't contine." + vbNewLine + "Active Directory CN name exists " + cn_Duplcate, "ActiveDirectory Directory Name Exists", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                                    End If
                                    If Global_Variables.Logging <> Logging_Mode.None Then
                                        SL.Close()
                                    End If
                                    Global_Variables.frmCreateUser.ProgressBar1.Value = 0
                                    Global_Variables.frmCreateUser.Progress.Text = Nothing
                                    Global_Variables.frmCreateUser.Progress.Refresh()
                                    Global_Variables.frmCreateUser.Cursor = Cursors.Default 'CHANGE CURSOR BACK TO A NORMAL ARROW
                                    If Global_Variables.ImportUser = True Then
                                        LogFile.WriteErrorLog(NextLine)
                                    End If
                                    Global_Variables.STOP_ON_ERROR = True ' set stop on error to on
                                    USERERROR = USERERROR + 1 ' add to the user error count so that the error is passed back to the createnewuser function
                                    Return False
                                End If
                            End If
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "Changing CN to " & cn_Duplcate)
                            End If
                            AddUser_EX = AddUser_EX + 1 ' add 1 so that the loop runs again
                        Else ' the user does not exist so set AddUser_EX to 50 to stop the loop
                            AddUser_EX = 50
                        End If
                    Loop Until AddUser_EX = 50
                End If
                '===============================
                'CHECK SAMAccountNAME
                '===============================
                Global_Variables.Inc_number = False
                ' AltFormat_Tried and the counter are reset here. Otherwise an alternate CN used
                ' above would block the alternate SamAccountName.
                AltFormat_Tried = False
                ' Start the SamAccountName loop's pass counter from zero again, because the CN
                ' loop left it at 50.
                AddUser_EX = 0
                Do ' Begin loop if names exist and use ALTID  Loop 1
                    AddUser_EX = AddUser_EX + 1
                    ' In WinNT mode the length check and 20-character cut happen inside the loop,
                    ' so a renamed candidate is measured again on every pass.
                    If Global_Variables.Domain_Mode = Domain_Type.DOMAIN_WinNT Then
                        Err_Text = "Checking SamAccountName - WinNT"
                        Name_Len_OK = Check_Name_Len(UserID, SL)
                        If Name_Len_OK = False Then ' if name is > 20 chars then exit
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.Close()
                            End If
                            Return False
                        End If
                        'check to see what length the samaccountname should be if > 20 trim the length
                        If UserID.Length > 20 Then
                            UserID = UserID.Substring(0, 20)
                        End If
                    End If
                    Err_Text = "Checking SamAccountName"
                    ' Here True is passed as the second argument, whereas the CN check passes
                    ' False. The same "INVAILD_CHAR" return marks a rejected name.
                    UserID = Check_Name.Check_Names(UserID, True, SL)

                    ' A rejected SamAccountName also stops the run and adds to the user error
                    ' count.
                    If UserID = "INVAILD_CHAR" Then
                        frmMain.Instance.lbStatus.Text = "Invalid Char in name."
                        Global_Variables.frmCreateUser.ProgressBar1.Value = 0
                        Global_Variables.frmCreateUser.Progress.Text = Nothing
                        Global_Variables.frmCreateUser.Progress.Refresh()
                        If Global_Variables.Logging <> Logging_Mode.None Then
                            SL.Close()
                        End If
                        Global_Variables.frmCreateUser.Cursor = Cursors.Default
                        If Global_Variables.ImportUser = True Then
                            LogFile.WriteErrorLog(NextLine)
                        End If
                        LogFile.LOG_TAB("RED", "Invalid Char in SamAccountName")
                        Global_Variables.STOP_ON_ERROR = True
                        USERERROR = USERERROR + 1
                        Return False
                    End If

                    If Global_Variables.Logging = Logging_Mode.debugging Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Checking If SamAccountName Exists: " & UserID)
                    End If
                    Err_Text = "Checking SamAccountName Exists"
                    ' User_Exist now checks the SamAccountName attribute, with the same shared
                    ' inc.
                    UserID_Exist = User_Exist(UserID, "SamAccountName", inc)
                    If UserID_Exist <> 0 Then
                        ' On a clash, a numbering token in the SamAccountName format makes the
                        ' code raise inc, rebuild the name from the form's name fields, and remove
                        ' the disallowed characters again.
                        NameFormat = XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "SamAccountName")
                        NameFormat = Replace_Variables(NameFormat)
                        If InStr(NameFormat, "%n%") <> 0 Or InStr(NameFormat, "%nn%") <> 0 Or InStr(NameFormat, "%nnn%") <> 0 Then
                            inc = inc + 1
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "User ID " & Global_Variables.frmCreateUser.UserID_Box.Text & " already exists")
                            End If
                            UserID = (UserNameFormat.UserName(NameFormat, Global_Variables.frmCreateUser.strFirst.Text, Global_Variables.frmCreateUser.strMiddle.Text, Global_Variables.frmCreateUser.strLast.Text))
                            UserID = Check_Name.RemoveChrs(UserID, "ChrsToRemoveSAMAccountName", SL)
                            ' Over 20 characters, the name is cut so the counter still fits at the
                            ' end. Example: inc = 3 keeps the first 19 characters and appends "3";
                            ' inc = 12 keeps 18 and appends "12"; both give 20 characters.
                            If UserID.Length > 20 Then
                                UserID = UserID.Substring(0, (20 - CStr(inc).Length)) & inc
                            End If

                        Else
                            ' DO ALT NAMING CONVENTION
                            NameFormat = XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "AltSamAccountName")
                            ' Without a numbering token in the main format, the AltSamAccountName
                            ' format supplies the next candidate. A numbering token in it is
                            ' retried with a higher inc, while a format without one is tried once.
                            NameFormat = Replace_Variables(NameFormat)
                            ' AltFormat_Tried lets an alternate format without numbering tokens be
                            ' tried once; a second clash ends the run.
                            If NameFormat <> vbNullString And AltFormat_Tried = False Then ' check if ALT NAME format is not null
                                'DO INC CODE
                                NameFormat = Replace_Variables(NameFormat)
                                If InStr(NameFormat, "%n%") <> 0 Or InStr(NameFormat, "%nn%") <> 0 Or InStr(NameFormat, "%nnn%") <> 0 Then
                                    inc = inc + 1
                                Else ' if new different name is created then set AltFormat_Tried to true so that it does not loop twice
                                    AltFormat_Tried = True
                                End If
                                If Global_Variables.Logging <> Logging_Mode.None Then 'write to log that a new name was found
                                    SL.WriteLine(Today & " " & TimeOfDay & " " & "User ID " & UserID & " already exists")
                                End If
                                UserID = UserNameFormat.UserName(NameFormat, Global_Variables.frmCreateUser.strFirst.Text, Global_Variables.frmCreateUser.strMiddle.Text, Global_Variables.frmCreateUser.strLast.Text)
                                UserID = Check_Name.RemoveChrs(UserID, "ChrsToRemoveSAMAccountName", SL)
                                ' Same 20-character cut with the counter appended as above.
                                If UserID.Length > 20 Then
                                    UserID = UserID.Substring(0, (20 - CStr(inc).Length)) & inc
                                End If
                            Else ' no incremental info to change name .. then UserID exists
                                ' No usable alternative is left, either because AltSamAccountName
                                ' is empty or because the one-time alternate also clashed. The run
                                ' ends as a user error.
                                If Global_Variables.Logging <> Logging_Mode.None Then
                                    SL.WriteLine(Today & " " & TimeOfDay & " " & "SamAcountName exists: " & UserID)
                                End If
                                If Global_Variables.Logging <> Logging_Mode.None Then
                                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Account not created")
                                End If
                                If Global_Variables.ImportUser <> True Then
                                    ' Interactive runs show the clash; imports skip the dialog and
                                    ' write the row to the error log.
                                    RET = DevComponents.DotNetBar.MessageBoxEx.Show("Active Directory name exists." + vbNewLine + "Active Directory SamAccountName exists " + UserID, "Create User", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                                End If

                                If Global_Variables.Logging <> Logging_Mode.None Then
                                    SL.Close()
                                End If
                                Global_Variables.frmCreateUser.ProgressBar1.Value = 0
                                Global_Variables.frmCreateUser.Progress.Text = Nothing
                                Global_Variables.frmCreateUser.Progress.Refresh()
                                Global_Variables.frmCreateUser.Cursor = Cursors.Default 'CHANGE CURSOR BACK TO A NORMAL ARROW
                                If Global_Variables.ImportUser = True Then
                                    LogFile.WriteErrorLog(NextLine)
                                End If
                                Global_Variables.STOP_ON_ERROR = True
                                USERERROR = USERERROR + 1
                                Return False
                            End If
                        End If
                        If Global_Variables.Logging <> Logging_Mode.None Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Changing SamAccountName to " & UserID)
                        End If

                        If Global_Variables.Domain_Mode = Domain_Type.DOMAIN_WinNT Then
                            NEWUSER = UserID
                        End If
                        ' After a rename, NEWUSER follows the new SamAccountName in both modes.
                        ' The AD CN stays in cn_Duplcate, so the two can differ from here on.
                        NEWUSER = UserID
                        AddUser_EX = AddUser_EX + 1
                    Else ' the user does not exist so set AddUser_EX to 50 to stop the loop
                        AddUser_EX = 50
                    End If
                Loop Until AddUser_EX = 50
                ' Clear the alternate flag once more so the UPN gets its own single alternate
                ' attempt.
                Global_Variables.Inc_number = False
                AltFormat_Tried = False
                ' =======================================
                ' CREATE UPN NAME
                ' ======================================

                If Global_Variables.Domain_Mode <> Domain_Type.DOMAIN_WinNT Then
                    Err_Text = "Getting UPN Name"
                    ' The UPN is built from the UPN format with variables and the form's names,
                    ' and %Domain% becomes strDomain. During import, every column header in it is
                    ' then replaced by that row's value.
                    NameFormat = XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "UPN")
                    ' IF user name has variables then put them in the string
                    NameFormat = Replace_Variables(NameFormat)
                    'create standard UPN name

                    If NameFormat <> vbNullString Then
                        User_str = UserNameFormat.UserName(NameFormat, Global_Variables.frmCreateUser.strFirst.Text, Global_Variables.frmCreateUser.strMiddle.Text, Global_Variables.frmCreateUser.strLast.Text)
                        User_str = FRString(User_str, "%Domain%", strDomain)
                        ' Import columns are matched by header text. Example: a header
                        ' %Department% used in the UPN format takes the current row's cell value.
                        If ImportUser = True Then
                            'CHECK UPN FOR ANY FIELDS
                            For i As Short = 1 To frmImportUsers.DataGridView1.ColumnCount - 1
                                User_str = FRString(User_str, frmImportUsers.DataGridView1.Columns(i).HeaderText, frmImportUsers.DataGridView1.Rows(Current_Import_Record).Cells(i).Value)
                            Next
                        End If
                        ' IF FIELDS REMAIN IN UPN THEN RESET THE UPN TO NOTHING
                        If InStr(1, User_str, "%", CompareMethod.Text) = 0 Then
                            ' Reached only when no % is left. Any remaining % means a token had no
                            ' value, and then no UPN is set rather than one containing a literal
                            ' token.
                            User_str = Check_Name.RemoveChrs(User_str, "ChrsToRemoveUPN", SL)
                            UPN = User_str
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "UPN: " & UPN)
                            End If
                        Else
                            UPN = Nothing
                        End If

                    End If

                    ' In VB a string compared with Nothing is compared as an empty string, so an
                    ' empty UPN also skips the uniqueness loop.
                    If UPN <> Nothing Then
                        Err_Text = "Checking UPN Name"
                        ' The UPN loop uses the same pass counter and 50 sentinel as the name
                        ' loops above.
                        AddUser_EX = 0
                        Do ' Begin loop if names exist and use ALTID  Loop 1
                            AddUser_EX = AddUser_EX + 1
                            If Global_Variables.Logging = Logging_Mode.debugging Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "Checking If UPN Exists: " & UPN)
                            End If

                            ' Check the userPrincipalName attribute for the candidate.
                            UserID_Exist = User_Exist(UPN, "UserPrincipalName", inc)
                            If UserID_Exist <> 0 Then
                                ' NameFormat still holds the substituted UPN format here, so a
                                ' numbering token in it drives the rebuild. %Domain% and the
                                ' disallowed characters are handled as for the first UPN.
                                If InStr(NameFormat, "%n%") <> 0 Or InStr(NameFormat, "%nn%") <> 0 Or InStr(NameFormat, "%nnn%") <> 0 Then
                                    inc = inc + 1
                                    If Global_Variables.Logging <> Logging_Mode.None Then
                                        SL.WriteLine(Today & " " & TimeOfDay & " " & "User UPN " & UPN & " already exists")
                                    End If
                                    UPN = (UserNameFormat.UserName(NameFormat, Global_Variables.frmCreateUser.strFirst.Text, Global_Variables.frmCreateUser.strMiddle.Text, Global_Variables.frmCreateUser.strLast.Text))
                                    UPN = UPN.Replace("%Domain%", strDomain)
                                    UPN = Check_Name.RemoveChrs(UPN, "ChrsToRemoveUPN", SL)
                                Else
                                    If Global_Variables.Logging <> Logging_Mode.None Then
                                        SL.WriteLine(Today & " " & TimeOfDay & " " & "User UPN " & UPN & " already exists")
                                    End If
                                    ' use the alternate UPN format and set the flag so it is not processed again.
                                    NameFormat = XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "AltUPN")
                                    NameFormat = Replace_Variables(NameFormat)
                                    If NameFormat <> vbNullString And AltFormat_Tried = False Then ' check if ALT NAME format is not null
                                        If InStr(NameFormat, "%n%") <> 0 Or InStr(NameFormat, "%nn%") <> 0 Or InStr(NameFormat, "%nnn%") <> 0 Then
                                            inc = inc + 1
                                        Else ' if new different name is created then set AltFormat_Tried to true so that it does not loop twice
                                            AltFormat_Tried = True
                                        End If
                                        UPN = UserNameFormat.UserName(NameFormat, Global_Variables.frmCreateUser.strFirst.Text, Global_Variables.frmCreateUser.strMiddle.Text, Global_Variables.frmCreateUser.strLast.Text)
                                        UPN = FRString(UPN, "%Domain%", strDomain)
                                        ' The alternate UPN gets the same import-column
                                        ' substitution as the main one.
                                        If ImportUser = True Then
                                            'CHECK UPN FOR ANY FIELDS
                                            For i As Short = 1 To frmImportUsers.DataGridView1.Columns.Count - 1
                                                UPN = FRString(UPN, frmImportUsers.DataGridView1.Columns(i).HeaderText, frmImportUsers.DataGridView1.Rows(Current_Import_Record).Cells(i).Value)
                                            Next
                                        End If
                                        UPN = Check_Name.RemoveChrs(UPN, "ChrsToRemoveUPN", SL)
                                        'if the new UPN still contains a % charator then no UPN is created.
                                        If InStr(1, UPN, "%", CompareMethod.Text) <> 0 Then
                                            If Global_Variables.Logging <> Logging_Mode.None Then
                                                SL.WriteLine(Today & " " & TimeOfDay & " " & UPN & " contains a %, UPN will be left blank")
                                            End If
                                            UPN = Nothing
                                            ' Exit Do leaves the loop with no UPN, and account
                                            ' creation continues without one.
                                            Exit Do
                                        End If
                                    Else ' no alt id so do not create a UPN
                                        If Global_Variables.Logging <> Logging_Mode.None Then
                                            SL.WriteLine(Today & " " & TimeOfDay & " " & "No Alt UPN to use, UPN will be left blank")
                                        End If
                                        UPN = Nothing
                                        Exit Do
                                    End If
                                End If
                                If Global_Variables.Logging <> Logging_Mode.None Then
                                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Changing UPN to " & UPN)
                                End If
                                AddUser_EX = AddUser_EX + 1
                            Else ' the UPN does not exist so set AddUser_EX to 50 to stop the loop
                                AddUser_EX = 50
                            End If
                        Loop Until AddUser_EX = 50
                    End If ' end upn is not null check
                End If ' end check if not winnt
            Catch ex As Exception
                ' Err_Text names the check that was running, so the debugging message says where
                ' the exception came from.
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, Err_Text)
                End If
            End Try
        End If   ' end of Create_User_Account = true


        'SET DIR NAMES
        '=========================================================================
        Global_Variables.Use_ALTID = False
        Global_Variables.Inc_number = False
        Try
            ' CNNAME "Yes" names folders after NEWUSER; any other value, including the default
            ' "No", uses the SamAccountName.
            Temp_String = XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "CNNAME", "No") 'holds either 'yes' or 'no'
            If Not Temp_String = "Yes" Then 'Use SAMAccount for dirs
                folderNameH = UserID
            Else
                folderNameH = NEWUSER 'Use cn as dir name
            End If
            If Global_Variables.Domain_Mode <> Domain_Type.DOMAIN_WinNT Then
                If Not Temp_String = "Yes" Then 'Use SAMAccount for dirs
                    If Global_Variables.Logging <> Logging_Mode.None Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Using SAMAccountName for directories: " & UserID)
                    End If
                Else 'use the CN name for user dirs
                    If Global_Variables.Logging <> Logging_Mode.None Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Using CN name for directories: " & NEWUSER)
                    End If
                End If

            End If
        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error setting Dir Name")
            End If
        End Try


        '==================================
        '  Load User Template information
        '-----------------------------------

        If Global_Variables.Logging = Logging_Mode.debugging Then
            SL.WriteLine(Today & " " & TimeOfDay & " " & "Loading Template")
        End If
        Try
            ' Connection string for UAM.mdb in DBPATH; strProvider supplies the OLE DB provider
            ' part. The same string is built again for the server and PowerShell reads.
            Dim DSN As String = strProvider + DBPATH + "UAM.mdb;User Id=admin;Password=;"
            Dim SQL As String

            If Global_Variables.Logging = Logging_Mode.debugging Then
                SL.WriteLine(Today & " " & TimeOfDay & " " & "Get Guid")
            End If
            Dim cboItem As ComboBoxItem
            ' The template combo's selected item carries the template GUID in its Value. CType
            ' throws if the selection is not a ComboBoxItem; the Catch absorbs that and leaves
            ' every template field unset.
            cboItem = CType(Global_Variables.frmCreateUser.NUTemplate.SelectedItem, ComboBoxItem)
            GuidID = cboItem.Value
            'Write to log file
            If Global_Variables.Logging = Logging_Mode.debugging Then
                SL.WriteLine(Today & " " & TimeOfDay & " " & "Guid " & GuidID)
            End If
            ' OLE DB matches ? placeholders by position, so the parameter name "@GUID" serves only
            ' as a label.
            SQL = "SELECT * FROM Templates Where GUID=?"
            ' Each table read opens its own connection inside a Using block, which disposes it
            ' even when a read throws.
            Using myConnection As New OleDbConnection(DSN)
                Dim myCommand As New OleDbCommand(SQL, myConnection)
                myCommand.Parameters.AddWithValue("@GUID", GuidID)
                'open the databse
                myConnection.Open()
                Dim myDataReader As OleDbDataReader
                myDataReader = myCommand.ExecuteReader()
                'while information is being read
                While myDataReader.Read()
                    ' read the info from the databasse drop down template form. 
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("HomePath")) Then
                        ' Each non-null column overwrites its variable, so if several rows
                        ' matched, the later rows win. A null column leaves the variable as it
                        ' was, which is Nothing on this call.
                        strHomePath = Trim(myDataReader.GetString(myDataReader.GetOrdinal("HomePath")))
                    End If
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("ProfilePath")) Then
                        strProfilePath = Trim(myDataReader.GetString(myDataReader.GetOrdinal("ProfilePath")))
                    End If
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("ADUC_Home")) Then
                        strADUC_Home = Trim(myDataReader.GetString(myDataReader.GetOrdinal("ADUC_Home")))
                    End If
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("ADUC_Profile")) Then
                        strADUC_Profile = Trim(myDataReader.GetString(myDataReader.GetOrdinal("ADUC_Profile")))
                    End If
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("ShareProfile")) Then
                        strShareProfile = Trim(myDataReader.GetString(myDataReader.GetOrdinal("ShareProfile")))
                    End If
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("ShareHome")) Then
                        strShareHome = Trim(myDataReader.GetString(myDataReader.GetOrdinal("ShareHome")))
                    End If
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("HomeSharePoint")) Then
                        strHomeSharePoint = Trim(myDataReader.GetString(myDataReader.GetOrdinal("HomeSharePoint")))
                    End If
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("ProfileSharePoint")) Then
                        strProfileSharePoint = Trim(myDataReader.GetString(myDataReader.GetOrdinal("ProfileSharePoint")))
                    End If
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("LoginScript")) Then
                        strLoginScript = Trim(myDataReader.GetString(myDataReader.GetOrdinal("LoginScript")))
                    End If
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("HomeDirDrive")) Then
                        strHomeDirDrive = Trim(myDataReader.GetString(myDataReader.GetOrdinal("HomeDirDrive")))
                    End If
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("LogonHours")) Then
                        strLogonHours = Trim(myDataReader.GetString(myDataReader.GetOrdinal("LogonHours")))
                    End If
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("ProfilePathV2")) Then
                        strProfilePathV2 = Trim(myDataReader.GetString(myDataReader.GetOrdinal("ProfilePathV2")))
                    End If

                End While
                myDataReader.Close()
                myConnection.Dispose()
            End Using


            ' GET ACCOUNT TYPES FROM Tree VIEW
            If Global_Variables.frmCreateUser.CUTemplates.SelectedIndex <> -1 Then
                ' An account type chosen in the CUTemplates tree overrides the template field by
                ' field; its GUID comes from the selected node's Tag.
                GuidID = Global_Variables.frmCreateUser.CUTemplates.SelectedNode.Tag
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "AcccountTypeGuid " & GuidID)
                End If
                SQL = "SELECT * FROM AccountTypes Where GUID=?"
                Using myConnection As New OleDbConnection(DSN)
                    Dim myCommand As New OleDbCommand(SQL, myConnection)
                    myCommand.Parameters.AddWithValue("@GUID", GuidID)
                    'open the databse
                    myConnection.Open()
                    Dim myDataReader As OleDbDataReader
                    myDataReader = myCommand.ExecuteReader()

                    'while information is being read
                    While myDataReader.Read()
                        ' read the info from the database for the Account Type.
                        ' if blank then skip to the next value
                        If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("HomePath")) Then
                            ' Override rules for the account-type fields: a null or blank value
                            ' keeps the template's value, "-" clears the field to vbNullString,
                            ' and anything else replaces it.
                            If Trim(myDataReader.GetString(myDataReader.GetOrdinal("HomePath"))).Length > 0 Then
                                strHomePath = Trim(myDataReader.GetString(myDataReader.GetOrdinal("HomePath")))
                                If strHomePath = "-" Then
                                    strHomePath = vbNullString
                                End If
                            End If
                        End If

                        If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("ProfilePath")) Then
                            If Trim(myDataReader.GetString(myDataReader.GetOrdinal("ProfilePath"))).Length > 0 Then
                                strProfilePath = Trim(myDataReader.GetString(myDataReader.GetOrdinal("ProfilePath")))
                                If strProfilePath = "-" Then
                                    strProfilePath = vbNullString
                                End If
                            End If
                        End If

                        If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("ADUC_Home")) Then
                            If Trim(myDataReader.GetString(myDataReader.GetOrdinal("ADUC_Home"))).Length > 0 Then
                                strADUC_Home = Trim(myDataReader.GetString(myDataReader.GetOrdinal("ADUC_Home")))
                                If strADUC_Home = "-" Then
                                    strADUC_Home = vbNullString
                                End If
                            End If
                        End If

                        If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("ADUC_Profile")) Then
                            If Trim(myDataReader.GetString(myDataReader.GetOrdinal("ADUC_Profile"))).Length > 0 Then
                                strADUC_Profile = Trim(myDataReader.GetString(myDataReader.GetOrdinal("ADUC_Profile")))
                                If strADUC_Profile = "-" Then
                                    strADUC_Profile = vbNullString
                                End If

                            End If
                        End If


                        If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("ShareProfile")) Then
                            If Trim(myDataReader.GetString(myDataReader.GetOrdinal("ShareProfile"))).Length > 0 Then
                                strShareProfile = Trim(myDataReader.GetString(myDataReader.GetOrdinal("ShareProfile")))
                                If strShareProfile = "-" Then
                                    strShareProfile = vbNullString
                                End If
                            End If
                        End If

                        If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("ShareHome")) Then
                            If Trim(myDataReader.GetString(myDataReader.GetOrdinal("ShareHome"))).Length > 0 Then
                                strShareHome = Trim(myDataReader.GetString(myDataReader.GetOrdinal("ShareHome")))
                                If strShareHome = "-" Then
                                    strShareHome = vbNullString
                                End If
                            End If
                        End If

                        ' HomeSharePoint has no blank test, so any non-null value replaces the
                        ' template's, including a blank one; "-" still clears it.
                        If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("HomeSharePoint")) Then
                            strHomeSharePoint = Trim(myDataReader.GetString(myDataReader.GetOrdinal("HomeSharePoint")))
                            If strHomeSharePoint = "-" Then
                                strHomeSharePoint = vbNullString
                            End If
                        End If

                        If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("ProfileSharePoint")) Then
                            If Trim(myDataReader.GetString(myDataReader.GetOrdinal("ProfileSharePoint"))).Length > 0 Then
                                strProfileSharePoint = Trim(myDataReader.GetString(myDataReader.GetOrdinal("ProfileSharePoint")))
                                If strProfileSharePoint = "-" Then
                                    strProfileSharePoint = vbNullString
                                End If
                            End If
                        End If


                        If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("LoginScript")) Then
                            If Trim(myDataReader.GetString(myDataReader.GetOrdinal("LoginScript"))).Length > 0 Then
                                strLoginScript = Trim(myDataReader.GetString(myDataReader.GetOrdinal("LoginScript")))
                                If strLoginScript = "-" Then
                                    strLoginScript = vbNullString
                                End If
                            End If
                        End If

                        If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("HomeDirDrive")) Then
                            If Trim(myDataReader.GetString(myDataReader.GetOrdinal("HomeDirDrive"))).Length > 0 Then
                                strHomeDirDrive = Trim(myDataReader.GetString(myDataReader.GetOrdinal("HomeDirDrive")))
                                If strHomeDirDrive = "-" Then
                                    strHomeDirDrive = vbNullString
                                End If

                            End If
                        End If


                        If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("LogonHours")) Then
                            If Trim(myDataReader.GetString(myDataReader.GetOrdinal("LogonHours"))).Length > 0 Then
                                strLogonHours = Trim(myDataReader.GetString(myDataReader.GetOrdinal("LogonHours")))
                                If strLogonHours = "-" Then
                                    strLogonHours = vbNullString
                                End If
                            End If
                        End If


                        If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("ProfilePathV2")) Then
                            If Trim(myDataReader.GetString(myDataReader.GetOrdinal("ProfilePathV2"))).Length > 0 Then
                                strProfilePathV2 = Trim(myDataReader.GetString(myDataReader.GetOrdinal("ProfilePathV2")))
                                If strProfilePathV2 = "-" Then
                                    strProfilePathV2 = vbNullString
                                End If

                            End If
                        End If

                    End While
                    myDataReader.Close()
                    myConnection.Dispose()
                End Using
            End If
            If Global_Variables.Logging = Logging_Mode.debugging Then
                SL.WriteLine(Today & " " & TimeOfDay & " " & "Loaded Template")
            End If
        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error reading template info")
            End If
        End Try
        '========================================================================
        'LOAD SERVER VARIABLES
        '========================================================================

        strNTSRV = ""
        strExchsvr = ""
        strExchsite = ""
        strExchorg = ""
        strExchStore = ""
        Other_Server = ""
        Try
            If Global_Variables.Logging = Logging_Mode.debugging Then
                SL.WriteLine(Today & " " & TimeOfDay & " " & "Loading Server info")
            End If
            Dim DSN As String = strProvider + DBPATH + "UAM.mdb;User Id=admin;Password=;"
            Dim SQL As String
            If Global_Variables.Logging = Logging_Mode.debugging Then
                SL.WriteLine(Today & " " & TimeOfDay & " " & "Get Server Guid")
            End If
            Dim cboItem As ComboBoxItem
            ' The server combo's item Value holds the server row's GUID, which is looked up the
            ' same way as the template.
            cboItem = CType(Global_Variables.frmCreateUser.NUSiteName.SelectedItem, ComboBoxItem)
            GuidID = cboItem.Value
            'Write to log file
            If Global_Variables.Logging = Logging_Mode.debugging Then
                SL.WriteLine(Today & " " & TimeOfDay & " " & "Guid " & GuidID)
            End If
            SQL = "SELECT * FROM Server Where GUID=?"
            Using myConnection As New OleDbConnection(DSN)
                Dim myCommand As New OleDbCommand(SQL, myConnection)
                myCommand.Parameters.AddWithValue("@GUID", GuidID)
                'open the databse
                myConnection.Open()
                Dim myDataReader As OleDbDataReader
                myDataReader = myCommand.ExecuteReader()
                'while information is being read
                While myDataReader.Read()

                    ' read the info from the databasse drop down form
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("NTSRV")) Then
                        ' Null server fields keep the empty strings set above, so later
                        ' replacements insert "" for a missing Exchange or profile server.
                        strNTSRV = Trim(myDataReader.GetString(myDataReader.GetOrdinal("NTSRV")))
                    End If
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("Exchsvr")) Then
                        strExchsvr = Trim(myDataReader.GetString(myDataReader.GetOrdinal("Exchsvr")))
                    End If
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("Exchsite")) Then
                        strExchsite = Trim(myDataReader.GetString(myDataReader.GetOrdinal("Exchsite")))
                    End If
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("Exchorg")) Then
                        strExchorg = Trim(myDataReader.GetString(myDataReader.GetOrdinal("Exchorg")))
                    End If
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("ExchStore")) Then
                        strExchStore = Trim(myDataReader.GetString(myDataReader.GetOrdinal("ExchStore")))
                    End If
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("EX_VERSION")) Then
                        ' EX_VERSION is read as a 32-bit integer and later passed to Exchange_PS.
                        Ex_Version = myDataReader.GetInt32(myDataReader.GetOrdinal("EX_VERSION")) ' version of Exchange
                    End If
                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("ProfileServer")) Then
                        Other_Server = Trim(myDataReader.GetString(myDataReader.GetOrdinal("ProfileServer")))
                    End If
                End While
                myDataReader.Close()
                myConnection.Dispose()
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Loaded server")
                End If
            End Using
        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error reading Server info")
            End If
        End Try

        '===============================================================
        'Load the Directory Name  
        '===============================================================
        Try
            If Global_Variables.Logging = Logging_Mode.debugging Then
                SL.WriteLine(Today & " " & TimeOfDay & " " & "Dir Names")
            End If
            'Check to see if the Admin shares only is set in the xml file
            Admin_Shares = XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "AdminShares", "empty")
            ' No profile path in the template or account type means no profile folder, share or
            ' profile permissions. AdminShares "Yes" forces the drive-letter admin-share form of
            ' the paths even when a share point is configured.
            If String.IsNullOrEmpty(strProfilePath) Then
                Create_Profile = False
            Else
                'IF STRING CONTAINS PROFILE SERVER THEN CHECK FOR A NEW SERVER
                If InStr(strADUC_Profile, "%ProfileServer%", CompareMethod.Text) <> 0 Then
                    ' %ProfileServer% in the ADUC profile path selects the server row's
                    ' ProfileServer when that value is longer than two characters. Otherwise the
                    ' NTSRV server hosts the profile as well.
                    If Other_Server.Length > 2 Then
                        ProfileServer = Other_Server
                    Else
                        ProfileServer = strNTSRV
                    End If
                Else
                    ProfileServer = strNTSRV
                End If
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Profile Server:" & ProfileServer)
                End If

                If Global_Variables.Logging = Logging_Mode.debugging Then
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Home Server:" & strNTSRV)
                End If
                ' Fill %Server%, %ProfileServer% and %UserName% in the profile path.
                ' Profile_directory keeps this drive-path form, which is used when the folder is
                ' shared.
                User_str = FRString(Trim(strProfilePath), "%Server%", strNTSRV)
                User_str = FRString(User_str, "%ProfileServer%", ProfileServer)
                Profile_directory = FRString(User_str, "%UserName%", Trim(folderNameH))
                If (String.IsNullOrEmpty(strProfileSharePoint) Or Admin_Shares = "Yes") Then
                    ' Admin-share form: the drive letter plus $, then the path from its third
                    ' character. Example: Profile_directory "D:\Profiles\jsmith" on server SRV1
                    ' gives "\\SRV1\D$\Profiles\jsmith".
                    strProfileFullPath = "\\" & ProfileServer & "\" & Left(Profile_directory, 1) & "$" & Mid(Profile_directory, 3, Profile_directory.Length)
                Else ' FIND THE STRING AND SET THE NEW FINAL DIR STRING
                    ' Walk back from the end until the character before position i is a backslash,
                    ' leaving i at the start of the last path segment. Example:
                    ' "D:\Profiles\jsmith" (18 characters) stops at i = 13, so Mid from 13 gives
                    ' "jsmith"; with share point "Profiles$\" the full path is
                    ' "\\SRV1\Profiles$\jsmith".
                    Dim i As Int16
                    For i = Profile_directory.Length To 1 Step -1
                        If Mid(Profile_directory, i - 1, 1) = "\" Then
                            Exit For
                        End If
                    Next
                    User_str = FRString(strProfileSharePoint, "%UserName%", Trim(folderNameH))
                    strProfileFullPath = "\\" & ProfileServer & "\" & User_str & Mid(Profile_directory, i, Profile_directory.Length)
                End If
                Create_Profile = True
                ' The optional second profile path is built in the same way. Its %ProfileServer%
                ' takes the server row's value directly, while its UNC form uses ProfileServer.
                If String.IsNullOrEmpty(strProfilePathV2) Then
                    Temp_Dir2 = Nothing
                Else
                    Tem_PD = FRString(Trim(strProfilePathV2), "%Server%", strNTSRV)
                    Tem_PD = FRString(Tem_PD, "%ProfileServer%", Other_Server)
                    Temp_Dir2 = (FRString(Tem_PD, "%UserName%", Trim(folderNameH)))
                    Temp_Dir2 = "\\" & ProfileServer & "\" & Left(Temp_Dir2, 1) & "$" & Mid(Temp_Dir2, 3, Temp_Dir2.Length)
                End If
            End If

            ' Home paths follow the same rules on the NTSRV server. No home path means no home
            ' folder, share or home permissions.
            If String.IsNullOrEmpty(strHomePath) Then
                Create_Home = False
            Else
                Home_directory = FRString(strHomePath, "%Server%", strNTSRV)
                Home_directory = FRString(Home_directory, "%UserName%", Trim(folderNameH))
                If String.IsNullOrEmpty(strHomeSharePoint) Or Admin_Shares = "Yes" Then
                    ' Home admin-share form. Example: Home_directory "E:\Users\jsmith" on SRV1
                    ' gives "\\SRV1\E$\Users\jsmith".
                    strHomeFullPath = "\\" & strNTSRV & "\" & Left(Home_directory, 1) & "$" & Mid(Home_directory, 3, Home_directory.Length)
                Else ' FIND THE STRING AND SET THE NEW FINAL DIR SRING
                    ' Same backward scan as for the profile: i ends on the first character after
                    ' the last backslash.
                    Dim i As Int16
                    For i = Home_directory.Length To 1 Step -1
                        If Mid(Home_directory, i - 1, 1) = "\" Then
                            Exit For
                        End If
                    Next
                    User_str = FRString(strHomeSharePoint, "%UserName%", Trim(folderNameH))
                    ' The last segment of the home path is appended to the share point. Example:
                    ' share point "Users$\" and segment "jsmith" give "\\SRV1\Users$\jsmith".
                    strHomeFullPath = "\\" & strNTSRV & "\" & User_str & Mid(Home_directory, i, Home_directory.Length)
                End If
                Create_Home = True
            End If
        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error Getting Dir Names")
            End If
        End Try

        '===========================================
        ' Setup HOME DIR
        ' ===========================================
        If Create_Home = True And Global_Variables.frmCreateUser.Create_Dirs.Checked = True Then
            Try
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Check Home Directory exists")
                End If
                ' An existing home folder stops an import row with a warning and no prompt.
                ' Interactively, the operator decides whether to continue and reuse it.
                If Directory.Exists(strHomeFullPath) Then
                    If ImportUser = True Then
                        Global_Variables.frmCreateUser.Cursor = Cursors.Default
                        Global_Variables.frmCreateUser.ProgressBar1.Value = 0
                        Global_Variables.frmCreateUser.Progress.Text = ""
                        Global_Variables.frmCreateUser.Progress.Text = "Progress"
                        Global_Variables.frmCreateUser.Progress.Refresh()
                        If Global_Variables.Logging <> Logging_Mode.None Then
                            SL.Close()
                        End If
                        If Global_Variables.ImportUser = True Then
                            LogFile.WriteErrorLog(NextLine)
                        End If
                        Global_Variables.STOP_ON_WARNING = True
                        USERWARNING = USERWARNING + 1 ' add to the warning count so that it is passed back to the createnewuser function
                        Return False
                    Else
                        Global_Variables.retval = DevComponents.DotNetBar.MessageBoxEx.Show("Users home directory already exists" + vbNewLine + "Do you want to continue ?", "Home Directory Exists", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If Global_Variables.retval = vbNo Then
                            Global_Variables.frmCreateUser.Cursor = Cursors.Default
                            Global_Variables.frmCreateUser.ProgressBar1.Value = 0
                            Global_Variables.frmCreateUser.Progress.Text = "Progress"
                            Global_Variables.frmCreateUser.Progress.Refresh()
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.Close()
                            End If

                            If Global_Variables.ImportUser = True Then
                                LogFile.WriteErrorLog(NextLine)
                            End If
                            Global_Variables.STOP_ON_ERROR = True
                            USERERROR = USERERROR + 1 ' add to the user error count so that the error is passed back to the createnewuser function
                            Return False
                        End If
                    End If
                End If
            Catch ex As Exception
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error Checking home Directories")
                End If
            End Try
        End If
        '===============================================
        'CHECK IF THE PROFILE DIR EXISTS
        '================================================
        If Create_Profile = True And Global_Variables.frmCreateUser.Create_Dirs.Checked = True Then

            Try
                ' An existing profile folder prompts in every mode, including import, and
                ' answering No ends the run as an error.
                If Directory.Exists(strProfileFullPath) Then
                    Global_Variables.retval = DevComponents.DotNetBar.MessageBoxEx.Show("Users profile directory already exists" + vbNewLine + "Do you want to continue ?", "Profile Directory Exists", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If Global_Variables.retval = vbNo Then
                        Global_Variables.frmCreateUser.Cursor = Cursors.Default
                        Global_Variables.frmCreateUser.ProgressBar1.Value = 0
                        Global_Variables.frmCreateUser.Progress.Text = "Progress"
                        Global_Variables.frmCreateUser.Progress.Refresh()
                        If Global_Variables.Logging <> Logging_Mode.None Then
                            SL.Close()
                        End If
                        If Global_Variables.ImportUser = True Then
                            LogFile.WriteErrorLog(NextLine)
                        End If
                        Global_Variables.STOP_ON_ERROR = True
                        USERERROR = USERERROR + 1
                        Return False
                    End If
                End If
            Catch ex As Exception
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error Checking Profile Diretories")
                End If
            End Try
        End If

        '==========================================================================
        'Build Home and Profile paths for the account
        '==========================================================================
        Try
            ' PROFILE_VAR and HOME_VAR are the paths written into the account, taken from
            ' ADUC_Profile and ADUC_Home. They are separate from the UNC paths used to create
            ' folders, and the home value gets no %ProfileServer% replacement.
            User_str = FRString(strADUC_Profile, "%Server%", strNTSRV)
            User_str = FRString(User_str, "%ProfileServer%", ProfileServer)
            PROFILE_VAR = FRString(User_str, "%UserName%", Trim(folderNameH))
            User_str = FRString(strADUC_Home, "%Server%", strNTSRV)
            HOME_VAR = FRString(User_str, "%UserName%", Trim(folderNameH))

            Global_Variables.frmCreateUser.ProgressBar1.Value = 15
        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error with path names")
            End If
        End Try
        '   ==========================================
        '   FIND PDC IF NOT SELECTED
        '   =========================================
        If Global_Variables.PDC.Trim.Length = 0 Then
            If Global_Variables.Logging <> Logging_Mode.None Then
                SL.WriteLine(Today & " " & TimeOfDay & " " & "PDC not found")
            End If
            If Global_Variables.Logging <> Logging_Mode.None Then
                SL.WriteLine(Today & " " & TimeOfDay & " " & "Will use Server: " & strNTSRV & " to lookup accounts.")
            End If
            ' With no PDC recorded, the template's NTSRV server is stored in Global_Variables.PDC,
            ' so the choice also holds after this call.
            Global_Variables.PDC = strNTSRV
        Else
            If Global_Variables.Logging <> Logging_Mode.None Then
                SL.WriteLine(Today & " " & TimeOfDay & " " & "PDC: " & Global_Variables.PDC)
            End If
        End If


        '==============================================
        'CREATE A USER NAME WITH MS ADSI
        '==============================================
        Global_Variables.frmCreateUser.ProgressBar1.Value = 20
        ' Account step: the password and display name are chosen first, then the account is
        ' created in whichever way the domain mode selects.
        If Global_Variables.frmCreateUser.Create_User_Account.Checked = True Then ' Check to see if we should create a user account
            Try
                Global_Variables.frmCreateUser.Progress.Text = ("")
                Global_Variables.frmCreateUser.Progress.Text = ("Create User Account")
                Global_Variables.frmCreateUser.Progress.Refresh()
                frmMain.Instance.Refresh()      'STATUS BAR AT BOTTOM OF FORM

                '===========================================================
                'Check for Variables.
                If VariableList.Count > 0 Then
                    ' VariablesExists tells the run-command step whether to fill template
                    ' variables; it is set only here, when the list is non-empty.
                    VariablesExists = True
                End If
                If InStr(1, User_str, "%Description%", CompareMethod.Text) <> 0 Then
                    User_str = Nothing
                End If
                ' check to see if formatted passwords are on
                Temp_String = XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "UseFormattedPassword")
                ' if they are on then build the password string
                If UCase(Trim(Temp_String)) = "YES" Then
                    ' if on, read the formatted password string
                    Temp_String = XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "FormattedPassword", "No")
                    ' UseFormattedPassword is compared in upper case after trimming. The
                    ' FormattedPassword pattern is then formatted with the form's name fields.
                    User_Password = FRString(Temp_String, "%UserName%", NEWUSER)
                    User_Password = UserNameFormat.UserName(Temp_String, Global_Variables.frmCreateUser.strFirst.Text, Global_Variables.frmCreateUser.strMiddle.Text, Global_Variables.frmCreateUser.strLast.Text)
                Else

                    'If generate random password is not set then continue
                    If Complex_Password = False Then
                        ' Without random passwords, the Setup/Password value is used with
                        ' %UserName% replaced by NEWUSER. Random passwords come from
                        ' GeneratePassword with the configured length and complexity.
                        User_Password = FRString(XML.Read_XML_Value(strXMLFile, "Settings/Setup", "Password"), "%UserName%", NEWUSER)
                    Else
                        'generate a random password; Complex_Password2 decides whether a complex password is created
                        User_Password = GeneratePassword(PASSWORD_LENGTH, Complex_Password2)
                    End If
                End If

                ' WHEN IMPORTING A USER THE PASSWORD COLUMN REPLACES THE PASSWORD
                If Global_Variables.ImportUser = True Then
                    ' An import %PASSWORD% column, with its header compared in upper case,
                    ' overrides every password chosen above, including a random one.
                    For i As Short = 1 To Global_Variables.frmImportUsers.DataGridView1.ColumnCount - 1
                        If UCase(Global_Variables.frmImportUsers.DataGridView1.Columns(i).HeaderText) = "%PASSWORD%" Then
                            User_Password = Global_Variables.frmImportUsers.DataGridView1.Rows(Global_Variables.Current_Import_Record).Cells(i).Value
                        End If
                    Next

                End If
                ' %USERNAMEB% is replaced with the user name backwards
                If Trim(UCase(User_Password)) = "%USERNAMEB%" And Complex_Password = False Then
                    ' Example: NEWUSER "jsmith" gives the password "htimsj". This applies only
                    ' when random passwords are off.
                    User_Password = StrReverse(NEWUSER)
                End If
                ' CHECK IF PASSWORD IS SET FOR PROMPT
                If (UCase(User_Password) = "PROMPT" Or UCase(User_Password) = "%PROMPT%") And Complex_Password = False Then
                    ' change the password to what ever is typed into the inputbox
                    User_Password = InputBox("Enter User Password:", "Enter Password")
                    ' PROMPT or %PROMPT% in any case asks the operator through an InputBox.
                    ' Prompted and fixed passwords are logged only as asterisks.
                    If Global_Variables.Logging = Logging_Mode.debugging Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Prompted Password:" & "********")
                    End If
                Else
                    If Global_Variables.Logging = Logging_Mode.debugging And Complex_Password = False Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Password:" & "********")
                    End If
                End If

                Create_Status = 1
                'check name Format for DisplayName
                DisplayName = XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "DisplayName")
                ' DisplayName format: template variables first, then name formatting with trimmed
                ' names. An unset format leaves DisplayName empty, so the account gets no display
                ' name.
                DisplayName = Replace_Variables(DisplayName)
                If DisplayName <> vbNullString Then
                    DisplayName = UserNameFormat.UserName(DisplayName, Trim(Global_Variables.frmCreateUser.strFirst.Text), Trim(Global_Variables.frmCreateUser.strMiddle.Text), Trim(Global_Variables.frmCreateUser.strLast.Text))
                End If
                ' The shared Err_Text and Err_Log describe the current step; later failure log
                ' lines write Err_Log.
                Global_Variables.Err_Text = "Error Creating Users Account..."
                Global_Variables.Err_Log = " Error Creating Users Account: " & NEWUSER
                'IF PASSWORD IS RANDOMLY GENERATED WRITE IT TO THE LOG FILE
                If Complex_Password = True Then
                    If Global_Variables.Logging <> Logging_Mode.None Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Password:" & User_Password)
                    End If
                End If

            Catch ex As Exception
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error Getting Password")
                End If
            End Try

            '=======================================================
            'If WinNT domain then create the account here
            '=======================================================
            If Global_Variables.Domain_Mode = Domain_Type.DOMAIN_WinNT Then
                ' WinNT path: bind to the domain through the WinNT provider, create the user
                ' object, fill its properties and commit with SetInfo. ADSI keeps the changes in
                ' the object's cache until then.
                Try
                    Global_Variables.Domain = GetObject("WinNT://" + strDomain)
                    ' Domain.Create returns the new user, cast to IADsUser and kept in
                    ' Global_Variables.USR until the clean-up at the end sets it to Nothing.
                    Global_Variables.USR = CType(Global_Variables.Domain.Create("User", NEWUSER), ActiveDs.IADsUser)
                    With Global_Variables.USR
                        ' Read user form variable to adUser  object
                        If Not String.IsNullOrEmpty(DisplayName) Then
                            .FullName = DisplayName
                        End If
                        If Not String.IsNullOrEmpty(HOME_VAR) Then
                            .HomeDirectory = HOME_VAR
                        End If
                        If Not String.IsNullOrEmpty(strLoginScript) Then
                            .LoginScript = strLoginScript
                        End If
                        If Not String.IsNullOrEmpty(PROFILE_VAR) Then
                            .Profile = PROFILE_VAR
                        End If
                        ' LoginHours takes whatever Global_Variables.Logon_Time holds; this method
                        ' assigns Logon_Time itself only on the AD path.
                        .LoginHours = Logon_Time

                        If Global_Variables.Logging = Logging_Mode.debugging Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Setting user details")
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "FullName:" & DisplayName)
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "LogonScript:" & strLoginScript)
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "HomePath:" & HOME_VAR)
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "ProfilePath" & PROFILE_VAR)
                        End If
                        If Global_Variables.Logging = Logging_Mode.debugging Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Drive letter:" & strHomeDirDrive)
                        End If
                        ' Add User Home Drive
                        If Not String.IsNullOrEmpty(strHomeDirDrive) Then
                            Global_Variables.USR.Put("HomeDirDrive", strHomeDirDrive)
                        End If
                        ' STR_TEMP becomes the import log line: display name, user name and
                        ' password, comma separated in WinNT mode.
                        STR_TEMP = DisplayName & "," & NEWUSER & "," & User_Password
                        If Global_Variables.Logging = Logging_Mode.debugging Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Password:" & "********")
                        End If
                        ' An empty password skips SetPassword, so no password is set by this
                        ' method.
                        If User_Password.Length <> 0 Then
                            .SetPassword(User_Password)
                        End If
                        ' SetInfo creates the account. The flags below are written in a separate
                        ' Try, so a failure there only lowers the level to Yellow.
                        .SetInfo()
                    End With
                Catch ex As Exception
                    ' Failing to create the WinNT account ends the run: the error is tab-logged,
                    ' USR is released, frmCreateNewUser is re-enabled and the user error count
                    ' rises.
                    If Global_Variables.Logging = Logging_Mode.debugging Then
                        DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error creating WinNT user")
                    End If
                    LogFile.LOG_TAB("RED", "  Error Creating user " & NEWUSER)
                    Global_Variables.frmCreateUser.Progress.Text = ("Error")
                    Global_Variables.USR = Nothing
                    Global_Variables.frmCreateUser.Cursor = Cursors.Default
                    frmCreateNewUser.Enabled = True
                    If Global_Variables.Logging <> Logging_Mode.None Then
                        SL.Close()
                    End If
                    Global_Variables.STOP_ON_ERROR = True
                    USERERROR = USERERROR + 1
                    Return False
                End Try
                Try
                    ' PasswordExpired 1 makes the user change the password at next logon, and 0
                    ' clears that. The default "No" gives 0; any other value gives 1.
                    If XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "ForcePasswordChange", "No") = "No" Then
                        Global_Variables.USR.Put("PasswordExpired", 0)
                        If Global_Variables.Logging = Logging_Mode.debugging Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Force Password Change:No")
                        End If
                    Else
                        Global_Variables.USR.Put("PasswordExpired", 1)
                        If Global_Variables.Logging = Logging_Mode.debugging Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Force Password Change:Yes")
                        End If
                    End If
                    If XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "AccountDisabled", "No") = "No" Then
                        Global_Variables.USR.AccountDisabled = False
                        If Global_Variables.Logging = Logging_Mode.debugging Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Acount Disabled:No")
                        End If
                    Else
                        Global_Variables.USR.AccountDisabled = True
                        If Global_Variables.Logging = Logging_Mode.debugging Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Acount Disabled:Yes")
                        End If
                    End If


                    ' Only the exact value "Yes" sets the flag here. UserFlags is read, the bit is
                    ' ORed in, and the value is written back and committed, so the next flag
                    ' change reads a value that already holds this bit.
                    If XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "CantChangePassword", "No") = "Yes" Then
                        ' read the account flags and turn on the 'CantChangePassword' bit (64)
                        UF = Global_Variables.USR.Get("UserFlags")
                        ' OR sets the one bit and leaves every other flag as it was read.
                        UF_SET = UF Or UF_PASSWORD_CANT_CHANGE ' set the bit on
                        Global_Variables.USR.Put("UserFlags", UF_SET) 'And write it back to the object
                        If Global_Variables.Logging = Logging_Mode.debugging Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Can't change pwd")
                        End If
                        Global_Variables.USR.SetInfo()
                    End If

                    If XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "PasswordNeverExpire", "No") = "Yes" Then
                        UF = Global_Variables.USR.Get("UserFlags")
                        ' The password never expires flag is 65536
                        UF_SET = UF Or UF_DONT_EXPIRE_PASSWD
                        'Put these properties into the cache
                        Global_Variables.USR.Put("UserFlags", UF_SET)
                        If Global_Variables.Logging = Logging_Mode.debugging Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Never expire")
                        End If

                        'Persist to the directory
                        Global_Variables.USR.SetInfo()
                    End If

                    'Set account expiration date
                    If Global_Variables.ImportUser = True Then
                        ' Only import runs touch the expiration date. An empty Expires, or one
                        ' still starting with %, leaves the account's date unset.
                        If Trim(Expires).Length = 0 Or Left(Trim(Expires), 1) = "%" Then
                            Expires = "1/01/1970"
                        Else
                            Global_Variables.USR.AccountExpirationDate = Expires
                        End If
                    End If
                    ' Final commit of the flags and the expiration date.
                    Global_Variables.USR.SetInfo()
                    If Global_Variables.Logging <> Logging_Mode.None Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "User Account Created")
                    End If
                    Number_of_Imported_Users = Number_of_Imported_Users + 1
                Catch ex As Exception
                    ' Property failures after the account exists only lower the level to Yellow;
                    ' the run continues.
                    Global_Variables.USER_ERROR = ErrorLevel.Yellow
                    If Global_Variables.Logging = Logging_Mode.debugging Then
                        DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error Setting WinNT Account Properties")
                    End If
                Finally
                    ' The Finally block colours the account label gray for Yellow and blue
                    ' otherwise, and marks it Completed either way.
                    If Global_Variables.USER_ERROR = ErrorLevel.Yellow Then
                        Beep()
                        Global_Variables.frmCreateUser.UserAccount.ForeColor = System.Drawing.Color.Gray
                    Else
                        Global_Variables.frmCreateUser.UserAccount.ForeColor = System.Drawing.Color.Blue
                    End If
                    Global_Variables.frmCreateUser.UserAccount.Text = ("Completed")
                    Global_Variables.frmCreateUser.Refresh()
                End Try
            End If
        End If


        '===================
        ' IF 2000 mixed or native
        '===================
        If (Global_Variables.Domain_Mode = Domain_Type.DOMAIN_2K_MIXED Or Global_Variables.Domain_Mode = Domain_Type.DOMAIN_2K_NATIVE) And Global_Variables.frmCreateUser.Create_User_Account.Checked = True Then
            ' AD path (2000 mixed or native): find the OU and domain controller, connect a
            ' PrincipalContext to that OU, and save a new UserPrincipal.
            Dim pos As Integer
            pos = 0
            Try
                ' get OU To create User

                objOU2 = Global_Variables.frmCreateUser.strOU.Text
                pos = objOU2.LastIndexOf("/")
                objOU2 = objOU2.Substring(pos + 1)
                ' Server is compared with "ANY DC" below and again by the share and permission
                ' steps.
                Server = Global_Variables.StrConnect_Server

                If Global_Variables.Logging = Logging_Mode.debugging Then
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "OU:" & objOU2)
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "SamAccountName:" & UserID)
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "CN:" & cn_Duplcate)
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "DisplayName:" & DisplayName)
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "DC Server:" & Server)
                End If
            Catch ex As Exception
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error Getting OU")
                End If
            End Try

            Try
                'Connect to Active directory
                If UCase(Server) = "ANY DC" Then
                    ' "ANY DC" in any case connects by domain name so the domain picks a
                    ' controller; otherwise the named server is used. The third argument is the OU
                    ' container the new user is created in.
                    ctxDomain = New PrincipalContext(ContextType.Domain, strDomain, objOU2)
                    usrPrincipal = New UserPrincipal(ctxDomain)
                Else
                    ctxDomain = New PrincipalContext(ContextType.Domain, Server, objOU2)
                    usrPrincipal = New UserPrincipal(ctxDomain)
                End If

            Catch ex As Exception
                ' A failed connection is a hard error: the log is closed, the import row is
                ' recorded, and the run stops before any account is written.
                If Global_Variables.Logging <> Logging_Mode.None Then
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Error Connecting to:LDAP://" & Server & "/" & Right(objOU2, objOU2.Length - 7))
                    SL.Close()
                End If
                If Global_Variables.ImportUser = True Then
                    LogFile.WriteErrorLog(NextLine)
                End If
                USER_ERROR = ErrorLevel.Red
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error Connecting to Server")
                End If
                Global_Variables.STOP_ON_ERROR = True
                USERERROR = USERERROR + 1
                Return False
            End Try
            Try
                '==============================
                'Create the users information in Active directory
                '==============================

                If Not UserID = cn_Duplcate Then
                    ' The principal's Name is assigned only when the CN differs from the
                    ' SamAccountName.
                    usrPrincipal.Name = cn_Duplcate
                End If
                ' The SamAccountName is the de-duplicated UserID from the loops above.
                usrPrincipal.SamAccountName = UserID
                usrPrincipal.SetPassword(User_Password)
                If Not String.IsNullOrEmpty(DisplayName) Then
                    usrPrincipal.DisplayName = DisplayName
                End If
                ' Each optional value is set only when it is non-empty, so empty template fields
                ' leave the attribute unset rather than blank.
                If Not String.IsNullOrEmpty(UPN) Then
                    usrPrincipal.UserPrincipalName = UPN
                End If
                If Not String.IsNullOrEmpty(HOME_VAR) Then
                    usrPrincipal.HomeDirectory = HOME_VAR
                End If
                If Not String.IsNullOrEmpty(strHomeDirDrive) Then
                    usrPrincipal.HomeDrive = strHomeDirDrive
                End If
                If Not String.IsNullOrEmpty(strLoginScript) Then
                    usrPrincipal.ScriptPath = strLoginScript
                End If
                ' set the first name if it was entered
                If Not Global_Variables.frmCreateUser.strFirst.Text.Length = 0 Then
                    ' Name parts are trimmed before being stored; an empty box leaves the
                    ' attribute unset.
                    usrPrincipal.GivenName = Trim(Global_Variables.frmCreateUser.strFirst.Text)
                End If
                ' set the middle name if it was entered
                If Not Global_Variables.frmCreateUser.strMiddle.Text.Length = 0 Then
                    usrPrincipal.MiddleName = Trim(Global_Variables.frmCreateUser.strMiddle.Text)
                End If
                ' set the last name if it was entered
                If Not Global_Variables.frmCreateUser.strLast.Text.Length() = 0 Then
                    usrPrincipal.Surname = Trim(Global_Variables.frmCreateUser.strLast.Text)
                End If
                ' set days to login
                If Not String.IsNullOrEmpty(strLogonHours) Then
                    ' The result of LogonHoursTimeZone is used only when it is 21 bytes, one bit
                    ' per hour of the week (7 x 24 = 168 bits), and not every byte is 255. Every
                    ' byte 255 means every hour is allowed, so the default is left in place.
                    Global_Variables.Logon_Time = LogonHoursTimeZone(strLogonHours)
                    If Global_Variables.Logon_Time.Length = 21 Then
                        Dim Ch_Logon_Time As Boolean = False
                        For Each C As Byte In Global_Variables.Logon_Time
                            If C <> 255 Then
                                Ch_Logon_Time = True
                            End If
                        Next
                        If Ch_Logon_Time = True Then
                            If Global_Variables.Logging = Logging_Mode.debugging Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "Setting logon hours " & BitConverter.ToString(Global_Variables.Logon_Time))
                            End If
                            usrPrincipal.PermittedLogonTimes = Global_Variables.Logon_Time
                        Else
                            If Global_Variables.Logging = Logging_Mode.debugging Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "Not Setting logon hours - Default hours used")
                            End If
                        End If
                    Else
                        If Global_Variables.Logging = Logging_Mode.debugging Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Not Setting logon hours - Incorrect format " & BitConverter.ToString(Global_Variables.Logon_Time))
                        End If
                    End If
                Else
                    If Global_Variables.Logging = Logging_Mode.debugging Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Not Setting logon hours ")
                    End If
                End If
                ' ExpirePasswordNow makes the user change the password at first logon; with the
                ' default "No" it is not called.
                If XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "ForcePasswordChange", "No") = "No" Then
                    If Global_Variables.Logging = Logging_Mode.debugging Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Force Password Change:No")
                    End If
                Else
                    usrPrincipal.ExpirePasswordNow()
                    If Global_Variables.Logging = Logging_Mode.debugging Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Force Password Change:Yes")
                    End If
                End If
                ' Only the exact value "No" enables the account; any other value disables it.
                If XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "AccountDisabled", "No") = "No" Then
                    usrPrincipal.Enabled = True
                    If Global_Variables.Logging = Logging_Mode.debugging Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Account Disabled:No")
                    End If
                Else
                    usrPrincipal.Enabled = False
                    If Global_Variables.Logging = Logging_Mode.debugging Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Account Disabled:Yes")
                    End If
                End If

                ' Here, unlike the WinNT path, every value other than "No" turns the setting on;
                ' the PasswordNeverExpire test below works the same way.
                If XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "CantChangePassword", "No") = "No" Then
                    usrPrincipal.UserCannotChangePassword = False
                Else
                    usrPrincipal.UserCannotChangePassword = True
                    If Global_Variables.Logging = Logging_Mode.debugging Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Can't change password:True")
                    End If
                End If

                If XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "PasswordNeverExpire", "No") = "No" Then
                    usrPrincipal.PasswordNeverExpires = False
                Else
                    usrPrincipal.PasswordNeverExpires = True
                    If Global_Variables.Logging = Logging_Mode.debugging Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Password Never expires:True")
                    End If
                End If

                ' Save writes the principal and all the settings above in one operation. An
                ' exception here is a hard error, and the method returns False from the Catch.
                usrPrincipal.Save()
            Catch ex As Exception
                Global_Variables.frmCreateUser.Cursor = Cursors.Default
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error Creating User")
                End If
                If Global_Variables.Logging <> Logging_Mode.None Then
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Error Creating AD Account: " & ex.Message)
                End If
                If Global_Variables.Logging <> Logging_Mode.None Then
                    SL.Close()
                End If
                If Global_Variables.ImportUser = True Then
                    LogFile.WriteErrorLog(NextLine)
                End If
                LogFile.LOG_TAB("RED", "Error Creating Account:" & UserID)
                Global_Variables.STOP_ON_ERROR = True
                USERERROR = USERERROR + 1
                USER_ERROR = ErrorLevel.Red
                Return False
            End Try
            Try
                ' UserPrincipal has no ProfilePath property, so it is set through the underlying
                ' DirectoryEntry. The same entry is used below for the primary group and
                ' SET_AD_Attributes.
                deUser = CType(usrPrincipal.GetUnderlyingObject(), DirectoryEntry)
                If Not String.IsNullOrEmpty(PROFILE_VAR) Then
                    deUser.Properties("ProfilePath").Value = PROFILE_VAR
                    deUser.CommitChanges()
                End If
                ' STR_TEMP becomes the tab-separated import log line: display name,
                ' SamAccountName, UPN (an empty column when there is none) and password. The final
                ' section appends "No" for Green or "Yes" for Red.
                If Not String.IsNullOrEmpty(UPN) Then
                    STR_TEMP = DisplayName & vbTab & UserID & vbTab & UPN & vbTab & User_Password
                Else
                    STR_TEMP = DisplayName & vbTab & UserID & vbTab & vbTab & User_Password
                End If
            Catch ex As Exception
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error Settings account proeprties")
                End If
                ' Problems after Save only raise a warning, since the account already exists.
                USER_ERROR = ErrorLevel.Yellow
                USERWARNING = USERWARNING + 1
                STOP_ON_WARNING = True
            Finally
                ' USER_ERROR is still Green here unless this step's Catch lowered it. Both
                ' outcomes count the user as created.
                If USER_ERROR = ErrorLevel.Green Then

                    If Global_Variables.Logging <> Logging_Mode.None Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "User Account Created")
                    End If
                    Global_Variables.frmCreateUser.UserAccount.ForeColor = System.Drawing.Color.Blue
                    Global_Variables.frmCreateUser.UserAccount.Text = ("Completed")
                    Number_of_Imported_Users += 1 'add to users success
                Else
                    If Global_Variables.Logging <> Logging_Mode.None Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "User Account Created with Errors")
                    End If
                    Global_Variables.frmCreateUser.UserAccount.ForeColor = System.Drawing.Color.Gray
                    Global_Variables.frmCreateUser.UserAccount.Text = ("Completed")
                    Number_of_Imported_Users += 1 'add to users success
                End If
            End Try
        End If
        'ADD USER TO GROUPS HERE AND SET THEIR BASE GROUP
        If Global_Variables.frmCreateUser.ADD_GROUPS.Checked = True Then
            Try
                ' In WinNT mode, usrPrincipal and deUser were never assigned, so they reach this
                ' step as Nothing.
                Dim Group_Result As String
                ' A result holding "|" carries the primary group, and the RID before the "|" is
                ' written to PrimaryGroupID. A result that also contains "Yellow" is treated as a
                ' warning.
                Group_Result = AddUsertoGroups(Server, usrPrincipal, SL)
                If Not InStr(Group_Result, "|", CompareMethod.Text) = 0 Then
                    ' Example: a result of "1234|Yellow" writes 1234 to PrimaryGroupID and commits
                    ' it; the result is then reduced to "Yellow", so the warning branch below
                    ' runs.
                    deUser.Properties("PrimaryGroupID").Value = Group_Result.Substring(0, Group_Result.IndexOf("|"))
                    deUser.CommitChanges()
                    If Not InStr(Group_Result, "Yellow", CompareMethod.Text) = 0 Then
                        Group_Result = "Yellow"
                    End If
                    If Global_Variables.Logging <> Logging_Mode.None Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Primary Group Set:")
                    End If
                End If


                If Group_Result = "Yellow" Then
                    Global_Variables.STOP_ON_WARNING = True
                    Global_Variables.USERWARNING = Global_Variables.USERWARNING + 1  'add to the warning count so that a warning shows when completed
                    Global_Variables.USER_ERROR = ErrorLevel.Yellow
                    Global_Variables.frmCreateUser.ADDGROUPS.ForeColor = System.Drawing.Color.Gray
                    Global_Variables.frmCreateUser.ADDGROUPS.Text = ("Completed")
                Else
                    Global_Variables.frmCreateUser.ADDGROUPS.ForeColor = System.Drawing.Color.Blue
                    Global_Variables.frmCreateUser.ADDGROUPS.Text = ("Completed")
                End If
            Catch ex As Exception
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error Setting Primary Group")
                End If
            End Try
        End If
        'SET AD ATTRIBUTES USING THE SETADATTRIBUTES MODULE
        If Global_Variables.frmCreateUser.Create_User_Account.Checked = True And Not Global_Variables.Domain_Mode = Domain_Type.DOMAIN_WinNT Then
            Try
                ' SET_AD_Attributes gets the DirectoryEntry with the accepted SamAccountName and
                ' CN; a "Yellow" return counts as a warning.
                If SetADAttributes.SET_AD_Attributes(deUser, UserID, cn_Duplcate, SL) = "Yellow" Then
                    Global_Variables.STOP_ON_WARNING = True
                    Global_Variables.USERWARNING = Global_Variables.USERWARNING + 1  'add to the warning count so that a warning shows when completed
                    Global_Variables.USER_ERROR = ErrorLevel.Yellow
                End If
            Catch ex As Exception
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error Setting AD Attributes")
                End If
            End Try
        End If
        '===================================ADD AND SET USERS DIRECTORIES====================================================
        Global_Variables.frmCreateUser.ProgressBar1.Value = 45 'increase progress bar
        ' DISPOSE OF THE AD INSTANCES
        If Not IsNothing(deUser) Then
            ' Release the AD objects once groups and attributes are done. All three start as
            ' Nothing, so these checks also cover runs where they were never created.
            deUser.Dispose()
        End If
        If Not IsNothing(usrPrincipal) Then
            usrPrincipal.Dispose()
        End If

        If Not IsNothing(ctxDomain) Then
            ctxDomain.Dispose()
        End If

        ' Show the new user in the tree view without reloading it; failures here are only logged,
        ' in debugging mode.
        If Global_Variables.frmCreateUser.Create_User_Account.Checked = True Then
            Try
                If Global_Variables.Domain_Mode = Domain_Type.DOMAIN_WinNT Then
                    ' WinNT: the new user is added under the tree's top node with NEWUSER as both
                    ' key and text.
                    With Global_Variables.frmTreeView.TreeView1.TopNode
                        .Nodes.Add(NEWUSER, NEWUSER, 1, 1) 'toptreeview node
                        .EnsureVisible()
                    End With
                Else
                    If Global_Variables.Logging = Logging_Mode.debugging Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Adding User to Treeview")
                    End If
                    FullName = DisplayName
                    If FullName.Length = 0 Then
                        FullName = NEWUSER
                    End If
                    'CHECK IF DISPLAYNAME IS USED IN THE TREEVIEW
                    Temp_String = XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "DisplayName", "No")
                    ' With the DisplayName preference set to YES, the node text is the display
                    ' name, falling back to NEWUSER; otherwise it is the CN. In both branches the
                    ' node key is "CN=", the CN, a comma and the OU distinguished name.
                    If UCase(Temp_String) = "YES" Then
                        If Global_Variables.Logging = Logging_Mode.debugging Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Full Displayname:" & FullName)
                        End If
                        Dim OUNodes As TreeNode()
                        ' Find searches every level for a node whose key equals the OU box text.
                        ' It returns an array, so when no node matches, taking element 0 throws
                        ' and the Catch below logs it.
                        OUNodes = Global_Variables.frmTreeView.TreeView1.Nodes.Find(Global_Variables.frmCreateUser.strOU.Text, True)
                        If IsNothing(OUNodes) = False Then
                            ' The user is added only when the OU node's first child is not a node
                            ' with the text "Dummy".
                            If OUNodes(0).FirstNode.Text <> "Dummy" Then
                                OUNodes(0).Nodes.Add("CN=" & cn_Duplcate & "," & objOU2, FullName, "Usern", "userh")
                                If Global_Variables.Logging = Logging_Mode.debugging Then
                                    SL.WriteLine(Today & " " & TimeOfDay & " " & "User added.")
                                End If
                            End If
                        End If
                    Else
                        If Global_Variables.Logging = Logging_Mode.debugging Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "CN Displayname: " & cn_Duplcate)
                        End If
                        Dim Nodes As TreeNode()
                        Nodes = Global_Variables.frmTreeView.TreeView1.Nodes.Find(Global_Variables.frmCreateUser.strOU.Text, True)
                        If IsNothing(Nodes) = False Then
                            If Nodes(0).FirstNode.Text <> "Dummy" Then
                                Nodes(0).Nodes.Add("CN=" & cn_Duplcate & "," & objOU2, cn_Duplcate, "Usern", "userh")
                                If Global_Variables.Logging = Logging_Mode.debugging Then
                                    SL.WriteLine(Today & " " & TimeOfDay & " " & "User added.")
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Error Adding user to Treeview")
                    SL.WriteLine(Today & " " & TimeOfDay & " " & ex.Message)
                End If
            End Try
        End If


        'CREATE THE DIRECTORIES AND SET THE PERMISSIONS NECESSARY
        '=========================================================================
        ' Create Home Dir and Profile Dir
        ' ======================================================================
        If Global_Variables.frmCreateUser.Create_Dirs.Checked = True Then
            ' The directory outcome starts at 2. A failure in the home, profile or extra-directory
            ' steps sets it to 1, and the last block shows Completed only for 2.
            Create_Status = 2
            Global_Variables.frmCreateUser.ProgressBar1.Value = 55 'increase progress bar
            Global_Variables.frmCreateUser.Progress.Text = ("")
            'progress screen on the status bar
            Global_Variables.frmCreateUser.Progress.Text = ("Create Directories...")
            Global_Variables.frmCreateUser.Progress.Refresh()
            frmMain.Instance.Refresh()

            ' Create Home Dir if
            If Create_Home = True Then
                Try

                    Global_Variables.Err_Log = (" Error Creating Users Home Dir: " & strHomeFullPath)
                    ' Directory.CreateDirectory also succeeds when the folder already exists,
                    ' which is the case after the operator chose to continue at the exists prompt.
                    If Home_directory.Length <> 0 Then
                        Dim dirInfo As DirectoryInfo
                        dirInfo = Directory.CreateDirectory(strHomeFullPath)

                        If dirInfo.Exists Then
                            Create_Status = 2
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "Created Home Directory: " & strHomeFullPath)
                            End If
                        End If

                    End If

                Catch ex As Exception
                    ' A home failure sets status 1, but the profile and extra directories are
                    ' still attempted.
                    Create_Status = 1
                    Beep()
                    If Global_Variables.Logging <> Logging_Mode.None Then
                        SL.WriteLine(Today & " " & TimeOfDay & Global_Variables.Err_Log)
                    End If
                    If Global_Variables.Logging = Logging_Mode.debugging Then
                        DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message & " - " & ex.Source & vbNewLine & "Error creating Home Dir" & strHomeFullPath, "Error creating home directory")
                    End If
                End Try
            End If


            'Create Profile Dir
            If Create_Profile = True Then
                Try
                    Global_Variables.Err_Text = (" Error Creating Users Profile Dir....")
                    Global_Variables.Err_Log = (" Error Creating Users Profile Dir: " & strProfileFullPath)
                    If Profile_directory.Length <> 0 Then
                        Dim dirInfo As DirectoryInfo
                        dirInfo = Directory.CreateDirectory(strProfileFullPath)
                        ' The second profile path, when present, is created in the same Try, so a
                        ' failure on it also counts as a profile failure.
                        If Not Temp_Dir2 = Nothing Then
                            Directory.CreateDirectory(Temp_Dir2)
                        End If

                        If dirInfo.Exists Then
                            ' A home failure recorded earlier is kept; a profile success does not
                            ' reset it to 2.
                            If Create_Status = 1 Then
                                Create_Status = 1 'home dir failed
                            Else
                                Create_Status = 2 'profile dir created
                            End If
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "Created Profile Directory: " & strProfileFullPath)
                            End If
                            If Not Temp_Dir2 = Nothing Then
                                If Global_Variables.Logging <> Logging_Mode.None Then
                                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Created Profile Directory: " & Temp_Dir2)
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    If Global_Variables.Logging <> Logging_Mode.None Then
                        SL.WriteLine(Today & " " & TimeOfDay & Global_Variables.Err_Log)
                    End If
                    Beep()
                    Create_Status = 1
                    If Global_Variables.Logging = Logging_Mode.debugging Then
                        DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error creating Profile Dir")
                    End If
                End Try
            End If

            Dim Dir As String = Nothing
            Try
                ' Template variables whose trimmed, upper-cased names start with CREATEDIRECTORY
                ' each name an extra folder. Their value gets template variables, then %Username%
                ' as the SamAccountName and %Server% as NTSRV.
                For Each s In VariableList
                    If s.Name.Trim.ToUpper.StartsWith("CREATEDIRECTORY") Then
                        Dir = s.Value
                        ' Replace Variables into value
                        MyDir = Replace_Variables(s.Value)
                        MyDir = FRString(MyDir, "%Username%", UserID) ' first change the username in the string
                        MyDir = FRString(MyDir, "%Server%", strNTSRV)
                        ' Results of three characters or fewer, such as "C:\", are skipped. The
                        ' first failure stops the remaining extra folders and sets status 1.
                        If MyDir.Length > 3 Then
                            Directory.CreateDirectory(MyDir)
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "Created Directory: " & MyDir)
                            End If
                        End If
                        MyDir = Nothing
                    End If
                Next
            Catch ex As Exception
                Create_Status = 1
                If Global_Variables.Logging <> Logging_Mode.None Then
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Error Creating Directory - " & MyDir)
                End If
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error Creating Directory " & MyDir)
                End If
            End Try
            Try
                If Create_Status = 2 Then
                    Global_Variables.frmCreateUser.CreateDirs.ForeColor = System.Drawing.Color.Blue
                    Global_Variables.frmCreateUser.CreateDirs.Text = ("Completed")
                Else
                    USER_ERROR = ErrorLevel.Red
                    STOP_ON_ERROR = True
                    Global_Variables.frmCreateUser.CreateDirs.ForeColor = System.Drawing.Color.Red
                    Global_Variables.frmCreateUser.CreateDirs.Text = ("Error")
                End If
            Catch
            End Try
        End If
        '===================================================================================================================
        '================================ SHARING OF DIRECTORIES===========================================================
        '===================================================================================================================
        If Global_Variables.frmCreateUser.Create_Shares.Checked = True Then
            Try
                Dim objShrPermEntryList As New List(Of SharePermissionEntry)()
                Global_Variables.frmCreateUser.Progress.Text = ("")
                'progress screen on the status bar
                Global_Variables.frmCreateUser.Progress.Text = ("Create Shares...")
                Global_Variables.frmCreateUser.Progress.Refresh()
                frmMain.Instance.Refresh()

                ' Setup/Sleep gives a pause in seconds before sharing; Thread.Sleep takes
                ' milliseconds, so the value is multiplied by 1000. Example: "5" waits 5000 ms. A
                ' non-numeric value makes CShort throw, which skips the whole share step.
                Sleep_Time = XML.Read_XML_Value(strXMLFile, "Settings/Setup", "Sleep", "0")
                If Not CShort(Sleep_Time) = 0 Then
                    If Global_Variables.Logging = Logging_Mode.debugging Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Sleeping " & CShort(Sleep_Time) & " seconds")
                    End If
                    System.Threading.Thread.Sleep(CShort(Sleep_Time) * 1000)
                End If

                ' A profile share is made only when the template or account type names one;
                ' %UserName% in the share name becomes the folder name.
                If String.IsNullOrEmpty(strShareProfile) Then
                    Create_Profile_Share = False
                    If Global_Variables.Logging = Logging_Mode.debugging Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "No Profile share in Template")
                    End If
                Else
                    If strShareProfile.Length = 0 Then
                        If Global_Variables.Logging = Logging_Mode.debugging Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Profile share in Template is 0 in length")
                        End If
                        Create_Profile_Share = False
                    Else
                        Create_Profile_Share = True

                        Profile_sharename = FRString(Trim(strShareProfile), "%UserName%", Trim(folderNameH))
                    End If
                End If
                ' Same rule for the home share, on the NTSRV server.
                If String.IsNullOrEmpty(strShareHome) Then
                    If Global_Variables.Logging = Logging_Mode.debugging Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "No Home share in Template")
                    End If
                    Create_Home_Share = False
                Else
                    If strShareHome.Length = 0 Then
                        Create_Home_Share = False
                        If Global_Variables.Logging = Logging_Mode.debugging Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Home share in Template is 0 in length")
                        End If
                    Else
                        Create_Home_Share = True

                        Home_sharename = FRString(strShareHome, "%UserName%", Trim(folderNameH))
                    End If
                End If
                ' Share_Status and retval start at 1. Only a failed share changes Share_Status, to
                ' 3, and the two checks after the success messages read both values.
                Dim Share_Status As SharedFolder.NET_API_STATUS
                Share_Status = CType(1, SharedFolder.NET_API_STATUS)
                Global_Variables.retval = 1
                ' use the domain if search is set to any Domain controller.
                Dim Share_Domain As String
                ' Permissions are built for the connection server's domain, or for strDomain when
                ' the server is "ANY DC".
                Share_Domain = Server
                If Share_Domain.ToUpper = "ANY DC" Then
                    Share_Domain = Global_Variables.strDomain
                End If
                If Create_Profile_Share = True Then
                    ' The profile folder is shared on ProfileServer through its drive-path form,
                    ' Profile_directory, and the home folder on NTSRV through Home_directory. Each
                    ' share gets permissions from BuildSharePermission for the SamAccountName.
                    Profile_Share_Status = SharedFolder.ShareExistingFolder(Profile_sharename, "Profile Share", Profile_directory, BuildSharePermission(Share_Domain, UserID), ProfileServer)
                End If
                If Create_Home_Share = True Then
                    Home_Share_Status = SharedFolder.ShareExistingFolder(Home_sharename, "Home Share", Home_directory, BuildSharePermission(Share_Domain, UserID), strNTSRV)
                End If
                ' A share that NetShareAdd refused (a non-zero status) takes the error branch below.
                If Profile_Share_Status <> SharedFolder.NET_API_STATUS.NERR_Success Or Home_Share_Status <> SharedFolder.NET_API_STATUS.NERR_Success Then Share_Status = CType(3, SharedFolder.NET_API_STATUS)
                ' A share that was not attempted keeps status 0, so with only one share configured
                ' the other still passes this test.
                If Profile_Share_Status = SharedFolder.NET_API_STATUS.NERR_Success And Home_Share_Status = SharedFolder.NET_API_STATUS.NERR_Success Then 'API STATUS OK 0 then write to log
                    Global_Variables.frmCreateUser.Sharedirs.ForeColor = System.Drawing.Color.Blue
                    Global_Variables.frmCreateUser.Sharedirs.Text = ("Completed")
                    If Create_Profile_Share = True Then
                        If Global_Variables.Logging <> Logging_Mode.None Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Creating Profile Share: " & "\\" & ProfileServer & "\" & Profile_sharename)
                        End If
                    Else
                        If Global_Variables.Logging <> Logging_Mode.None Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "No Profile Share to Create")
                        End If
                    End If
                    If Create_Home_Share = True Then
                        If Global_Variables.Logging <> Logging_Mode.None Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Creating Home Share: " & "\\" & strNTSRV & "\" & Home_sharename)
                        End If
                    Else
                        If Global_Variables.Logging <> Logging_Mode.None Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "No Home Share to Create")
                        End If
                    End If
                End If
                'status returned with an error, the security for the share could not be set
                If Share_Status = 2 And (Global_Variables.retval = 1 Or Global_Variables.retval = 2) Or Global_Variables.retval = 2 And (Share_Status = 1 Or Share_Status = 2) Then
                    Global_Variables.frmCreateUser.Sharedirs.ForeColor = System.Drawing.Color.Gray
                    Global_Variables.frmCreateUser.Sharedirs.Text = ("Completed")
                    USER_ERROR = ErrorLevel.Red
                    STOP_ON_ERROR = True
                    If Not CBool(Global_Variables.retval) And Create_Profile_Share = True Then
                        If Global_Variables.Logging <> Logging_Mode.None Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Error Creating Share Security: " & "\\" & ProfileServer & "\" & Profile_sharename)
                        End If
                    End If
                    If Not Share_Status = -1 And Create_Home_Share = True Then
                        If Global_Variables.Logging <> Logging_Mode.None Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Error Creating Shares Security: " & "\\" & strNTSRV & "\" & Home_sharename)
                        End If
                    End If
                    ' set security error here
                    If Global_Variables.Logging <> Logging_Mode.None Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Check Security permissions for Shares for invalid name")
                    End If
                End If
                ' A status of 3 from either share marks the step as Error and raises USER_ERROR to
                ' Red.
                If Share_Status = 3 Or Global_Variables.retval = 3 Then
                    Global_Variables.frmCreateUser.Sharedirs.ForeColor = System.Drawing.Color.Red
                    Global_Variables.frmCreateUser.Sharedirs.Text = ("Error")
                    USER_ERROR = ErrorLevel.Red
                    STOP_ON_ERROR = True
                    If Not CBool(Global_Variables.retval) And Create_Profile_Share = True Then
                        If Global_Variables.Logging <> Logging_Mode.None Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Error Creating Shares: " & "\\" & strNTSRV & "\" & Profile_sharename)
                        End If

                    End If
                    If Not Share_Status = -1 And Create_Home_Share = True Then
                        If Global_Variables.Logging <> Logging_Mode.None Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Error Creating Shares: " & "\\" & strNTSRV & "\" & Home_sharename)
                        End If
                    End If
                End If
                Global_Variables.frmCreateUser.Refresh()
                Global_Variables.frmCreateUser.ProgressBar1.Value = 60 'increase progress bar
            Catch ex As Exception
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error Creating shares")
                End If
            End Try
        End If

        '===================================================================================================================
        '================================ SET Directory PERMISSIONS==========================================================
        '===================================================================================================================

        NEWSamAccountName = ""
        If Global_Variables.frmCreateUser.Dir_Security.Checked = True Then
            Try
                Dim Perm_Domain As String
                Perm_Domain = Server 'use the domain if search is set to any Domain controller
                If Perm_Domain.ToUpper = "ANY DC" Then
                    Perm_Domain = Global_Variables.strDomain
                End If
                Global_Variables.frmCreateUser.ProgressBar1.Value = 65 'increase progress bar

                'Global_Variables.retval holds the result for the home folder and Global_Variables.RET for the profile folder
                Global_Variables.RET = 1
                Home_done = False
                Profile_done = False

                Global_Variables.frmCreateUser.Progress.Text = ("")
                'progress screen on the status bar
                Global_Variables.frmCreateUser.Progress.Text = ("Set Dir Permissions...")
                Global_Variables.frmCreateUser.Refresh()
                frmMain.Instance.Refresh()
                ' Home permissions are set only when a home path was built. The result goes to
                ' both RET and retval, and RET is then reused for the profile.
                If Not Home_directory.Length = 0 Then
                    ' GO SET PERMISSIONS FOR HOME DIR
                    Global_Variables.RET = Set_Permissions(Perm_Domain, strHomeFullPath, UserID, SL)
                    Global_Variables.retval = Global_Variables.RET
                    Home_done = True

                Else
                    Home_done = False
                End If
                'SET PROFILE PERMISSIONS
                If Not Profile_directory.Length = 0 Then
                    ' When a second profile path exists, its result replaces the first profile
                    ' result in RET, so only the last call decides the profile outcome.
                    Global_Variables.RET = Set_Permissions(Perm_Domain, strProfileFullPath, UserID, SL)
                    If Not Temp_Dir2 = Nothing Then
                        Global_Variables.RET = Set_Permissions(Perm_Domain, Temp_Dir2, UserID, SL)
                    End If

                    Profile_done = True
                Else
                    Profile_done = False
                End If

                ' IF PROFILE AND HOME DIRS ARE SET THEN CHECK THEIR PERMISSIONS
                If Home_done = True And Profile_done = True Then
                    ' Both folders handled: the step shows Completed only when both results are
                    ' true; otherwise it shows Error and counts a warning.
                    If CBool(Global_Variables.retval) And CBool(Global_Variables.RET) Then
                        Global_Variables.frmCreateUser.Security.ForeColor = System.Drawing.Color.Blue
                        Global_Variables.frmCreateUser.Security.Text = ("Completed")
                        If Home_done = True And Profile_done = True Then
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "Setting Permissions on " & strHomeFullPath)
                            End If
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "Setting Permissions on " & strProfileFullPath)
                            End If
                            If Not Temp_Dir2 = Nothing Then
                                If Global_Variables.Logging <> Logging_Mode.None Then
                                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Setting Permissions on " & Temp_Dir2)
                                End If
                            End If
                        End If
                    Else
                        Global_Variables.frmCreateUser.Security.ForeColor = System.Drawing.Color.Red
                        Global_Variables.frmCreateUser.Security.Text = ("Error")
                        USER_ERROR = ErrorLevel.Yellow
                        STOP_ON_WARNING = True
                        USERWARNING = USERWARNING + 1
                        If Not CBool(Global_Variables.retval) Then
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "Setting Permissions Failed on " & Home_directory)
                            End If
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "Setting Permissions on " & Profile_directory)
                            End If
                        End If
                        If Not CBool(Global_Variables.RET) Then
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "Setting Permissions Failed on " & Profile_directory)
                            End If
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "Setting Permissions on " & Home_directory)
                            End If

                        End If
                    End If
                Else
                    ' And binds before Or, so the step is Completed when exactly one folder was
                    ' handled and its result is true. Otherwise, no folders at all still counts as
                    ' Completed, and a handled folder with a false result is an Error with a
                    ' warning.
                    If Home_done = True And CBool(Global_Variables.retval) And Not Profile_done Or Profile_done = True And CBool(Global_Variables.RET) And Not Home_done Then
                        Global_Variables.frmCreateUser.Security.ForeColor = System.Drawing.Color.Blue
                        Global_Variables.frmCreateUser.Security.Text = ("Completed")
                        If Home_done = True Then
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "Setting Permissions on " & Home_directory)
                            End If
                        End If
                        If Profile_done = True Then
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "Setting Permissions on " & Profile_directory)
                            End If
                        End If
                    Else
                        If Profile_directory.Length = 0 And Home_directory.Length = 0 Then
                            Global_Variables.frmCreateUser.Security.ForeColor = System.Drawing.Color.Blue
                            Global_Variables.frmCreateUser.Security.Text = ("Completed")
                            If Global_Variables.Logging <> Logging_Mode.None Then
                                SL.WriteLine(Today & " " & TimeOfDay & " " & "No Permissions were set")
                            End If
                        Else
                            Global_Variables.frmCreateUser.Security.ForeColor = System.Drawing.Color.Red
                            Global_Variables.frmCreateUser.Security.Text = ("Error")
                            USER_ERROR = ErrorLevel.Yellow
                            STOP_ON_WARNING = True
                            USERWARNING = USERWARNING + 1
                            If Home_done = True And Not CBool(Global_Variables.retval) Then
                                If Global_Variables.Logging <> Logging_Mode.None Then
                                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Setting Permissions Failed on " & Home_directory)
                                End If
                            End If
                            If Profile_done = True And Not CBool(Global_Variables.RET) Then
                                If Global_Variables.Logging <> Logging_Mode.None Then
                                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Setting Permissions Failed on " & Profile_directory)
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error creating shares")
                End If
            End Try
        End If
        ' retval is reset to False, so the mail step counts as failed unless Exchange_PS returns a
        ' true value.
        Global_Variables.retval = False
        '=========================================
        'CREATE USER EMAIL ACCOUNT
        '=========================================
        If Global_Variables.frmCreateUser.Create_Mail_Account.Checked = True Then
            Try
                Global_Variables.frmCreateUser.ProgressBar1.Value = 75
                strOU = strDomain
                ' Mail work needs an Exchange server in the selected server row. With none, retval
                ' stays False and the step shows Error.
                If Not strExchsvr = "" Then ' a mail server is set for the selected server
                    Global_Variables.frmCreateUser.Progress.Text = ("")
                    Global_Variables.frmCreateUser.Progress.Text = ("Creating Mail Account...")      'progress screen on the status bar
                    Global_Variables.frmCreateUser.Refresh()
                    frmMain.Instance.Refresh()
                    Dim strMailboxCmd As String = ""
                    Dim PowerShell_DC As String = ""
                    Dim AD_CMD_DEBUG As Boolean = False
                    ' The PowerShell path reads every row of the PowerShell table, and the
                    ' non-null columns of later rows overwrite earlier ones.
                    If Global_Variables.PS_VERSION = True Then
                        Dim DSN As String = strProvider + DBPATH + "UAM.mdb;User Id=admin;Password=;"
                        GuidID = Trim(Global_Variables.frmCreateUser.NUSiteName.SelectedValue)
                        Dim SQL As String = "SELECT * FROM PowerShell" ' read table info from 
                        Using myConnection As New OleDbConnection(DSN)
                            Dim myCommand As New OleDbCommand(SQL, myConnection)
                            Try
                                ' A failure reading the table is caught here, and the step carries
                                ' on with whatever columns were read before it.
                                myConnection.Open()
                                Dim myDataReader As OleDbDataReader
                                myDataReader = myCommand.ExecuteReader()
                                ' Call Records.Read to read the data into the DataReader.
                                While myDataReader.Read()
                                    '=======================================================
                                    ' CMD CREATE MAILBOX
                                    '=======================================================
                                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("CMD_add")) Then
                                        strMailboxCmd = Trim(myDataReader.GetString(myDataReader.GetOrdinal("CMD_add")))
                                    End If
                                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("DC")) Then
                                        PowerShell_DC = Trim(myDataReader.GetString(myDataReader.GetOrdinal("DC")))
                                    End If
                                    If Not myDataReader.IsDBNull(myDataReader.GetOrdinal("Debug")) Then
                                        AD_CMD_DEBUG = myDataReader.GetBoolean(myDataReader.GetOrdinal("Debug"))
                                    End If
                                End While
                                myDataReader.Close()
                            Catch ex As Exception
                                If Global_Variables.Logging = Logging_Mode.debugging Then
                                    DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error opening mdb - Exchange table")
                                End If
                            End Try
                        End Using
                        ' A Debug value of False compares equal to 0 here, which turns PowerShell
                        ' debugging off.
                        If AD_CMD_DEBUG = 0 Then
                            PowerShell_Debug = False
                        Else
                            PowerShell_Debug = True
                        End If
                        ' Fill the command's tokens: %EXServer% and %Server% both take the
                        ' Exchange server and %Storage_Group% the Exchsite value. %Database_Name%
                        ' takes the store, %Domain% the WinNT domain name, %Username% the
                        ' SamAccountName and %DC% the table's DC. Template variables and name
                        ' formatting run last.
                        PowerShell_Cmd_Full = Trim(strMailboxCmd)
                        ' Replace Variables

                        PowerShell_Cmd_Full = FRString(PowerShell_Cmd_Full, "%EXServer%", strExchsvr)
                        PowerShell_Cmd_Full = FRString(PowerShell_Cmd_Full, "%Server%", strExchsvr)
                        PowerShell_Cmd_Full = FRString(PowerShell_Cmd_Full, "%ProfileServer%", Other_Server)
                        PowerShell_Cmd_Full = FRString(PowerShell_Cmd_Full, "%EXorg%", strExchorg)
                        PowerShell_Cmd_Full = FRString(PowerShell_Cmd_Full, "%Storage_Group%", strExchsite)
                        PowerShell_Cmd_Full = FRString(PowerShell_Cmd_Full, "%Database_Name%", strExchStore)
                        PowerShell_Cmd_Full = FRString(PowerShell_Cmd_Full, "%Domain%", WinNTDomainName)
                        PowerShell_Cmd_Full = FRString(PowerShell_Cmd_Full, "%Username%", UserID)
                        PowerShell_Cmd_Full = FRString(PowerShell_Cmd_Full, "%DC%", PowerShell_DC)

                        ' REPLACE ANY OTHER VARIABLES
                        PowerShell_Cmd_Full = Replace_Variables(PowerShell_Cmd_Full)
                        PowerShell_Cmd_Full = UserNameFormat.UserName(PowerShell_Cmd_Full, Global_Variables.frmCreateUser.strFirst.Text, Global_Variables.frmCreateUser.strMiddle.Text, Global_Variables.frmCreateUser.strLast.Text)

                        PowerShell_Cmd = PowerShell_Cmd_Full
                        If Global_Variables.Logging = Logging_Mode.debugging Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "PowerShell cmd: " & PowerShell_Cmd)
                        End If
                        'Call PowerShell Script
                        Global_Variables.retval = PowerShell_Cmds.Exchange_PS(strExchsvr, UserID, PowerShell_Cmd, SL, PowerShell_Debug, Ex_Version)
                    Else
                        ' BUILD DOMAIN NAMES
                        'Change the . in the domain name to ,DC=
                        Temp_String = FRString(strOU, ".", ",DC=")
                        ' Example: strOU "corp.local" becomes "corp,DC=local" and then
                        ' "DC=corp,DC=local". Without PowerShell this name is only logged, so
                        ' retval stays False.
                        Temp_String = "DC=" & Temp_String
                        If Global_Variables.Logging = Logging_Mode.debugging Then
                            SL.WriteLine(Today & " " & TimeOfDay & " " & "Org:" & strExchorg & " Server:" & strExchsvr & " Site:" & strExchsite & " Store:" & strExchStore & " Domain name:" & Temp_String)
                        End If
                    End If
                End If
                ' When Mail_Attribute_Error is True, success is shown in gray and USER_ERROR drops
                ' to Yellow.
                If CBool(Global_Variables.retval) Then
                    If Global_Variables.Logging <> Logging_Mode.None Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Created Mail Account")
                    End If
                    If Global_Variables.Mail_Attribute_Error = True Then
                        Global_Variables.frmCreateUser.MailAccount.ForeColor = System.Drawing.Color.Gray 'show gray if error setting attributes
                        USER_ERROR = ErrorLevel.Yellow

                    Else
                        Global_Variables.frmCreateUser.MailAccount.ForeColor = System.Drawing.Color.Blue
                    End If
                    Global_Variables.frmCreateUser.MailAccount.Text = ("Completed")
                Else
                    If Global_Variables.Logging <> Logging_Mode.None Then
                        SL.WriteLine(Today & " " & TimeOfDay & " " & "Failed to create Mail Account")
                    End If
                    USER_ERROR = ErrorLevel.Yellow
                    Global_Variables.frmCreateUser.MailAccount.ForeColor = System.Drawing.Color.Red
                    Global_Variables.frmCreateUser.MailAccount.Text = ("Error")
                End If
            Catch ex As Exception
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error Creating email")
                End If
            End Try
        End If

        '=====================================================
        '        RUN COMMAND
        '=====================================================
        ' CHECK IF RUN COMMAND IS CHECKED ON CREATE USER FORM
        Global_Variables.frmCreateUser.ProgressBar1.Value = 90
        If Global_Variables.frmCreateUser.Run_script.Checked = True Then
            Try
                Global_Variables.frmCreateUser.ProgressBar1.Value = 95
                Global_Variables.frmCreateUser.Progress.Text = ("Running Command")
                Global_Variables.frmCreateUser.Refresh()
                frmMain.Instance.Refresh()
                ' BatchFileCreate holds the command line; "0" or an empty value leaves Run_script
                ' empty.
                Temp_String = XML.Read_XML_Value(strXMLFile, "Settings/RunCommands", "BatchFileCreate", "0")
                ' do not use create batch file. if set to 0 or no information in the batch file
                If Not Temp_String = "0" And Not Temp_String.Length = 0 Then
                    Run_script = Temp_String
                End If
                ' replace the variables in the script entry
                Run_script = FRString(Run_script, "%Domain%", strDomain)
                Run_script = FRString(Run_script, "%Server%", strNTSRV)
                Run_script = FRString(Run_script, "%ProfileServer%", Other_Server)
                Run_script = FRString(Run_script, "%UserName%", UserID)

                ' add exchange values and change mailbox to storage group
                Run_script = FRString(Run_script, "%EXServer%", strExchsvr)
                ' Exchange tokens: %EXSite% and %Storage_Group% both map to the Exchsite value,
                ' and %EXStore% and %Database_Name% to the store.
                Run_script = FRString(Run_script, "%EXSite%", strExchsite)
                Run_script = FRString(Run_script, "%EXorg%", strExchorg)
                Run_script = FRString(Run_script, "%EXStore%", strExchStore)
                Run_script = FRString(Run_script, "%Storage_Group%", strExchsite)
                Run_script = FRString(Run_script, "%Database_Name%", strExchStore)

                ' Template variables are filled only when VariablesExists was set in the account
                ' step, then the command goes through name formatting.
                If VariablesExists = True Then
                    Run_script = Replace_Variables(Run_script)
                End If
                Run_script = UserNameFormat.UserName(Run_script, Global_Variables.frmCreateUser.strFirst.Text, Global_Variables.frmCreateUser.strMiddle.Text, Global_Variables.frmCreateUser.strLast.Text)
                Create_Status = 3
                Global_Variables.Err_Text = " Error Running Command..."
                Global_Variables.Err_Log = " Error Running Command: " & Run_script
                ' Read create_hidden from xml file. if yes then hide command window
                Global_Variables.Hide_cmd = IIf((XML.Read_XML_Value(strXMLFile, "Settings/RunCommands", "CreateHidden", "No") = "Yes"), 0, 1)
                ' Read WaitNew from xml file. if yes then wait for the command to finish
                Global_Variables.Wait = IIf((XML.Read_XML_Value(strXMLFile, "Settings/RunCommands", "WaitNew", "No") = "Yes"), True, False)
                If Global_Variables.Logging <> Logging_Mode.None Then
                    SL.WriteLine(Today & " " & TimeOfDay & " " & "Running Script: " & Run_script)
                End If
                ' Spawn receives the wait flag and Hide_cmd, which is 0 when CreateHidden is "Yes"
                ' and 1 otherwise. A non-zero return counts as success; 0 shows Error and lowers
                ' USER_ERROR to Yellow.
                Global_Variables.retval = Executethis.Spawn(Run_script, Global_Variables.Wait, Global_Variables.Hide_cmd)
                If Global_Variables.retval <> 0 Then
                    Global_Variables.frmCreateUser.run.ForeColor = System.Drawing.Color.Blue
                    Global_Variables.frmCreateUser.run.Text = ("Completed")
                Else
                    Global_Variables.frmCreateUser.run.ForeColor = System.Drawing.Color.Red
                    Global_Variables.frmCreateUser.run.Text = ("Error")
                    If Global_Variables.Logging <> Logging_Mode.None Then
                        SL.WriteLine(Today & " " & TimeOfDay & Global_Variables.Err_Log)
                    End If
                    Beep()
                    USER_ERROR = ErrorLevel.Yellow
                End If
            Catch ex As Exception
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error Running CMD")
                End If
            End Try
        End If
        '  clean up

        Try
            ' Final clean-up: release the WinNT user object, finish and close the log, restore the
            ' cursor and report the final level.
            Global_Variables.USR = Nothing
            Global_Variables.frmCreateUser.ProgressBar1.Value = 100 'increase progress bar

            Global_Variables.frmCreateUser.Progress.Text = ("Finished")
            If Global_Variables.Logging <> Logging_Mode.None Then
                SL.WriteLine(Today & " " & TimeOfDay & " " & "User Created.")
                SL.Close()
                SL.Dispose()
            End If

            Global_Variables.frmCreateUser.Cursor = Cursors.Default
            Global_Variables.frmCreateUser.Progress.Refresh()
            ' Green and Red add a last No or Yes column to STR_TEMP for the import log; Yellow
            ' adds none and sets STOP_ON_WARNING.
            Select Case USER_ERROR
                Case ErrorLevel.Green
                    frmMain.Instance.lbStatus.Text = "User Created - " & UserID '   status bar at bottom of program for user creation
                    ' Green shows the SamAccountName on the main status bar and writes a green
                    ' tab-log entry.
                    LogFile.LOG_TAB("GREEN", " Created User " & UserID)
                    STR_TEMP = STR_TEMP & vbTab & "No"
                Case ErrorLevel.Yellow
                    LogFile.LOG_TAB("YELLOW", " Errors Creating User " & UserID)
                    STOP_ON_WARNING = True
                Case ErrorLevel.Red
                    LogFile.LOG_TAB("RED", " Errors Creating User " & UserID)
                    STOP_ON_ERROR = True
                    STR_TEMP = STR_TEMP & vbTab & "Yes"
            End Select
            'update import log file
            If ImportUser = True Then
                If Not Global_Variables.Logging = Logging_Mode.None Then
                    ' The import summary line goes to Global_Variables.SL, a separate writer from
                    ' the local SL closed above.
                    Global_Variables.SL.WriteLine(STR_TEMP)
                End If
            End If
            frmCreateNewUser.Enabled = True

        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message + " - " + ex.Source, "Error - end code")
            End If
        End Try

        ' True here means only that the run reached the end; USER_ERROR and the flags tell whether
        ' every step succeeded.
        Return True
    End Function


End Module
