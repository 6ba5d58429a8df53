' Adds a newly created user to Active Directory groups drawn from up to three sources, then
' chooses a primary group and reports how it went. One function opens a PrincipalContext and reads
' rows from the Groups table of a local Access database. Those rows belong to the selected
' template and, optionally, the selected account type. The function also copies the memberOf
' groups of the user selected in the tree view when copying, and adds the groups named in
' "%GROUP%" columns of the current import grid row. Each failure sets a shared warning code
' instead of stopping the work. The result is "Green" or "Yellow", prefixed with the primary
' group's RID and "|" when a primary group was found.
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports DevComponents.DotNetBar
Imports System.IO
Imports System.Data.OleDb
Module CreateUserAddGroups

    Dim SELECTEDGUID As String
    ''' <summary>
    ''' Built once from the global provider and folder values; the file name is appended directly,
    ''' so the folder value must already end with a path separator.
    ''' </summary>
    Dim connectionString As String = Global_Variables.strProvider & Global_Variables.DBPATH & "UAM.mdb;User Id=admin;Password=;"

    ''' <summary>
    ''' Returns "RID|Colour" when a non-Domain-Users primary group is resolved, otherwise just the
    ''' colour. The colour is "Yellow" when intError reached 3 at any step and "Green" otherwise. sw
    ''' is written to whenever Logging is not None, so it must be open in that case.
    ''' </summary>
    Public Function AddUsertoGroups(ByVal ConnectServer As String, ByVal usrPrincipal As UserPrincipal, ByVal sw As StreamWriter) As String
        Dim pt As PrincipalContext
        Dim strGroup As String
        Dim strPrimaryName As String
        Dim gp As GroupPrincipal
        Dim intError As Integer
        Dim sourceEntry As DirectoryEntry
        Try
            ' The comparison ignores case; "any dc" binds by domain name so a controller is
            ' located automatically, while anything else is treated as a server name.
            If ConnectServer.ToUpper = "ANY DC" Then
                pt = New PrincipalContext(ContextType.Domain, strDomain)
            Else
                pt = New PrincipalContext(ContextType.Domain, ConnectServer)
            End If
            ' Template groups are read only when both options are ticked; otherwise strPrimaryName
            ' stays unset and no primary group is applied later.
            If frmCreateUser.ADD_GROUPS.Checked = True And frmCreateUser.TemplateGroups.Checked = True Then
                frmCreateNewUser.Progress.Text = "Add User to Groups"
                intError = 0
                frmCreateNewUser.Progress.Refresh()
                If Logging <> Logging_Mode.None Then
                    sw.WriteLine(Today & " " & TimeOfDay & " Adding User to Groups")
                End If
                'Open Groups Table to add to groups
                Dim sqlstmt As String
                Dim cmbitem As ComboBoxItem
                Dim tmpguid As String
                Dim accountTypeGuid As String = Nothing
                Dim otherGroup As String
                cmbitem = frmCreateUser.NUTemplate.SelectedItem
                tmpguid = cmbitem.Value
                ' OleDb binds "?" placeholders by position, not by name, so the template GUID must
                ' be added first and the account type GUID second.
                sqlstmt = "SELECT * FROM Groups Where Template_GUID=?"
                If frmCreateUser.CUTemplates.SelectedIndex <> -1 Then
                    sqlstmt = "SELECT * FROM Groups Where Template_GUID=?" & " OR Template_GUID =?"
                    ' A null Tag becomes an empty string rather than Nothing, so a second
                    ' parameter is still added and both placeholders in the two-GUID query get a
                    ' value.
                    accountTypeGuid = If(CStr(frmCreateUser.CUTemplates.SelectedNode.Tag), String.Empty)
                End If
                Using MyConnection As New OleDbConnection(connectionString)
                    Dim MyCommand As OleDbCommand
                    Dim myReader As OleDbDataReader
                    MyCommand = New OleDbCommand(sqlstmt, MyConnection)
                    MyCommand.Parameters.AddWithValue("Template_GUID", If(tmpguid, String.Empty))
                    If Not IsNothing(accountTypeGuid) Then
                        MyCommand.Parameters.AddWithValue("Template_GUID2", accountTypeGuid)
                    End If
                    MyConnection.Open()
                    myReader = MyCommand.ExecuteReader()
                    While myReader.Read()
                        ' A row marks the primary group when its GUID equals its
                        ' Primary_Group_Guid. Each such row overwrites strPrimaryName, so with
                        ' several matches the last one read wins.
                        If Not myReader.IsDBNull(myReader.GetOrdinal("GUID")) And Not myReader.IsDBNull(myReader.GetOrdinal("Primary_Group_Guid")) Then
                            If myReader.GetString(myReader.GetOrdinal("GUID")) = myReader.GetString(myReader.GetOrdinal("Primary_Group_Guid")) Then
                                otherGroup = myReader.GetString(myReader.GetOrdinal("Primary_Group_Guid"))
                                If Not myReader.IsDBNull(myReader.GetOrdinal("Name")) Then
                                    strPrimaryName = myReader.GetString(myReader.GetOrdinal("Name"))
                                End If
                            End If
                        End If
                        'ignore domain users
                        If UCase(myReader.GetString(myReader.GetOrdinal("Name"))) <> "DOMAIN USERS" Then
                            ' Each group has its own handler so that one failed group only sets
                            ' the warning code and the loop moves on to the next row.
                            Try
                                gp = GroupPrincipal.FindByIdentity(pt, myReader.GetString(myReader.GetOrdinal("Name")))
                                If IsNothing(gp) Then
                                    If Logging = Logging_Mode.debugging Then
                                        sw.WriteLine(Today & " " & TimeOfDay & " Cannot Find Group: " & myReader.GetString(myReader.GetOrdinal("Name")))
                                    End If
                                    'Turn into warning
                                    intError = 3
                                Else
                                    If Logging = Logging_Mode.debugging Then
                                        sw.WriteLine(Today & " " & TimeOfDay & " Adding user to: " & gp.Name)
                                    End If
                                    gp.Members.Add(usrPrincipal)
                                    ' Save commits the membership change to the directory right
                                    ' away, group by group, so groups added before a later failure
                                    ' stay added.
                                    gp.Save()
                                End If
                            Catch ex As Exception
                                If Logging = Logging_Mode.debugging Then
                                    MessageBoxEx.Show(ex.Message, "Error Adding Group - " & myReader.GetString(myReader.GetOrdinal("Name")))
                                End If
                                intError = 3
                                If Logging <> Logging_Mode.None Then
                                    sw.WriteLine(Today & " " & TimeOfDay & " Error could not add group: " & myReader.GetString(myReader.GetOrdinal("Name")))
                                End If

                            End Try
                            ' Disposing here, after each group, keeps directory handles from
                            ' building up across many rows.
                            If Not IsNothing(gp) Then
                                gp.Dispose()
                            End If
                        End If
                    End While
                    myReader.Close()
                    MyCommand.Dispose()
                End Using

            End If
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then
                MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error Opening Groups Table")
            End If
            intError = 3
        End Try
        'Check if Copy User
        If frmCreateUser.Copy_user.Checked = True Then
            If Logging <> Logging_Mode.None Then
                sw.WriteLine(Today & " " & TimeOfDay & " Copy User groups from user: " & frmTreeView.TreeView1.SelectedNode.Text)
            End If
            ' The entry binds when its groups are first read, so that read sits in the handler;
            ' when it fails, no group is copied.
            Dim intGroups As Integer = 0
            Try
                ' The selected node's Name is used as the directory path to bind to, and its Text
                ' is used only for logging.
                sourceEntry = New DirectoryEntry(frmTreeView.TreeView1.SelectedNode.Name)
                intGroups = sourceEntry.Properties("memberOf").Count
            Catch ex As Exception
                If Logging = Logging_Mode.debugging Then
                    MessageBoxEx.Show(ex.Message, "Error Adding Group")
                End If
                If Logging <> Logging_Mode.None Then
                    sw.WriteLine(Today & " " & TimeOfDay & " Error Retrieving Group info for: " & frmTreeView.TreeView1.SelectedNode.Text)
                End If
                If Logging <> Logging_Mode.None Then
                    sw.WriteLine(Today & " " & TimeOfDay & " Groups will not be set")
                End If
                intError = 3
            End Try

            ' When binding failed above, intGroups stays 0 and this loop does nothing.
            For CopyCount As Integer = 0 To intGroups - 1
                Try
                    ' memberOf values are distinguished names, which FindByIdentity can resolve
                    ' directly.
                    gp = GroupPrincipal.FindByIdentity(pt, CStr(sourceEntry.Properties("memberof").Item(CopyCount)))
                    ' This check is case-sensitive, unlike the UCase comparison in the template
                    ' step, so a differently cased name is not skipped here.
                    If gp.Name <> "Domain Users" Then
                        If Logging = Logging_Mode.debugging Then
                            sw.WriteLine(Today & " " & TimeOfDay & " Adding user to: " & gp.Name)
                        End If
                        gp.Members.Add(usrPrincipal)
                        gp.Save()
                    End If
                Catch ex As Exception
                    intError = 3
                    If Logging <> Logging_Mode.None Then
                        sw.WriteLine(Today & " " & TimeOfDay & " Error could not add group: " & CStr(sourceEntry.Properties("memberof").Item(CopyCount)))
                    End If
                End Try
            Next
            If Not IsNothing(sourceEntry) Then
                sourceEntry.Dispose()
            End If
            If Not IsNothing(gp) Then
                gp.Dispose()
            End If
        End If
        ' Every grid column whose header reads "%GROUP%" in any case counts as a group column, so
        ' one import row can name several groups.
        If ImportUser = True Then
            Try
                For i As Int16 = 0 To frmImportUsers.DataGridView1.ColumnCount - 1
                    If UCase(frmImportUsers.DataGridView1.Columns(i).HeaderText) = "%GROUP%" And Not IsNothing(frmImportUsers.DataGridView1.CurrentRow.Cells(i).Value) Then
                        strGroup = frmImportUsers.DataGridView1.CurrentRow.Cells(i).Value
                        ' An empty cell is passed over quietly; only a name that cannot be found
                        ' counts as a warning.
                        If strGroup.Length > 0 Then
                            gp = GroupPrincipal.FindByIdentity(pt, strGroup)
                            If Not IsNothing(gp) Then
                                If Logging = Logging_Mode.debugging Then
                                    sw.WriteLine(Today & " " & TimeOfDay & " Adding user to: " & strGroup)
                                End If
                                gp.Members.Add(usrPrincipal)
                                gp.Save()
                                gp = Nothing
                                If Logging <> Logging_Mode.None Then
                                    sw.WriteLine(Today & " " & TimeOfDay & " Added user to: " & strGroup)
                                End If
                            Else
                                intError = 3
                                If Logging <> Logging_Mode.None Then
                                    sw.WriteLine(Today & " " & TimeOfDay & " Error could not add group: " & strGroup)
                                End If
                            End If
                        End If
                    End If
                Next
                If Not IsNothing(gp) Then
                    gp.Dispose()
                End If
            Catch ex As Exception
                ' One handler wraps the whole column loop, so an exception stops the remaining
                ' group columns of this row and logs the group being processed at the time.
                intError = 3
                If Logging <> Logging_Mode.None Then
                    sw.WriteLine(Today & " " & TimeOfDay & " Error could not add group: " & strGroup)
                End If
            End Try
        End If

        'Set PrimaryGroup
        Try
            ' In VB, comparing a String with Nothing treats Nothing as an empty string, so this
            ' step is skipped both when no primary row was found and when the name is empty.
            If frmCreateUser.ADD_GROUPS.Checked = True And strPrimaryName <> Nothing Then
                ' Domain Users is skipped, and the function then falls through to return only the
                ' colour.
                If UCase(strPrimaryName) <> "DOMAIN USERS" Then
                    If Logging <> Logging_Mode.None Then
                        sw.WriteLine(Today & " " & TimeOfDay & " Setting Primary Group: " & strPrimaryName & ".")
                    End If
                    gp = GroupPrincipal.FindByIdentity(pt, strPrimaryName)
                    If Logging <> Logging_Mode.None Then
                        sw.WriteLine(Today & " " & TimeOfDay & " Setting Primary Group to: " & strPrimaryName)
                    End If
                    ' SecurityIdentifier.ToString gives the standard "S-1-5-..." text form, whose
                    ' last dash-separated part is the relative ID.
                    Dim strSID As String = gp.Sid.ToString
                    ' Takes what follows the SID string's last "-". For example, a SID ending in
                    ' "-1105" gives "1105", and one ending in "-512" gives "512".
                    Dim strRID As String = strSID.Substring(strSID.LastIndexOf("-") + 1)
                    ' This early return bypasses the cleanup at the end, so gp and pt are disposed
                    ' here first.
                    If Not IsNothing(gp) Then
                        gp.Dispose()
                    End If
                    If Not IsNothing(pt) Then
                        pt.Dispose()
                    End If
                    ' For example, RID 1105 with a warning gives "1105|Yellow", and with no
                    ' warning gives "1105|Green".
                    If intError = 3 Then
                        Return strRID & "|Yellow"
                    Else
                        Return strRID & "|Green"
                    End If
                End If
            End If
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then
                MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error with Primary Group")
            End If
        End Try

        If Not IsNothing(gp) Then
            gp.Dispose()
        End If
        If Not IsNothing(pt) Then
            pt.Dispose()
        End If
        ' Redraws the form so the progress text set during the template step is shown.
        frmCreateUser.Refresh()
        If intError = 3 Then
            ' STOP_ON_WARNING is shared state; this function only ever sets it to True and never
            ' clears it.
            STOP_ON_WARNING = True
            Return "Yellow"
        Else
            Return "Green"
        End If

    End Function

End Module
