Imports System.DirectoryServices
Imports System.IO
Imports DevComponents.DotNetBar

Module SetADAttributes
    ''' <summary>
    ''' Applies every row of the W2K table in UAM.mdb to the directory entry DE, committing each
    ''' attribute separately so one bad value does not stop the rest. Each row supplies Attribute,
    ''' Value and TYPE. A Value of %PROMPT% asks the user; any other Value is a template expanded
    ''' through the placeholder chain below.
    ''' </summary>
    Public Function SET_AD_Attributes(ByVal DE As DirectoryEntry, ByVal SamAccountName As String, ByVal CNname As String, ByVal sw As StreamWriter) As String
        'Set AD Attributes
        Dim strValue As String
        Dim StrTextAreaName As String
        Dim StrTextValueBox As String
        ' DoNotSetAD carries a failed commit from the Catch into the Finally logging and is reset
        ' after each attribute.
        Dim DoNotSetAD As Boolean = False
        Dim UPN_Already_Exist_UNABLE_TO_COMMIT As Boolean = False
        Dim strSKIPPROMPT As String = ""
        Dim strInput As String = ""
        Dim strResults As String
        Dim strDisplayName As String = ""
        ' The result starts as "Green" and is only ever lowered to "Yellow": by a failed
        ' conversion or commit, an existing UPN, or an error while reading rows.
        SET_AD_Attributes = "Green"
        If Logging <> Logging_Mode.None Then sw.WriteLine(Today & " " & TimeOfDay & " Setting AD Properties")
        ' Refreshing the label and the main form shows the status before the blocking database and
        ' directory work begins.
        frmCreateUser.Progress.Text = "Setting AD Properties"
        frmCreateUser.Progress.Refresh()
        frmMain.Instance.Refresh()
        Dim strUserTemplateSQL As String
        Dim strUserTemplateProvider As String
        strUserTemplateSQL = vbNullString
        ' Builds the OleDb connection string for UAM.mdb under DBPATH from the provider prefix in
        ' strProvider.
        strUserTemplateProvider = strProvider & DBPATH & "UAM.mdb;User Id=admin;Password=;"
        Dim Personal_NU_User_Template_Selected As ComboBoxItem = CType(frmCreateUser.NUTemplate.SelectedItem, ComboBoxItem)
        Dim strTemplateSelected = Personal_NU_User_Template_Selected.Value
        Dim strsql As String = "SELECT * FROM W2K"
        Dim j As Integer = 0
        Using conn As New OleDb.OleDbConnection(strUserTemplateProvider)
            Dim cmd As New OleDb.OleDbCommand(strsql, conn)
            ' Opening the connection and running the reader happen outside the Try below, so
            ' failures there propagate to the caller instead of returning "Yellow".
            conn.Open()
            Dim NUseDataReader As OleDb.OleDbDataReader
            NUseDataReader = cmd.ExecuteReader

            Try
                While NUseDataReader.Read 'get values for groups from selected template
                    Dim strPropertyType As String
                    ' TYPE is upper-cased so the BOOLEAN and INTEGER cases match however the value
                    ' is stored.
                    strPropertyType = NUseDataReader.GetString(NUseDataReader.GetOrdinal("TYPE")).ToUpper

                    'Set AD Attributes
                    If NUseDataReader.GetString(NUseDataReader.GetOrdinal("Value")).ToUpper = "%PROMPT%" Then
                        'Check XML File for Skip Prompt Value
                        strSKIPPROMPT = XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "SkipPrompt", "NO")

                        ' The user is prompted whenever a single user is created. During an
                        ' import, the prompt appears only while SkipPrompt is "NO" in any case;
                        ' the setting defaults to "NO", so imports prompt unless it is changed.
                        If (ImportUser = True And UCase(strSKIPPROMPT) = "NO") Or ImportUser = False Then
                            'Get value for property
                            strInput = InputBox("Enter Value for '" & NUseDataReader.GetString(NUseDataReader.GetOrdinal("Attribute")) & "'", "Enter value", "")
                            ' An empty answer, which InputBox also returns on Cancel, leaves the
                            ' attribute untouched without lowering the result.
                            If strInput.Length <> 0 Then
                                Try
                                    Select Case strPropertyType
                                        ' Convert.ToBoolean takes "True" or "False" in any case,
                                        ' and Convert.ToInt32 needs a whole number. Text such as
                                        ' "yes" or "12a" throws here and is handled below as a
                                        ' failed attribute.
                                        Case "BOOLEAN"
                                            DE.Properties(NUseDataReader.GetString(NUseDataReader.GetOrdinal("Attribute"))).Value = Convert.ToBoolean(strInput)
                                        Case "INTEGER"
                                            DE.Properties(NUseDataReader.GetString(NUseDataReader.GetOrdinal("Attribute"))).Value = Convert.ToInt32(strInput)
                                        Case Else
                                            DE.Properties(NUseDataReader.GetString(NUseDataReader.GetOrdinal("Attribute"))).Value = strInput
                                    End Select
                                    'DirectoryServices
                                    DE.CommitChanges()
                                Catch ex As Exception
                                    If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error Adding Attributes")
                                    SET_AD_Attributes = "Yellow"
                                    DoNotSetAD = True
                                Finally
                                    ' Successes are logged only in debugging mode, but failures
                                    ' are logged in every mode except None.
                                    If DoNotSetAD = False Then
                                        If Logging = Logging_Mode.debugging Then
                                            sw.WriteLine(Today & " " & TimeOfDay & " Setting " & NUseDataReader.GetString(NUseDataReader.GetOrdinal("Attribute")) & ", " & strInput)
                                        End If
                                    Else
                                        If Logging <> Logging_Mode.None Then
                                            sw.WriteLine(Today & " " & TimeOfDay & " Error setting " & NUseDataReader.GetString(NUseDataReader.GetOrdinal("Attribute")) & ", " & strInput)
                                        End If
                                    End If
                                    DoNotSetAD = False
                                End Try
                            End If
                        End If
                        'Get User Name if it has a variable or not
                    Else
                        If CreateUser.VariablesExists = True Then
                            ' Template values go through a fixed chain of steps. First come the
                            ' creation form's variables (when any exist), then name formatting
                            ' from the first, middle and last name. Then %Domain%,
                            ' %SAMAccountName%, %CNName% and %UserName% are filled in, and during
                            ' an import the grid columns last.
                            strResults = CreateUser.Replace_Variables(NUseDataReader.GetString(NUseDataReader.GetOrdinal("Value")))
                        Else
                            strResults = NUseDataReader.GetString(NUseDataReader.GetOrdinal("Value"))
                        End If

                        'Replace Variables
                        strResults = UserNameFormat.UserName(strResults, frmCreateUser.strFirst.Text, frmCreateUser.strMiddle.Text, frmCreateUser.strLast.Text)

                        'Construct User Logon Name
                        strResults = Find_Replace_String.FRString(strResults, "%Domain%", strDomain)
                        'get Value for SAMAccountName
                        strResults = Find_Replace_String.FRString(strResults, "%SAMAccountName%", SamAccountName)
                        'Get Value for display name
                        strResults = Find_Replace_String.FRString(strResults, "%CNName%", CNname)
                        'Get User Name
                        strDisplayName = DE.Name.ToString
                        ' DE.Name holds the relative name, e.g. "CN=Test User", so removing the
                        ' prefix leaves "Test User" for %UserName%.
                        strDisplayName = strDisplayName.Replace("cn=", "")
                        strDisplayName = strDisplayName.Replace("CN=", "")
                        strResults = Find_Replace_String.FRString(strResults, "%UserName%", strDisplayName)

                        'Replace if Any Excel File fields
                        If ImportUser = True Then
                            Dim intClmUserInfo As Short
                            ' During an import, each column's header text is passed to FRString as
                            ' the search text, with that column's cell in row
                            ' Current_Import_Record as the replacement.
                            For intClmUserInfo = 0 To frmImportUsers.DataGridView1.ColumnCount - 1
                                StrTextAreaName = frmImportUsers.DataGridView1.Columns.Item(intClmUserInfo).HeaderText
                                StrTextValueBox = frmImportUsers.DataGridView1.Rows(Current_Import_Record).Cells(intClmUserInfo).Value
                                strResults = Find_Replace_String.FRString(strResults, StrTextAreaName, StrTextValueBox)
                                frmImportUsers.DataGridView1.Rows(Current_Import_Record).Cells(intClmUserInfo).Value = StrTextValueBox
                                frmImportUsers.DataGridView1.Columns.Item(intClmUserInfo).HeaderText = StrTextAreaName
                            Next
                        End If

                        ' The flag is reset for each row so that an earlier duplicate UPN does not
                        ' block later attributes. Below, a result that is empty or still contains
                        ' any "%" (such as an unresolved placeholder) is skipped without lowering
                        ' the result.
                        UPN_Already_Exist_UNABLE_TO_COMMIT = False
                        'Make Sure Not NULL or 0 lenth.
                        If InStr(1, strResults, "%", CompareMethod.Text) = 0 And strResults <> "" Then
                            'Unique UPN unable to commit
                            If UCase(NUseDataReader.GetString(NUseDataReader.GetOrdinal("Attribute"))) = "DISPLAYNAME" Then strDisplayName = strResults
                            ' For userPrincipalName, UPN_SEARCH is checked first. When it returns
                            ' True, the attribute is not written and the result becomes "Yellow".
                            If UCase(NUseDataReader.GetString(NUseDataReader.GetOrdinal("Attribute"))) = "USERPRINCIPALNAME" Then
                                UPN_Already_Exist_UNABLE_TO_COMMIT = UPN_SEARCH(strResults)
                                If UPN_Already_Exist_UNABLE_TO_COMMIT = True Then
                                    SET_AD_Attributes = "Yellow"
                                    If Logging <> Logging_Mode.None Then sw.WriteLine(Today & " " & TimeOfDay & " UPN aleardy Exists: " & strResults)
                                    If Logging <> Logging_Mode.None Then sw.WriteLine(Today & " " & TimeOfDay & " UPN not set")
                                    ' strValue gets one comma-terminated entry per UPN row, with
                                    ' an empty entry when the UPN was skipped.
                                    strValue = strValue & ","
                                Else
                                    strValue = strValue & strResults & ","
                                End If
                            End If
                            'Set Ad Attributes
                            If UPN_Already_Exist_UNABLE_TO_COMMIT = False Then
                                ' This uses the same per-attribute conversion, commit and logging
                                ' as the prompted branch above.
                                Try
                                    Select Case strPropertyType
                                        Case "BOOLEAN"
                                            DE.Properties(NUseDataReader.GetString(NUseDataReader.GetOrdinal("Attribute"))).Value = Convert.ToBoolean(strResults)
                                        Case "INTEGER"
                                            DE.Properties(NUseDataReader.GetString(NUseDataReader.GetOrdinal("Attribute"))).Value = Convert.ToInt32(strResults)
                                        Case Else
                                            DE.Properties(NUseDataReader.GetString(NUseDataReader.GetOrdinal("Attribute"))).Value = strResults
                                    End Select
                                    'DirectoryServices
                                    DE.CommitChanges()
                                Catch ex As Exception
                                    If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error Adding Attributes")
                                    SET_AD_Attributes = "Yellow"
                                    DoNotSetAD = True
                                Finally
                                    If DoNotSetAD = False Then
                                        If Logging = Logging_Mode.debugging Then
                                            sw.WriteLine(Today & " " & TimeOfDay & " Setting " & NUseDataReader.GetString(NUseDataReader.GetOrdinal("Attribute")) & ", " & strResults)
                                        End If
                                    Else
                                        If Logging <> Logging_Mode.None Then
                                            sw.WriteLine(Today & " " & TimeOfDay & " Error setting " & NUseDataReader.GetString(NUseDataReader.GetOrdinal("Attribute")) & ", " & strResults)
                                        End If
                                    End If
                                    DoNotSetAD = False
                                End Try
                            End If
                        End If
                    End If
                End While

            Catch ex As Exception
                ' An exception outside the per-attribute Try blocks ends processing of the
                ' remaining rows and returns "Yellow". Examples are GetString on a null column or
                ' a missing column name.
                If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error Adding AD Attributes")
                If Logging <> Logging_Mode.None Then sw.WriteLine(Today & " " & TimeOfDay & " Error setting AD Properties: " & ex.Message)
                SET_AD_Attributes = "Yellow"
            End Try

            'close everything
            NUseDataReader.Close()
            ' The reader is closed before the connection, and the Using block disposes the
            ' connection on exit.
            conn.Close()
        End Using
    End Function
End Module
