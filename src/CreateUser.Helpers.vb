' Resolves %name% placeholders from the shared VariableList and uses them to turn rows of the
' UAM.mdb tables Dir_Security and SharePermissions into folder NTFS rights and share permission
' entries for a new user. It also checks SamAccountName length and tells whether the tree view
' selection is a user node. Get_VariableList fills VariableList from the template chosen in
' NUTemplate and then overlays the template selected in CUTemplates. Replace_Variables and
' Get_Variable only see values after that list is loaded. Each method catches its own exceptions
' and shows a message only when logging is in debugging mode.
Imports System.Data.OleDb
Imports System.IO
Imports DevComponents.DotNetBar

Partial Module CreateUser


    ''' <summary>
    ''' Copies Find into a StringBuilder and replaces every %Name% token with that variable's
    ''' trimmed value, in list order. For example, "%Dept%\Home" with Dept = " Sales " gives
    ''' "Sales\Home". StringBuilder.Replace is case-sensitive, so "%dept%" would not match. On any
    ''' exception the function falls through and returns Nothing.
    ''' </summary>
    Public Function Replace_Variables(ByRef Find As String) As String
        Try
            Dim Replace As String = ""
            Dim sb As New System.Text.StringBuilder
            sb.Insert(0, Find)


            ' Variables are applied in list order, so a value that itself contains a %token% can
            ' still be replaced by a variable later in the list.
            For Each Y As variables In VariableList
                Replace = "%" & Y.Name & "%"
                sb.Replace(Replace, Y.Value.Trim)
            Next

            Return (sb.ToString)

        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then MessageBox.Show(ex.Message & " - " & ex.Source, "Error Replacing variables")
        End Try
    End Function
    ''' <summary>
    ''' Applies every Dir_Security row to Directory on Server, one account per row. It returns False
    ''' if any row's SetNTFSRights call fails or an exception occurs. Otherwise it returns True,
    ''' including when the table has no rows. A failing row does not stop the remaining rows.
    ''' </summary>
    Public Function Set_Permissions(ByVal Server As String, ByVal Directory As String, _
           ByVal NEWUSER As String, ByVal sw As StreamWriter) As Boolean
        Try

            Dim strAccount As String = ""
            Dim strOwner As String = ""
            Dim bSetOwerships As Boolean = False
            Dim strAccess As String = ""
            Dim bReplaceACL As Boolean = False
            Dim bClearAll As Boolean = False
            Dim SD As New SetNTFS.SidFunctions
            Dim eRights As Definitions.fNSR
            Dim bFlag As Boolean = True
            Dim bSetNTFSRights As Boolean = True

            Dim connectionStr As String = Global_Variables.strProvider + Global_Variables.DBPATH + "UAM.mdb;User Id=admin;Password=;"
            Dim commandStr As String = "SELECT * FROM Dir_Security"

            Using connection As New OleDbConnection(connectionStr)
                Dim command As New OleDbCommand(commandStr, connection)

                connection.Open()
                Dim reader As OleDbDataReader = command.ExecuteReader()
                While reader.Read()
                    If Not reader.IsDBNull(reader.GetOrdinal("Name")) Then
                        strAccount = Trim(reader.GetString(reader.GetOrdinal("Name")))
                        strAccount = Replace_Variables(strAccount)
                        ' %Domain% and %UserName% are replaced only after Replace_Variables, so
                        ' template variables are resolved first. A null Name leaves strAccount
                        ' holding the previous row's account.
                        strAccount = FRString(strAccount, "%Domain%", Global_Variables.strDomain)
                        strAccount = Trim(FRString(strAccount, "%UserName%", NEWUSER))
                    End If
                    ' strAccess is not cleared per row, so a null Access reuses the previous row's
                    ' access text.
                    If Not reader.IsDBNull(reader.GetOrdinal("Access")) Then
                        strAccess = Trim(reader.GetString(reader.GetOrdinal("Access")))
                        strAccess = Replace_Variables(strAccess)
                    End If
                    If Not reader.IsDBNull(reader.GetOrdinal("Owner")) Then

                        strOwner = Trim(reader.GetString(reader.GetOrdinal("Owner")))
                        strOwner = Replace_Variables(strOwner)
                        strOwner = FRString(strOwner, "%username%", NEWUSER)

                        ' Owner uses WinNTDomainName for %Domain%, while the account name above
                        ' uses strDomain.
                        strOwner = Trim(FRString(strOwner, "%Domain%", Global_Variables.WinNTDomainName))

                        ' Ownership is only set when the resolved owner equals this row's account,
                        ' ignoring case. Because the owner uses WinNTDomainName and the account
                        ' uses strDomain, both names must resolve to the same text for this to
                        ' match.
                        If UCase(strOwner) = UCase(strAccount) Then
                            If Global_Variables.Logging <> Logging_Mode.None Then sw.WriteLine(DateAndTime.Today & " " & DateAndTime.TimeOfDay & " Setting Owner of Folder " & Directory & " to " & strOwner)
                            bSetOwerships = True
                        End If
                    End If

                    ' Access text outside these four values clears bFlag, so the row is logged and
                    ' skipped rather than applied.
                    Select Case UCase(strAccess)
                        Case "FULL CONTROL"
                            eRights = Definitions.fNSR.f_SET_FULL
                        Case "CHANGE"
                            eRights = Definitions.fNSR.f_SET_CHANGE
                        Case "READ"
                            eRights = Definitions.fNSR.f_SET_READ
                        Case "NO ACCESS"
                            eRights = Definitions.fNSR.f_SET_NOACCESS
                        Case Else
                            bFlag = False
                    End Select
                    ' bReplaceACL is not reset between rows, so a null Replace column keeps the
                    ' previous row's setting.
                    If Not reader.IsDBNull(reader.GetOrdinal("Replace")) Then bReplaceACL = reader.GetBoolean(reader.GetOrdinal("Replace"))

                    If bFlag Then
                        ' Replacing the ACL also drops the folder's inherited rules for this row.
                        If bReplaceACL Then bClearAll = True
                        bFlag = SD.SetNTFSRights(Server, Directory, strAccount, eRights, bClearAll, False, False, bSetOwerships, sw)
                        If bFlag Then
                            If Global_Variables.Logging = Logging_Mode.debugging Then sw.WriteLine(DateAndTime.Today & " " & DateAndTime.TimeOfDay & " Set Permissions for " & strAccount & " - OK")
                        Else
                            If Global_Variables.Logging = Logging_Mode.debugging Then sw.WriteLine(DateAndTime.Today & " " & DateAndTime.TimeOfDay & " Set Permissions for " & strAccount & " - Error")
                            ' Any single failure makes the whole call return False and marks the
                            ' user's error level Red.
                            bSetNTFSRights = False
                            Global_Variables.USER_ERROR = ErrorLevel.Red
                            Beep()
                        End If
                    Else
                        If Global_Variables.Logging = Logging_Mode.debugging Then sw.WriteLine(DateAndTime.Today & " " & DateAndTime.TimeOfDay & " Set Permissions for " & strAccount & " not setting Permissions to " & strAccess)
                    End If
                    ' The per-row flags are reset so one row's replace or ownership setting does not
                    ' carry into the next.
                    bClearAll = False
                    Set_Permissions = True
                    bSetOwerships = False
                    bFlag = True

                End While
                reader.Close()
            End Using
            Return bSetNTFSRights
        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error Set Permissions")
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Accepts a SamAccountName of 1 to 20 characters. A longer name is still accepted when the
    ''' TruncateSamAccountName setting reads "Yes"; only a preview of the truncation is logged, and
    ''' the name itself is not changed here. An empty name is always rejected. On rejection with
    ''' logging enabled, sw is closed. An exception returns True.
    ''' </summary>
    Private Function Check_Name_Len(ByVal SamName As String, ByVal sw As StreamWriter) As Boolean
        Try
            Dim ok As Boolean = True
            ' For example, a 25-character name with the setting "Yes" logs a YELLOW line showing
            ' the first 20 characters and returns True. With any other setting it returns False,
            ' and a 0-length name returns False either way.
            If SamName.Length > 20 Or SamName.Length < 1 Then
                If XML.Read_XML_Value(Global_Variables.strXMLFile, "Settings/NameFormat", "TruncateSamAccountName", "Yes") <> "Yes" Then
                    ok = False
                End If
                ' During an import the failure is also written to the error log for the current
                ' input line. Interactive creation instead resets the progress bar and cursor
                ' before reporting.
                If Global_Variables.ImportUser Then
                    If Global_Variables.Logging <> Logging_Mode.None Then
                        If ok And SamName.Length > 20 Then
                            sw.WriteLine(DateAndTime.Today & " " & DateAndTime.TimeOfDay & " Error SamAccountName (" & SamName & ") must be less then 20 chars in length - SamAccountName will be truncated")
                        Else
                            sw.WriteLine(DateAndTime.Today & " " & DateAndTime.TimeOfDay & " Error SamAccountName (" & SamName & ") must be between 1 and 20 chars in length - user not added")
                            sw.Close()
                        End If
                    End If
                    frmMain.Instance.lbStatus.Text = "SamAccountName not correct length."
                    If ok And SamName.Length > 20 Then
                        LogFile.LOG_TAB("YELLOW", " SamAccountName too Long truncating to " & SamName.Substring(0, 20))
                        Return True
                    End If
                    LogFile.LOG_TAB("RED", " Error Creating User - Name not correct length (1-20chars) " & SamName)
                    If Global_Variables.ImportUser Then LogFile.WriteErrorLog(Global_Variables.NextLine)
                    Return False
                Else
                    If ok And SamName.Length > 20 Then
                        sw.WriteLine(DateAndTime.Today & " " & DateAndTime.TimeOfDay & " Warning SamAccountName (" & SamName & ") must be less then 20 chars in length - SamAccountName will be truncated")
                        LogFile.LOG_TAB("YELLOW", " SamAccountName too Long truncating to " & SamName.Substring(0, 20))
                        Return True
                    End If
                    frmMain.Instance.Cursor = Cursors.Default
                    Beep()
                    Global_Variables.frmCreateUser.ProgressBar1.Value = 0
                    Global_Variables.frmCreateUser.Progress.Text = Nothing
                    Global_Variables.frmCreateUser.Progress.Refresh()
                    frmMain.Instance.lbStatus.Text = "Name not correct length."
                    If Global_Variables.Logging <> Logging_Mode.None Then
                        sw.WriteLine(DateAndTime.Today & " " & DateAndTime.TimeOfDay & " Error SamAccountName (" & SamName & ") must be between 1 and 20 chars in length - user not added")
                        sw.Close()
                    End If
                    LogFile.LOG_TAB("RED", " Error Creating User - Name not correct length (1-20chars) " & SamName)
                    Return False
                End If
            End If

        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error checking name length")
        End Try
        Return True

    End Function
    ''' <summary>
    ''' Returns the value of the variable named Find, looked up in VariableList. A Nothing Find
    ''' raises on ToUpper, which is caught and returns Nothing.
    ''' </summary>
    Public Function Get_Variable(ByVal Find As String) As String
        Try
            Dim strValue As String = Nothing
            For Each vars As variables In VariableList
                ' Both sides are upper-cased, so a name matches in any case. The last match wins,
                ' and no match returns Nothing.
                If Find.ToUpper = vars.Name.ToUpper Then strValue = vars.Value
            Next
            Return (strValue)
        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then MessageBox.Show(ex.Message & " - " & ex.Source, "Error getting Attribute")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Loads template variables into VariableList in two passes: first the NUTemplate selection,
    ''' then the CUTemplates selection as an overlay. The list is never cleared here, so calling it
    ''' again appends the base template's rows a second time.
    ''' </summary>
    Public Sub Get_VariableList()
        Try

            Dim strValue As String = Nothing
            Dim strGUID As String
            Dim bfound As Boolean
            Dim Sql As String
            Dim dbProvider As String = Global_Variables.strProvider + Global_Variables.DBPATH + "UAM.mdb;User Id=admin;Password=;"
            Dim item As ComboBoxItem
            Dim strTemplate As String
            item = DirectCast(Global_Variables.frmCreateUser.NUTemplate.SelectedItem, ComboBoxItem)
            ' If no template item is selected, the cast or Value access raises and the catch
            ' leaves VariableList as it was.
            strTemplate = item.Value
            strGUID = Nothing


            Sql = "SELECT * FROM TemplateVariables Where GUID=?"
            bfound = False
            Using connection As New OleDbConnection(dbProvider)
                Dim comm As OleDbCommand = New OleDbCommand(Sql, connection)
                ' OleDb parameters are positional, so the name "@GUID" only labels the single ?
                ' placeholder. A Nothing template value is sent as an empty string.
                comm.Parameters.AddWithValue("@GUID", If(strTemplate, ""))
                ' Create a OleDbDataReader and populate it with data. 
                connection.Open()
                Dim dr As OleDbDataReader = comm.ExecuteReader()
                While (dr.Read())
                    ' A null attribute or value column makes GetString raise, which ends loading
                    ' for all remaining rows.
                    VariableList.Add(New variables(dr.GetString(dr.GetOrdinal("Template_Variables_Attribute")), dr.GetString(dr.GetOrdinal("Template_Variables_Value"))))

                End While
                dr.Close()
                connection.Close()
                comm.Dispose()
                connection.Dispose()
            End Using
            ' The overlay pass runs only when CUTemplates has a selection, and it looks rows up by
            ' that node's Tag.
            If Global_Variables.frmCreateUser.CUTemplates.SelectedIndex <> -1 Then
                strGUID = Global_Variables.frmCreateUser.CUTemplates.SelectedNode.Tag

                Sql = "SELECT * FROM TemplateVariables Where GUID=?"
                Using connection As New OleDbConnection(dbProvider)
                    Dim comm As OleDbCommand = New OleDbCommand(Sql, connection)
                    comm.Parameters.AddWithValue("@GUID", If(strGUID, ""))
                    ' Create a OleDbDataReader and populate it with data. 
                    connection.Open()
                    Dim dr As OleDbDataReader = comm.ExecuteReader()
                    While (dr.Read())
                        For Each V As variables In VariableList
                            ' Matching ignores case and updates every entry with that name; an
                            ' unmatched name is appended. For example, base Dept=Sales with
                            ' overlay Dept=HR and Site=North leaves Dept=HR and adds Site=North.
                            If dr.GetString(dr.GetOrdinal("Template_Variables_Attribute")).ToUpper = V.Name.ToUpper Then
                                V.Value = dr.GetString(dr.GetOrdinal("Template_Variables_Value"))
                                bfound = True
                            End If
                        Next
                        If Not bfound Then VariableList.Add(New variables(dr.GetString(dr.GetOrdinal("Template_Variables_Attribute")), dr.GetString(dr.GetOrdinal("Template_Variables_Value"))))

                        ' Cleared so the next overlay row starts its match search fresh.
                        bfound = False
                    End While
                    dr.Close()
                    connection.Close()
                    comm.Dispose()
                    connection.Dispose()
                End Using
            End If
        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then MessageBox.Show(ex.Message & " - " & ex.Source, "Error getting Attribute")
        End Try
    End Sub

    ''' <summary>
    ''' Builds one SharePermissionEntry per SharePermissions row, resolving each account name to a
    ''' SID on Server. An exception ends the function without a return value, so the caller gets
    ''' Nothing.
    ''' </summary>
    Private Function BuildSharePermission(ByVal Server As String, ByVal User As String) As List(Of SharePermissionEntry)
        Try
            Dim Shares As New List(Of SharePermissionEntry)
            Dim strAccountSid As String
            Dim strAccess As String = ""
            Dim strName As String = ""
            Dim WinNTDomainName As String = ""
            Dim bReplace As Boolean = False
            Dim iCounter As Short = 0
            Dim strFullUser As String = ""
            Dim SD As New SetNTFS.SidFunctions

            Dim connectionStr As String = Global_Variables.strProvider + Global_Variables.DBPATH + "UAM.mdb;User Id=admin;Password=;"
            Dim commandStr As String = "SELECT * FROM SharePermissions "

            Using connection As New OleDbConnection(connectionStr)
                Dim command As New OleDbCommand(commandStr, connection)

                connection.Open()
                Dim reader As OleDbDataReader = command.ExecuteReader()

                While reader.Read()
                    ' A null Access reads as empty. Name is only read when it is not null, so a
                    ' null Name keeps the previous row's value.
                    strAccess = ""
                    If Not reader.IsDBNull(reader.GetOrdinal("Access")) Then
                        strAccess = Trim(reader.GetString(reader.GetOrdinal("Access")))
                    End If
                    If Not reader.IsDBNull(reader.GetOrdinal("Name")) Then
                        strName = Trim(reader.GetString(reader.GetOrdinal("Name")))
                        strName = Replace_Variables(strName)
                    End If

                    ' The whole name is upper-cased before %USERNAME% is replaced, so only the
                    ' user part keeps its case. For example, "dom\%username%" with User "jsmith"
                    ' becomes "DOM\jsmith".
                    strFullUser = strName.ToUpper.Replace("%USERNAME%", User)

                    strAccountSid = SD.ConvertUsernameToSidByte(strFullUser, Server).ToString

                    Dim SharePer As SharedFolder.SharePermissions
                    ' Access text passes through Replace_Variables before matching, so a row may
                    ' name a variable such as "%ShareAccess%" instead of a literal level.
                    strAccess = Replace_Variables(strAccess)
                    Select Case UCase(Trim(strAccess))
                        Case "READ"
                            SharePer = SharedFolder.SharePermissions.Read
                        Case "CHANGE"
                            SharePer = SharedFolder.SharePermissions.Change
                        Case "FULL CONTROL"
                            SharePer = SharedFolder.SharePermissions.FullControl
                        ' Any access text other than Read, Change or Full Control, including an
                        ' empty one, grants the least access, Read.
                        Case Else
                            SharePer = SharedFolder.SharePermissions.Read
                    End Select

                    ' Every entry is recorded against strDomain, whatever domain the row's Name
                    ' refers to.
                    Shares.Add(New SharePermissionEntry(Global_Variables.strDomain, strAccountSid, SharePer, True))

                    iCounter += 1
                End While
                reader.Close()
                connection.Dispose()
            End Using
            BuildSharePermission = Shares

        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Share Permissions error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function
    ''' <summary>
    ''' Reports a user as selected when the selected tree node's image key is one of the three user
    ''' icons. With no selected node, the property access raises and the catch returns False.
    ''' </summary>
    Private Function UserIsSelected() As Boolean
        Try
            Dim Select_Image_Key As String
            Select_Image_Key = Global_Variables.frmTreeView.TreeView1.SelectedNode.SelectedImageKey
            If Select_Image_Key = "Usern" Then
                Return True
            ElseIf Select_Image_Key = "DisabledUser" Then
                Return True
            ElseIf Select_Image_Key = "Userh" Then
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Holds one template variable. Value is writable so the overlay pass in Get_VariableList can
    ''' replace a base template's value in place.
    ''' </summary>
    Public Class variables
        Public Property Name As String
        Public Property Value As String
        Public Sub New(ByVal _Name As String, ByVal _Value As String)
            Name = _Name
            Value = _Value
        End Sub
    End Class

End Module
