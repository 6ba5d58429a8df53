' A three-page wizard that gathers directory user accounts and then runs one bulk task on them.
' Page one builds the selection from users and groups found by LDAP search (or by walking a WinNT
' domain), from OUs in a tree that loads its children on first expansion, or from names imported
' from a file. Moving to page three turns every checked user, every user member of a checked group
' and every user under a checked OU into a row of DataGridView1, whose hidden last column holds
' the ADsPath. btnStart_Click then calls a helper for each still-ticked row and writes each result
' into the Task column. The Page field decides which tab is shown, TotalUsers counts rows while
' populating and accounts while running, and the task is identified everywhere by the text of the
' node selected in TreeView2.
Imports System.DirectoryServices
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports UAM.W2K

Public Class frmMulti_User
    ''' <summary>
    ''' Current wizard page, 1 to 3. Only one of TabPage1 to TabPage3 sits in TabControl1 at a time;
    ''' the Next and Prev handlers change this number and swap in the matching tab, so the value and
    ''' the visible tab must always move together.
    ''' </summary>
    Private Page As Integer = 1
    ''' <summary>
    ''' Running count shared by several methods with different meanings: btnPopulateUsers_Click and
    ''' GetOUUsers count the rows they add, while btnStart_Click resets it and counts the accounts
    ''' it acts on.
    ''' </summary>
    Private TotalUsers As Integer

#Region "Next Click"

    ''' <summary>
    ''' Advances the wizard one page. Leaving page 2 is refused until a task is picked and, for
    ''' Delete Users with mail deletion ticked, until an Exchange version is chosen in coEmail;
    ''' these checks run before Page changes, so a refusal leaves the wizard where it was.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        'Check to see if a Task is selected before haveing the user click next
        If Page = 2 Then
            If IsNothing(TreeView2.SelectedNode) Then
                lbStatus.Text = "Select Task before procceding"
                Exit Sub
            Else
                ' The task is recognised by its node text; the same strings are matched in
                ' btnPopulateUsers_Click, btnStart_Click and TreeView2_AfterSelect, so renaming a
                ' node in TreeView2 means changing all four.
                If TreeView2.SelectedNode.Text = "Delete Users" Then
                    If chkMail.Checked And coEmail.Text = "" Then
                        ' Only coEmail's text is checked, so any version picked from the list
                        ' satisfies the rule.
                        DevComponents.DotNetBar.MessageBoxEx.Show("When deleting email you must select the version of Exchange" & vbNewLine & _
                                                                     "in Use from the drop down box.", "Select Exchange version")
                        coEmail.Focus()
                        ' Opening the list shows the versions that form load read from the XML
                        ' settings file.
                        coEmail.DroppedDown = True
                        Exit Sub
                    End If
                End If
            End If
        End If

        Try
            'increment page control
            Page += 1

            'If page is greater than 1 then enable the back button
            If Page > 1 Then
                btnPrev.Enabled = True
            End If

            'If page is 3 then disable the next button
            If Page = 3 Then
                ' Page 3 is the last step, so Next is turned off here and turned back on by
                ' btnPrev_Click.
                btnNext.Enabled = False
            End If

            'Switch to handle page selection
            Select Case Page
                Case 1

                ' From page 1 to 2, TabPage1 leaves the control and TabPage2 takes index 0, so the
                ' tab strip only ever shows the current step.
                Case 2

                    TabControl1.TabPages.Remove(TabPage1)
                    TabControl1.TabPages.Insert(0, TabPage2)
                    lbStatus.Text = "Select Task"
                Case 3

                    TabControl1.TabPages.Remove(TabPage2)
                    TabControl1.TabPages.Insert(0, TabPage3)
                    ' The grid is filled only when it is empty, so coming back to page 3 keeps the
                    ' rows and any Task results; clearing the rows with btnClearAllUsers makes the
                    ' next visit rebuild them from the page-one selection.
                    If DataGridView1.RowCount = 0 Then
                        lbStatus.Text = "Populating users..."
                        ' Refresh lets the "Populating users..." text paint before the directory
                        ' queries block the UI thread.
                        TabControl1.Refresh()
                        ' The populate handler is called directly with this handler's arguments;
                        ' it reads TreeView2's selected node, which the page-2 check above has
                        ' already required.
                        btnPopulateUsers_Click(sender, e)
                    End If
                    lbStatus.Text = "Ready."
            End Select
        Catch ex As Exception
            ' Errors are shown only when Logging is in debugging mode; otherwise the exception is
            ' dropped, and Page may already have been incremented.
            If Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error in Wizard pages")
            End If
        End Try
    End Sub
#End Region

#Region "Prev Click"
    ''' <summary>
    ''' Steps the wizard back one page, mirroring btnNext_Click: the tab of the page being left is
    ''' removed and the earlier tab is reinserted at index 0.
    ''' </summary>
    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        Try
            'Decrement page number
            Page -= 1


            'If page is 1 then disable back button
            If Page = 1 Then
                ' Page 1 has nothing before it, so Back is disabled until btnNext_Click enables it
                ' again.
                btnPrev.Enabled = False
            End If

            'If page is less than 3 then enable next page
            If Page < 3 Then
                btnNext.Enabled = True
            End If

            'Switch statement to handle page selection

            Select Case Page
                Case 1
                    TabControl1.TabPages.Remove(TabPage2)
                    TabControl1.TabPages.Insert(0, TabPage1)
                    lbStatus.Text = "Select Users"
                Case 2
                    TabControl1.TabPages.Remove(TabPage3)
                    TabControl1.TabPages.Insert(0, TabPage2)
                    lbStatus.Text = "Select Task"
                Case 3
                    TabControl1.TabPages.Insert(0, TabPage2)
                    lbStatus.Text = "Select Task"
            End Select
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error in Wizard pages")
            End If
        End Try
    End Sub
#End Region

#Region "Go Button"
    ''' <summary>
    ''' Lists domain users in UserList. In LDAP mode the filter text becomes the SamAccountName
    ''' value of the search, so the default "*" lists every user and a typed pattern such as j* is
    ''' matched as a wildcard; in WinNT mode the filter is ignored and every domain child of class
    ''' User is listed.
    ''' </summary>
    Private Sub BtnShowUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnShowUsers.Click
        Dim sVal As String = "*"
        Dim oRoot As DirectoryEntry

        Try


            Global_Variables.User_Count = 0
            Me.Cursor = Cursors.WaitCursor
            Me.Refresh()

            ' ListView.Clear drops columns as well as items, which is why the single "Users"
            ' column is added back and sized to the client width less a scrollbar.
            UserList.Clear()
            UserList.Columns.Add("Users")
            UserList.Columns(0).Width = UserList.ClientSize.Width - SystemInformation.VerticalScrollBarWidth

            ' Length is an Integer used as a condition, so any non-zero length counts as True and
            ' an empty box keeps "*".
            If UserFilter.Text.Length Then
                sVal = UserFilter.Text
            End If

            If Global_Variables.Domain_Mode <> Domain_Type.DOMAIN_WinNT Then


                oRoot = New DirectoryEntry("LDAP://" & Global_Variables.strDomain)
                Dim oSearcher As New DirectorySearcher(oRoot)
                oSearcher.Filter = "(&(objectCategory=person)(objectClass=user)(SamAccountName=" & sVal & "))"
                oSearcher.SearchScope = SearchScope.Subtree
                oSearcher.PropertiesToLoad.Add("name")
                oSearcher.PropertiesToLoad.Add("ADSPATH")

                Dim oResults As SearchResult
                Dim oResultsColl As SearchResultCollection = oSearcher.FindAll()
                For Each oResults In oResultsColl

                    ' The item key is the full ADsPath, read back later as the item's Name when
                    ' the grid is filled; the text is the entry's Name minus its first three
                    ' characters, so "CN=Jane Doe" shows as "Jane Doe". GetDirectoryEntry is
                    ' called twice per result, once for each value.
                    UserList.Items.Add(oResults.GetDirectoryEntry().Path.ToString(), _
                    oResults.GetDirectoryEntry().Name.ToString().Substring(3), "User")


                Next

                oResultsColl.Dispose()
                oSearcher.Dispose()
                oRoot.Dispose()
            Else
                oRoot = New DirectoryEntry("WinNT://" & Global_Variables.strDomain)

                Dim oChildDirEntry As DirectoryEntry

                ' WinNT children include users, groups and other objects; only entries whose
                ' SchemaClassName is "User" are listed, and their Name is used as it stands.
                For Each oChildDirEntry In oRoot.Children

                    If oChildDirEntry.SchemaClassName = "User" Then
                        UserList.Items.Add(oChildDirEntry.Path, oChildDirEntry.Name.ToString(), "User")

                    End If
                Next

                oChildDirEntry.Dispose()
                oRoot.Dispose()

            End If


            UserList.Sort()

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' The cursor is reset on both paths so a failed search does not leave the wait cursor
            ' showing.
            Me.Cursor = Cursors.Default
            If Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error getting users")
            End If
        End Try


    End Sub
#End Region

#Region "Form Load"
    ''' <summary>
    ''' Prepares the wizard: only TabPage1 stays in the control, and in LDAP mode the OU tree and
    ''' the attribute list for Change AD Attributes are loaded. A second, separate Try then fills
    ''' coEmail from the settings file, so a directory failure does not stop the Exchange versions
    ''' from loading.
    ''' </summary>
    Private Sub frmMulti_User_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim versionNumber As Integer = 1

        Try
            TabControl1.TabPages.Remove(TabPage3)
            TabControl1.TabPages.Remove(TabPage2)
            btnPrev.Enabled = False
            TreeView2.ExpandAll()

            Dim node As TreeNode
            If Domain_Mode <> Domain_Type.DOMAIN_WinNT Then
                ' The root node is keyed "root"; GetOUUsers recognises it by that key and searches
                ' the whole domain instead of using the key as a path.
                Dim newNode As TreeNode = TreeView1.Nodes.Add("root", Global_Variables.strDomain, "World")

                Dim oRoot As New DirectoryEntry("LDAP://" & Global_Variables.strDomain)
                Dim oSearcher As New DirectorySearcher(oRoot)
                ' Only the first level of OUs and containers is read here; deeper levels are
                ' loaded on demand by TreeView1_BeforeExpand and populateOU.
                oSearcher.Filter = "(|(objectClass=organizationalUnit)(objectClass=container))"
                oSearcher.SearchScope = SearchScope.OneLevel
                Dim oResults As SearchResult

                For Each oResults In oSearcher.FindAll()
                    ' Each child is keyed by its ADsPath and shown with its three-character prefix
                    ' such as "OU=" cut off; the "Blank" child is a placeholder that gives the
                    ' node an expand button until its real children are fetched.
                    node = newNode.Nodes.Add(oResults.GetDirectoryEntry().Path.ToString(), _
                                         oResults.GetDirectoryEntry().Name.ToString.Substring(3), "OU", "OU")
                    node.Nodes.Add("Blank")
                Next

                ' TreeView1_BeforeExpand skips the root because the root's text is the domain
                ' name, so expanding it here triggers no second load.
                TreeView1.Nodes("Root").Expand()
                oSearcher.Dispose()
                oRoot.Dispose()

                Dim aProp As Object = Nothing
                AD_Properties.Items.Clear()

                Dim oGivenClass As ActiveDs.IADsClass

                ' ADSI binds to the User class in the schema; its OptionalProperties supplies the
                ' attribute names that fill AD_Properties for the Change AD Attributes task.
                oGivenClass = CType(GetObject("LDAP://Schema/User"), ActiveDs.IADsClass)

                For Each aProp In oGivenClass.OptionalProperties
                    AD_Properties.Items.Add(aProp)
                Next

                oGivenClass = Nothing
            End If
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error Loading MU form")
            End If

        End Try

        Try

            ' Reads version1, version2 and so on from Settings/PowerShell/ExVersions and stops at
            ' the first number that yields nothing; with version1 and version2 present, two items
            ' are added and the read of version3 ends the loop.
            Do
                'retrieve version from xml file
                Dim result As String = XML.Read_XML_Value(Global_Variables.strXMLFile, "Settings/PowerShell/ExVersions/version" + CStr(versionNumber), "Name", Nothing)

                '<version1>Exchange Server 2007</version1> 
                'if result is empty then exit loop
                If result = Nothing Then
                    ' In VB a string compared with = Nothing is also equal when it is empty, so an
                    ' empty entry ends the list the same way a missing one does.
                    Exit Do
                End If

                'Add each version button
                coEmail.Items.Add(New ComboBoxItem(result, CStr(versionNumber)))

                versionNumber += 1
            Loop

            ' This status is set only when the loop finishes without an exception.
            lbStatus.Text = "Select Users"
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error Loading MU(II) form")
            End If
        End Try

    End Sub
#End Region

#Region "Groups Button"
    ''' <summary>
    ''' Lists groups in GroupList the way BtnShowUsers_Click lists users; here the filter text is
    ''' matched against the group's Name attribute, and in WinNT mode children of class Group are
    ''' taken.
    ''' </summary>
    Private Sub btnShowGroups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowGroups.Click
        Dim sVal As String = "*"
        Dim mygroup As ListViewItem = New ListViewItem
        Dim oRoot As DirectoryEntry

        Try
            Me.Cursor = Cursors.WaitCursor

            GroupList.Clear()
            GroupList.Columns.Add("Groups")
            GroupList.Columns(0).Width = UserList.ClientSize.Width - SystemInformation.VerticalScrollBarWidth

            If Global_Variables.Domain_Mode <> Domain_Type.DOMAIN_WinNT Then


                oRoot = New DirectoryEntry("LDAP://" & Global_Variables.strDomain)
                Dim oSearcher As New DirectorySearcher(oRoot)

                ' Unlike the user search, the filter text is read only in LDAP mode; WinNT mode
                ' lists every group.
                If GroupFilter.Text.Length Then
                    sVal = GroupFilter.Text
                End If

                oSearcher.Filter = "(&(objectClass=Group)(Name=" & sVal & "))"
                oSearcher.SearchScope = SearchScope.Subtree
                oSearcher.PropertiesToLoad.Add("name")
                oSearcher.PropertiesToLoad.Add("ADSPATH")

                Dim oResults As SearchResult
                For Each oResults In oSearcher.FindAll()

                    ' The key is the group's ADsPath, which btnPopulateUsers_Click later binds to
                    ' in order to enumerate members.
                    GroupList.Items.Add(oResults.GetDirectoryEntry().Path.ToString(), _
                    oResults.GetDirectoryEntry().Name.ToString().Substring(3), "Group")

                Next

                oSearcher.Dispose()
                oRoot.Dispose()
            Else
                oRoot = New DirectoryEntry("WinNT://" & Global_Variables.strDomain)

                Dim oChildDirEntry As DirectoryEntry

                For Each oChildDirEntry In oRoot.Children
                    If oChildDirEntry.SchemaClassName = "Group" Then
                        GroupList.Items.Add(oChildDirEntry.Path, oChildDirEntry.Name.ToString(), "Group")
                    End If

                Next

                oChildDirEntry.Dispose()
                oRoot.Dispose()

            End If

            GroupList.Sort()

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            If Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error Loading Groups")
            End If
        End Try

    End Sub
#End Region

#Region "Populate User List"
    ''' <summary>
    ''' Rebuilds DataGridView1 from the page-one selection. Columns are recreated in a fixed order
    ''' (0 check box, 1 image, 2 name, 3 Task, 4 hidden ADsPath), and btnStart_Click,
    ''' btnExport_Click and the select buttons address cells by these positions, so the order must
    ''' be kept. Rows come from checked UserList items, then user members of checked groups, then
    ''' users under checked OU nodes, each source in its own Try so one failing source does not stop
    ''' the others.
    ''' </summary>
    Private Sub btnPopulateUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPopulateUsers.Click

        Dim i As Integer
        Dim Column As DataGridViewColumn


        'First clear the list
        DataGridView1.Rows.Clear()
        ' Reset so the final status reports only the rows added by this pass.
        TotalUsers = 0


        Me.Cursor = Cursors.WaitCursor

        'Create Check Box column if needed
        Try
            ' Clearing the columns as well as the rows lets the Task header follow the task chosen
            ' now.
            DataGridView1.Columns.Clear()
            ' Fill mode stretches the text columns; the check box and image columns opt out with
            ' AutoSizeMode None so their 20-pixel widths hold.
            DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            Dim CheckColumn As New DataGridViewCheckBoxColumn
            CheckColumn.HeaderText = ""
            CheckColumn.Name = "chkSelect"
            CheckColumn.Width = 20
            CheckColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None

            'add check box column
            DataGridView1.Columns.Add(CheckColumn)
            CheckColumn.Selected = False

            Dim ImageColumn As New DataGridViewImageColumn
            ImageColumn.Image = Me.ImageList1.Images(0)
            ImageColumn.Width = 20
            ImageColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            'add Image column
            DataGridView1.Columns.Add(ImageColumn)

            DataGridView1.Columns.Add("UserName", "Name")


            'Get selected node based of scan selection
            Select Case TreeView2.SelectedNode.Text

                ' If no task node is selected, SelectedNode is Nothing and reading its Text
                ' throws; the Catch then restores the cursor and leaves with only the first three
                ' columns built.
                Case "Delete Users"

                    DataGridView1.Columns.Add("Task", "Delete Account")

                Case "Move Users"

                    DataGridView1.Columns.Add("Task", "Move Account")


                Case "Move OU's"

                    DataGridView1.Columns.Add("Task", "Move to Another OU")


                Case "Enable Account"

                    DataGridView1.Columns.Add("Task", "Enable Account")


                Case "Disable Account"

                    DataGridView1.Columns.Add("Task", "Disable Account")


                Case "Last Logon Time"

                    DataGridView1.Columns.Add("Task", "Last Login Time")


                Case "Disabled Accounts"

                    DataGridView1.Columns.Add("Task", "Account Disabled")


                Case "Locked Accounts"

                    DataGridView1.Columns.Add("Task", "Account Locked")


                Case "Change AD Attributes"

                    DataGridView1.Columns.Add("Task", "Changing AD Attribute")


                Case "Reset Passwords"
                    DataGridView1.Columns.Add("Task", "Reset Passwords")

                ' With an unrecognised task no Task column is added, so the hidden ADsPath column
                ' lands at index 3 instead of 4.
                Case Else
                    'Nothing selected

            End Select


        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error populating users")
            End If
            Me.Cursor = Cursors.Default
            Exit Sub
        End Try


        Try
            ' Columns.Add returns the new column's index, which is used to hide it; this column
            ' holds each row's ADsPath, the value every task in btnStart_Click acts on.
            i = DataGridView1.Columns.Add("TAGColumn", "TAG")
            Column = DataGridView1.Columns.Item(i)
            Column.Visible = False
            'Loop through Users list. 
            'If user has been checked then add user to datagridview
            For i = 0 To UserList.Items.Count - 1
                ' No duplicate check is made here or in the group and OU passes, so an account
                ' reached by more than one route gets one row per route and is counted each time.
                If UserList.Items(i).Checked = True Then
                    ' The list item's Name holds the ADsPath, set as the item key when the list
                    ' was filled. The Task cell starts blank.
                    DataGridView1.Rows.Add(True, ImageList1.Images(0), UserList.Items(i).Text, "", UserList.Items(i).Name)
                    TotalUsers += 1
                    ' Repainting after each added row shows the grid growing during a long load.
                    Me.Refresh()
                End If
            Next

        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error populating user list")
            End If
        End Try

        Try
            'Loop through Groups list. 
            'If group has been checked then Get users from group and add to datagridview
            For i = 0 To GroupList.Items.Count - 1

                If GroupList.Items(i).Checked = True Then
                    ' The group's list item Name is its ADsPath; ADSI's Members method returns an
                    ' enumerable of member objects, each wrapped in a DirectoryEntry to read its
                    ' class and name.
                    Dim group As DirectoryEntry = New DirectoryEntry((GroupList.Items(i).Name))
                    Dim groupMembersSearcher As DirectorySearcher = New DirectorySearcher(group)
                    Dim groupMembers As Object = group.Invoke("Members", Nothing)
                    Dim member As Object

                    For Each member In CType(groupMembers, IEnumerable)

                        Dim memberDE As DirectoryEntry = New DirectoryEntry(member)

                        ' ToUpper makes the class test case-insensitive, so both "user" and "User"
                        ' pass; member groups and other member types are skipped, not expanded.
                        If (memberDE.SchemaClassName.ToUpper() = "USER") Then
                            ' Substring(3) removes the three-character prefix of the member's
                            ' relative name, as with the list items.
                            DataGridView1.Rows.Add(True, ImageList1.Images(0), memberDE.Name.Substring(3), "", memberDE.Path)
                            TotalUsers += 1
                        End If

                        memberDE.Dispose()

                    Next
                    groupMembersSearcher.Dispose()
                    group.Dispose()
                End If
            Next
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error populating group list")
            End If
        End Try

        'Call getusers-in-OUs procedure
        GetUsersInOUs(TreeView1)

        ' TotalUsers now equals the number of rows added across all three sources.
        lbStatus.Text = "User Count: " & TotalUsers
        btnStart.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub
#End Region

#Region "Get Users from Selected OUs"

    ''' <summary>
    ''' Handles one tree node and, through recursion, all of its descendants. A checked node's users
    ''' are searched in the directory and added as rows; the recursion visits the children whether
    ''' or not the parent is checked, so a checked OU under an unchecked one is still found.
    ''' </summary>
    Private Sub GetOUUsers(ByVal n As TreeNode)


        'Loop through Nodes. 
        'If Node is checked then retrieve Users from OU. 
        'Add users to grid view.

        If n.Checked = True Then
            Try
                Dim strNode As String
                Dim userName As String
                Dim ADSPath As String
                Dim oResults As SearchResult
                Dim oResultsColl As SearchResultCollection
                Dim oRoot As DirectoryEntry
                ' The root node's key is "root" rather than a path, so the domain's LDAP path is
                ' built instead.
                If n.Name = "root" Then
                    strNode = "LDAP://" & Global_Variables.strDomain
                Else
                    strNode = n.Name
                End If

                oRoot = New DirectoryEntry(strNode)
                Dim oSearcher As New DirectorySearcher(oRoot)
                oSearcher.Filter = "(&(objectCategory=person)(objectClass=user))"
                oSearcher.PropertiesToLoad.Add("SamAccountName")
                oSearcher.PropertiesToLoad.Add("ADSPATH")
                ' With chkSubOU ticked the search covers the OU and everything beneath it; if a
                ' child OU is also checked, its users are found again on the child's own visit and
                ' get a second row.
                If chkSubOU.Checked = True Then
                    oSearcher.SearchScope = SearchScope.Subtree
                Else
                    oSearcher.SearchScope = SearchScope.OneLevel
                End If

                oResultsColl = oSearcher.FindAll

                For Each oResults In oResultsColl
                    If oResults.Path <> "" Then
                        ' Rows from OUs carry the SamAccountName, whereas rows from the user list
                        ' and from groups carry the name taken from the relative name.
                        userName = oResults.Properties("SamAccountName")(0).ToString
                        ADSPath = oResults.Properties("ADSPATH")(0).ToString
                        DataGridView1.Rows.Add(True, ImageList1.Images(0), userName, "", ADSPath)
                        TotalUsers += 1
                    End If
                Next

                oRoot.Dispose()
                oSearcher.Dispose()
                oResultsColl.Dispose()

            Catch ex As Exception
                If Logging = Logging_Mode.debugging Then
                    DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Populating Users from OU")
                End If
            Finally

            End Try

        End If

        For Each node As TreeNode In n.Nodes
            GetOUUsers(node)
        Next

    End Sub

    ''' <summary>
    ''' Entry point for the OU pass: each top-level node starts a recursive GetOUUsers walk, and any
    ''' exception escaping that walk ends the pass here.
    ''' </summary>
    Private Sub GetUsersInOUs(ByVal aTreeView As TreeView)

        'Loop through nodes in tree view
        'in Recursion method to find the sub nodes

        Try
            For Each node As TreeNode In aTreeView.Nodes

                GetOUUsers(node)
            Next
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error populating OU list")
            End If
        End Try

    End Sub
#End Region

#Region "Select All"
    ''' <summary>
    ''' Ticks column 0 in every row so btnStart_Click processes them all; any error is ignored
    ''' silently.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim i As Integer

        'loop through datagridview and mark checkbox
        Try
            For i = 0 To DataGridView1.Rows.Count - 1
                DataGridView1.Rows(i).Cells(0).Value = True
            Next

        Catch
        End Try

    End Sub
#End Region

#Region "Clear All"
    ''' <summary>
    ''' Unticks every row; the rows stay in the grid, but btnStart_Click skips them.
    ''' </summary>
    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        Dim i As Integer

        'loop through datagridview anc uncheck checkboxes
        Try
            For i = 0 To DataGridView1.Rows.Count - 1
                DataGridView1.Rows(i).Cells(0).Value = False
            Next

        Catch
        End Try
    End Sub
#End Region

#Region "Clear Rows"
    ''' <summary>
    ''' Removes all rows but keeps the columns; because btnNext_Click fills the grid only when it is
    ''' empty, the next move onto page 3 rebuilds it. TotalUsers is not reset here.
    ''' </summary>
    Private Sub btnClearAllUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAllUsers.Click

        'Clear the datagridview
        DataGridView1.Rows.Clear()

    End Sub
#End Region


#Region "Export"
    ''' <summary>
    ''' Saves the grid as tab-separated text: a header made of the Name and Task headers plus
    ''' "ADsPath", then one line per row built from cell 2 to the last column.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim i As Short
        Dim lineOfText As String = ""
        Dim endValue As Short
        Dim row As DataGridViewRow
        Dim exportDialog As New SaveFileDialog()

        exportDialog.Filter = "Text Files | *.txt"
        exportDialog.DefaultExt = "txt"
        'open savefiledialog
        If exportDialog.ShowDialog() = DialogResult.OK Then

            Me.Cursor = Cursors.WaitCursor

            ' endValue is the column count, so with the usual five columns the loop takes cells 2,
            ' 3 and 4; a deleted account's line reads its name, a tab, "User Deleted", a tab, its
            ' ADsPath and a trailing tab, since every value is followed by one.
            endValue = DataGridView1.Columns.Count

            Try
                Using writer As New StreamWriter(exportDialog.FileName)

                    ' Columns 2 and 3 exist only after btnPopulateUsers_Click has built the grid;
                    ' before that this line throws and the Catch shows the message.
                    writer.WriteLine(DataGridView1.Columns(2).HeaderText & vbTab & DataGridView1.Columns(3).HeaderText & vbTab & "ADsPath")

                    For Each row In DataGridView1.Rows
                        'Skip the first column as its Checkbox and Img
                        For i = 2 To endValue - 1
                            ' A cell whose Value is Nothing adds only its tab, since & treats
                            ' Nothing as an empty string.
                            lineOfText = lineOfText & row.Cells(i).Value & vbTab
                        Next

                        writer.WriteLine(lineOfText)

                        ' Resetting to Nothing is enough between rows because the next & treats
                        ' Nothing as empty.
                        lineOfText = Nothing
                    Next

                End Using

                lbStatus.Text = "File Saved..."
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message)
                lbStatus.Text = "Error Saving File"
            End Try
            Me.Cursor = Cursors.Default
        End If


    End Sub
#End Region


#Region "Start"
    ''' <summary>
    ''' Runs the chosen task on every row whose check box is still ticked, using cell 4 as the
    ''' ADsPath passed to each helper and writing the outcome into cell 3, the Task column: blue for
    ''' success or a True answer, red for failure or a False answer. TotalUsers is reset and counts
    ''' each account acted on, whether or not the call succeeds.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Dim I As Integer = 0

        Me.Cursor = Cursors.WaitCursor
        TotalUsers = 0

        Dim retval As Boolean

        Dim row As DataGridViewRow

        Try

            'clear the Task column
            For Each row In DataGridView1.Rows
                ' The Task column is looked up by name; if it was never added, this throws and the
                ' run ends in the Catch.
                row.Cells("Task").Value = String.Empty

            Next

            'Get selected node based of scan selection
            Select Case TreeView2.SelectedNode.Text

                ' The header is set again because the task can be changed on page 2 after the grid
                ' was built, and returning to page 3 does not rebuild a non-empty grid.
                Case "Delete Users"

                    DataGridView1.Columns("Task").HeaderText = "Delete Account"


                Case "Move Users"

                    DataGridView1.Columns("Task").HeaderText = "Move Account"


                Case "Move OU's"

                    DataGridView1.Columns("Task").HeaderText = "Move to Another OU"


                Case "Enable Account"

                    DataGridView1.Columns("Task").HeaderText = "Enable Account"


                Case "Disable Account"

                    DataGridView1.Columns("Task").HeaderText = "Disable Account"


                Case "Last Logon Time"

                    DataGridView1.Columns("Task").HeaderText = "Last Login Time"


                Case "Disabled Accounts"

                    DataGridView1.Columns("Task").HeaderText = "Account Disabled"


                Case "Locked Accounts"

                    DataGridView1.Columns("Task").HeaderText = "Account Locked"


                Case "Change AD Attributes"

                    DataGridView1.Columns("Task").HeaderText = "Changing AD Attribute"


                Case "Reset Passwords"
                    DataGridView1.Columns("Task").HeaderText = "Reset Passwords"

                Case Else
                    'Nothing selected

            End Select

            'Get selected node based of task selection
            Select Case TreeView2.SelectedNode.Text

                Case "Delete Users"

                    'loop through datagridview to check if row is selected
                    For Each row In DataGridView1.Rows

                        ' Value is an Object, so the comparison with True is late-bound; unticked
                        ' rows hold False and are skipped.
                        If row.Cells(0).Value = True Then
                            row.Cells(3).Style.ForeColor = Color.DarkGray
                            row.Cells(3).Value = "Deleting User....."
                            ' The loop runs on the UI thread, so each Refresh is what lets the
                            ' grey "Deleting" text and the status appear between calls.
                            Me.Refresh()
                            retval = Delete_User.DeleteUser(row.Cells(4).Value, chkNoPrompt.Checked)
                            'increment count
                            TotalUsers += 1
                            If retval Then

                                row.Cells(3).Style.ForeColor = Color.Blue
                                row.Cells(3).Value = "User Deleted"
                            Else
                                row.Cells(3).Style.ForeColor = Color.Red
                                row.Cells(3).Value = "Error Deleteing User"
                            End If
                            lbStatus.Text = "Processing users:" & TotalUsers
                            Me.Refresh()
                        End If
                    Next

                Case "Move Users"

                Case "Move OU's"
                    'is an OU selected?
                    If txtSelectedOU.Text.Length < 4 Then
                        lbStatus.Text = "Select an OU to move to."
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If

                    'loop through datagridview to check if row is selected
                    For Each row In DataGridView1.Rows
                        If row.Cells(0).Value = True Then
                            'find user in selected OU. Remove existing user. 
                            'Add user with information filled in by form parameters.
                            'if username already exists in OU then don't add. 
                            'Just give warning in message statistics area.
                            retval = W2K.MoveUserOU(row.Cells(4).Value, txtSelectedOU.Text)
                            TotalUsers += 1
                            If retval Then
                                row.Cells(3).Style.ForeColor = Color.Blue
                                row.Cells(3).Value = "User Moved to " & txtSelectedOU.Text
                            Else
                                row.Cells(3).Style.ForeColor = Color.Red
                                row.Cells(3).Value = "Error Moving user to " & txtSelectedOU.Text
                            End If
                            lbStatus.Text = "Processing users:" & TotalUsers
                            Me.Refresh()
                        End If
                    Next

                Case "Enable Account"


                    'loop through datagridview to check if row is selected
                    For Each row In DataGridView1.Rows


                        If row.Cells(0).Value = True Then
                            ' The second argument sets the direction: False here enables the
                            ' account, while True in the Disable Account case disables it.
                            retval = W2K.Disable_Account(row.Cells(4).Value, False)
                            TotalUsers += 1
                            If retval Then
                                row.Cells(3).Style.ForeColor = Color.Blue
                                row.Cells(3).Value = "Account Enabled"
                            Else
                                row.Cells(3).Style.ForeColor = Color.Red
                                row.Cells(3).Value = "Error Enabling Account"
                            End If
                            lbStatus.Text = "Processing users:" & TotalUsers
                            Me.Refresh()
                        End If

                    Next


                Case "Disable Account"


                    'loop through datagridview to check if row is selected
                    For Each row In DataGridView1.Rows
                        If row.Cells(0).Value = True Then
                            retval = W2K.Disable_Account(row.Cells(4).Value, True)
                            TotalUsers += 1
                            If retval Then
                                row.Cells(3).Style.ForeColor = Color.Blue
                                row.Cells(3).Value = "Account Disabled"
                            Else
                                row.Cells(3).Style.ForeColor = Color.Red
                                row.Cells(3).Value = "Error Disabling Account"
                            End If
                            lbStatus.Text = "Processing users:" & TotalUsers
                            Me.Refresh()
                        End If
                    Next

                Case "Last Logon Time"
                    Dim output As String

                    'loop through datagridview to check if row is selected
                    For Each row In DataGridView1.Rows
                        If row.Cells(0).Value = True Then
                            ' LastLogon returns text, and failure is recognised only by the exact
                            ' string "Error Getting last login"; any other text is shown in blue,
                            ' and the error string itself is still written, in red.
                            output = W2K.LastLogon(row.Cells(4).Value)
                            TotalUsers += 1
                            If output <> "Error Getting last login" Then
                                row.Cells(3).Style.ForeColor = Color.Blue
                                row.Cells(3).Value = output
                            Else

                                row.Cells(3).Style.ForeColor = Color.Red
                                row.Cells(3).Value = output
                            End If
                            lbStatus.Text = "Processing users:" & TotalUsers
                            Me.Refresh()
                        End If
                    Next


                Case "Disabled Accounts"

                    'loop through datagridview to check if row is selected
                    For Each row In DataGridView1.Rows
                        If row.Cells(0).Value = True Then
                            ' These checks query state and change nothing: True is shown as
                            ' "Account Disabled" in blue and False as "Account Enabled" in red;
                            ' the locked-account case below follows the same pattern.
                            retval = W2K.ListOfDisabledAccount(row.Cells(4).Value)
                            TotalUsers += 1
                            If retval Then

                                row.Cells(3).Style.ForeColor = Color.Blue
                                row.Cells(3).Value = "Account Disabled"
                            Else
                                row.Cells(3).Style.ForeColor = Color.Red
                                row.Cells(3).Value = "Account Enabled"
                            End If

                            lbStatus.Text = "Processing users:" & TotalUsers
                            Me.Refresh()
                        End If
                    Next

                Case "Locked Accounts"

                    'loop through datagridview to check if row is selected
                    For Each row In DataGridView1.Rows
                        If row.Cells(0).Value = True Then
                            retval = W2K.ListLockedAccounts(row.Cells(4).Value)
                            TotalUsers += 1
                            If retval Then
                                row.Cells(3).Style.ForeColor = Color.Blue
                                row.Cells(3).Value = "Account locked"
                            Else
                                row.Cells(3).Style.ForeColor = Color.Red
                                row.Cells(3).Value = "Account not Locked"
                            End If

                            lbStatus.Text = "Processing users:" & TotalUsers
                            Me.Refresh()
                        End If
                    Next


                Case "Change AD Attributes"

                    'loop through datagridview to check if row is selected
                    For Each row In DataGridView1.Rows
                        If row.Cells(0).Value = True Then
                            ' Global.UAM.AD_Properties is reached from the namespace root because
                            ' inside the form the bare name AD_Properties means the combo box, as
                            ' used in the status text below; only the row's ADsPath is passed in.
                            retval = Global.UAM.AD_Properties.Change_AD(row.Cells(4).Value)
                            TotalUsers += 1
                            If retval Then
                                row.Cells(3).Style.ForeColor = Color.Blue
                                row.Cells(3).Value = "Attribute Changed: " & AD_Properties.SelectedItem
                            Else
                                row.Cells(3).Style.ForeColor = Color.Red
                                row.Cells(3).Value = "Error trying to change Attribute: " & AD_Properties.SelectedItem
                            End If
                            lbStatus.Text = "Processing users:" & TotalUsers
                            Me.Refresh()
                        End If
                    Next

                Case "Reset Passwords"

                    ' Without a Password setting the reset asks for the password ("Prompt").
                    Dim strPasswrd As String = XML.Read_XML_Value(Global_Variables.strXMLFile, "Settings/Setup", "Password", "Prompt")
                    Dim passwordCol As Integer = 0
                    'loop through datagridview to check if row is selected
                    For Each row In DataGridView1.Rows
                        If row.Cells(0).Value = True Then
                            ' The radio buttons choose the action: RadioButton1 resets the
                            ' password to strPasswrd, passing ForcePWDchange; RadioButton2 sets
                            ' the account never to expire; RadioButton3 calls ExpireAccount, which
                            ' is reported as a required password change at next logon. Each action
                            ' that runs adds one to TotalUsers.
                            If RadioButton1.Checked Then
                                retval = W2K.RESETPASSWORD_W2K(strPasswrd, row.Cells(4).Value, ForcePWDchange.Checked)
                                TotalUsers += 1
                                If retval Then
                                    row.Cells(3).Style.ForeColor = Color.Blue
                                    row.Cells(3).Value = "Password Reset"
                                Else
                                    row.Cells(3).Style.ForeColor = Color.Red
                                    row.Cells(3).Value = "Error Resetting Password"
                                End If
                                lbStatus.Text = "Processing users:" & TotalUsers
                                Me.Refresh()

                            End If
                        End If

                        If row.Cells(0).Value = True Then
                            If RadioButton2.Checked Then
                                retval = W2K.AccountNvrExpire(row.Cells(4).Value)
                                TotalUsers += 1
                                If retval Then
                                    row.Cells(3).Style.ForeColor = Color.Blue
                                    row.Cells(3).Value = "Account Set to Never Expire"
                                Else
                                    row.Cells(3).Style.ForeColor = Color.Red
                                    row.Cells(3).Value = "Error Changing Account Properties"
                                End If
                                lbStatus.Text = "Processing users:" & TotalUsers
                                Me.Refresh()
                            End If

                            If RadioButton3.Checked Then
                                retval = W2K.ExpireAccount(row.Cells(4).Value)
                                TotalUsers += 1
                                If retval Then
                                    row.Cells(3).Style.ForeColor = Color.Blue
                                    row.Cells(3).Value = "User to change password at Next logon"
                                Else
                                    row.Cells(3).Style.ForeColor = Color.Red
                                    row.Cells(3).Value = "Error Changing Account Properties"
                                End If
                                lbStatus.Text = "Processing users:" & TotalUsers
                                Me.Refresh()
                            End If
                        End If
                    Next

                Case Else
            End Select

            lbStatus.Text = "Finished processsing " & TotalUsers & " user accounts."
            Me.Cursor = Cursors.Default
            DataGridView1.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            If Global_Variables.Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error on start")
            End If
        End Try

    End Sub
#End Region

#Region "Select Task"
    ''' <summary>
    ''' Shows the option panel for the picked task: every option control is hidden first and only
    ''' the ones for this task are made visible, so switching tasks never leaves another task's
    ''' options showing. The Case strings must match those in the other handlers.
    ''' </summary>
    Private Sub TreeView2_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView2.AfterSelect
        'clear the box first
        GroupBox2.Visible = False
        Syntax.Visible = False
        AD_Properties.Visible = False
        Label2.Visible = False
        Label3.Visible = False
        Label4.Visible = False
        AD_Change.Visible = False
        Resetpwdbox.Visible = False
        GroupBox3.Visible = False
        GroupBox1.Text = ""
        gbDeleteAccounts.Visible = False

        Try
            Select Case TreeView2.SelectedNode.Text
                Case "Delete Users"
                    gbDeleteAccounts.Visible = True
                    DescriptionText.Text = "Delete User Accounts"

                Case "Move Users"


                Case "Move OU's"
                    GroupBox1.Text = "Move User to another OU"
                    DescriptionText.Text = "Select an OU to move the selected User accounts to."
                    GroupBox3.Visible = True


                Case "Enable Account"
                    GroupBox1.Text = "Enable Accounts"
                    DescriptionText.Text = "This will set any Disabled accounts to Enabled."


                Case "Disable Account"
                    GroupBox1.Text = "Disable Accounts"
                    DescriptionText.Text = "This will Disable the selected accounts."

                Case "Last Logon Time"
                    GroupBox1.Text = "Last Login Time"
                    DescriptionText.Text = "This wil display the last login time of the selected accounts."

                Case "Disabled Accounts"
                    GroupBox1.Text = "Disabled Accounts"
                    DescriptionText.Text = "This wil Show the selected accounts that are disabled."

                Case "Locked Accounts"
                    GroupBox1.Text = "Locked Accounts"
                    DescriptionText.Text = "This will show the selected accounts that are locked out."

                Case "Change AD Attributes"
                    GroupBox1.Text = "Change AD Attributes"
                    DescriptionText.Text = "Select the Active Directory Attribute you want to modify." & vbNewLine & _
                    "Then enter in the textbox the new value to set."
                    ' These controls make up the attribute editor;
                    ' AD_Properties_SelectedIndexChanged updates Syntax and the Append and Replace
                    ' choices as names are picked.
                    GroupBox2.Visible = True
                    Syntax.Visible = True
                    AD_Properties.Visible = True
                    Label2.Visible = True
                    Label3.Visible = True
                    Label4.Visible = True
                    AD_Change.Visible = True


                Case "Reset Passwords"
                    GroupBox1.Text = "Reset Passwords"
                    Resetpwdbox.Visible = True
                    DescriptionText.Text = "Select reset password option above. Then click Next Button."


                ' Any node text not listed leaves every option panel hidden and shows only this
                ' prompt.
                Case Else
                    DescriptionText.Text = "Select a Task from the left. Then Press the Next Button"
            End Select
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error Selecting")
            End If
        End Try

    End Sub
#End Region

#Region "AD Properties"
    ''' <summary>
    ''' Describes the picked attribute. Names not starting with "WTS" are looked up in the schema
    ''' through ADSI: the User class's Parent is the schema container, and the property object there
    ''' gives its syntax and whether it is multi-valued. Only multi-valued attributes let the user
    ''' choose between AD_Append and AD_Replace; "WTS" names skip the schema and always use replace.
    ''' </summary>
    Private Sub AD_Properties_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AD_Properties.SelectedIndexChanged
        Dim oGivenClass As ActiveDs.IADsClass
        Dim oProperty As ActiveDs.IADsProperty
        Dim oContainer As ActiveDs.IADsContainer
        Try

            ' Mid is 1-based, so this compares the first three characters of the selected name.
            If Mid(Me.AD_Properties.Text, 1, 3) <> "WTS" Then

                oGivenClass = CType(GetObject("LDAP://Schema/User"), ActiveDs.IADsClass)

                oContainer = GetObject(oGivenClass.Parent)
                oProperty = oContainer.GetObject("Property", AD_Properties.Text)

                If oProperty.MultiValued = True Then

                    Syntax.Text = oProperty.Syntax & ":- Multi value"
                    AD_Append.Enabled = True
                    AD_Replace.Enabled = True
                Else
                    Syntax.Text = oProperty.Syntax
                    AD_Append.Enabled = False
                    AD_Replace.Enabled = False

                End If

                oGivenClass = Nothing
                oContainer = Nothing
                oProperty = Nothing
            Else
                ' InStr returns the 1-based position or 0, and comparing with False compares
                ' against 0, so a match at any position, for example 4, takes this branch.
                If InStr(1, Me.AD_Properties.Text, "Timeout") <> False Then
                    Syntax.Text = "Never,1 min,5 mins,10 mins..."
                Else
                    Syntax.Text = "String"
                End If
                AD_Append.Enabled = False
                AD_Replace.Enabled = False
                ' Replace is forced on so the choice stays defined while both options are
                ' disabled.
                AD_Replace.Checked = True
            End If


        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error getting AD Schema")
            End If
        End Try

    End Sub
#End Region

#Region "Select OU"
    ''' <summary>
    ''' Opens the Windows directory container browser through DsBrowseForContainerW and puts the
    ''' chosen container's path in txtSelectedOU for the Move OU's task; a cancel, or any other
    ''' return value, clears the box.
    ''' </summary>
    Private Sub btnSelectOU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectOU.Click
        Dim bi As New Definitions.DsBrowseInfo
        Dim retval As Integer
        Try
            ' The structure must state its own marshalled size for the native call to accept it.
            bi.Size = Marshal.SizeOf(GetType(Definitions.DsBrowseInfo))
            bi.PathSize = Definitions.DsBrowseInfo.MAX_PATH
            bi.Caption = "Move User to OU"
            bi.Title = "Select a OU from the list."
            bi.ReturnFormat = Definitions.LibWrap.ADS_FORMAT_WINDOWS
            bi.Flags = Definitions.LibWrap.DSBI_ENTIREDIRECTORY
            bi.Root = "LDAP:"
            ' New Char(256) {} declares an upper bound of 256, giving a buffer of 257 NUL
            ' characters for the native call to write into.
            bi.Path = New String(New Char(256) {})
            bi.OwnerHandle = Me.Handle

            retval = Definitions.LibWrap.DsBrowseForContainerW(bi)
            'if Return value is OK then use the selected path

            If retval = Definitions.LibWrap.BrowseStatus.BrowseOk Then

                txtSelectedOU.Text = bi.Path
            Else
                txtSelectedOU.Text = ""
            End If
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error Selecting OU")
            End If
        End Try
    End Sub
#End Region

#Region "Import File"
    ''' <summary>
    ''' Imports users from a text file, one name per line. UserList is cleared first, so an import
    ''' replaces any earlier search results; each line goes whole to FindUser, which adds and ticks
    ''' the match, and names that are not found are logged. The number found is shown in the status
    ''' bar.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click

        Dim importDialog As New OpenFileDialog()
        Dim str As String = Nothing
        Dim objReader As StreamReader

        Try
            importDialog.Filter = "CSV files (*.csv)|*.csv|txt files (*.txt)|*.txt|All files (*.*)|*.*"
            importDialog.FilterIndex = 1
            importDialog.Title = "Open file to import"
            importDialog.RestoreDirectory = True

            If importDialog.ShowDialog() = DialogResult.OK Then


                Me.Cursor = Cursors.WaitCursor

                objReader = New StreamReader(importDialog.FileName, System.Text.Encoding.UTF8)
                LogFile.LOG_TAB("GREEN", "Importing users from file:" & importDialog.FileName)
                UserList.Clear()
                UserList.Columns.Add("Users")
                UserList.Columns(0).Width = UserList.ClientSize.Width - SystemInformation.VerticalScrollBarWidth

                Dim UserCount As Integer

                If (Not objReader Is Nothing) Then
                    ' Peek returns -1 at end of file, which ends the loop; each line is used
                    ' whole, so a CSV line with several fields is searched as one name.
                    Do While objReader.Peek() <> -1

                        str = objReader.ReadLine
                        'read line from CSV file & look for user
                        If FindUser(str) = True Then
                            UserCount += 1
                            Me.Refresh()

                        Else
                            LogFile.LOG_TAB("YELLOW", "User not found:" & str)
                            Me.Refresh()
                        End If
                    Loop

                    lbStatus.Text = "Finished importing " & UserCount & " user accounts."
                    objReader.Close()

                End If

            End If
            importDialog.Dispose()

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            If Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error Importing file")
            End If

        End Try
    End Sub
#End Region

#Region "Find User"
    ''' <summary>
    ''' Looks up one account by cn over LDAP, whatever the Domain_Mode, and adds the first match to
    ''' UserList already ticked, so it is included when the grid is populated. Returns True when an
    ''' item was added, and False when nothing matched or an error occurred.
    ''' </summary>
    Private Function FindUser(ByVal user As String) As Boolean

        Dim selectedUser As ListViewItem

        Dim oRoot As DirectoryEntry
        Try
            oRoot = New DirectoryEntry("LDAP://" & Global_Variables.strDomain)
            Dim oSearcher As New DirectorySearcher(oRoot)
            ' Matching is on cn, whereas BtnShowUsers_Click matches SamAccountName; escaping the
            ' line first makes characters such as * or parentheses match literally instead of
            ' acting as wildcards or breaking the filter.
            oSearcher.Filter = "(&(objectClass=user)(cn=" & EscapeLdapValue(user) & "))"
            oSearcher.SearchScope = SearchScope.Subtree
            oSearcher.PropertiesToLoad.Add("name")
            oSearcher.PropertiesToLoad.Add("ADSPATH")

            ' FindOne returns only the first match or Nothing, so when several accounts share a cn
            ' just one is added.
            Dim searchResults As SearchResult = oSearcher.FindOne()

            If Not IsNothing(searchResults) Then

                selectedUser = UserList.Items.Add(searchResults.GetDirectoryEntry().Path.ToString(), _
                searchResults.GetDirectoryEntry().Name.ToString().Substring(3), "User")

                selectedUser.Checked = True
                oSearcher.Dispose()
                oRoot.Dispose()

                Return True
            Else
                oSearcher.Dispose()
                oRoot.Dispose()
                Return False
            End If

        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error Finding user")
            End If
            Return False
        End Try

    End Function

    'Escape the characters that have a meaning in an LDAP search filter
    Private Shared Function EscapeLdapValue(ByVal value As String) As String
        ' Nothing is passed back unchanged.
        If value Is Nothing Then Return value
        ' Each of \, *, (, ) and NUL becomes a backslash and its two-digit hex code, and every
        ' other character is kept; for example, Smith (IT)* becomes Smith \28IT\29\2a. Characters
        ' are handled one at a time, so a backslash added by an escape is never escaped again.
        Dim sb As New StringBuilder()
        For Each c As Char In value
            Select Case c
                Case "\"c
                    sb.Append("\5c")
                Case "*"c
                    sb.Append("\2a")
                Case "("c
                    sb.Append("\28")
                Case ")"c
                    sb.Append("\29")
                Case ChrW(0)
                    sb.Append("\00")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function
#End Region

#Region "Poplate OU"
    ''' <summary>
    ''' Loads the direct OU and container children of one node, given by its ADsPath, the first time
    ''' it is expanded. The node is found by key anywhere in TreeView1; if the tree is empty, a root
    ''' node is created instead. Each child gets a "Blank" placeholder so it can also be expanded
    ''' lazily.
    ''' </summary>
    Private Sub populateOU(ByVal ADSPath As String)

        Dim child As TreeNode
        Dim currentNode As TreeNode
        Dim oRoot As New DirectoryEntry(ADSPath)
        Dim oSearcher As New DirectorySearcher(oRoot)
        Dim oResults As SearchResult
        Dim oResultsColl As SearchResultCollection


        oSearcher.Filter = "(|(objectClass=organizationalUnit)(objectClass=container))"
        ' The name attribute holds the bare name, so unlike the entry Name used at form load, no
        ' prefix needs cutting.
        oSearcher.PropertiesToLoad.Add("name")
        oSearcher.PropertiesToLoad.Add("ADSPATH")
        oSearcher.SearchScope = SearchScope.OneLevel

        If TreeView1.Nodes.Count = 0 Then
            currentNode = TreeView1.Nodes.Add("root", Global_Variables.strDomain, "World", "World")
        Else
            ' Find with True searches every level for a node whose key equals the ADsPath,
            ' matching how keys were set when the nodes were added.
            Dim nodes() As TreeNode = TreeView1.Nodes.Find(ADSPath, True)
            If nodes.Count > 0 Then
                currentNode = nodes(0)
            Else
                currentNode = Nothing
            End If
        End If

        Try
            oResultsColl = oSearcher.FindAll

            For Each oResults In oResultsColl
                child = currentNode.Nodes.Add(oResults.Properties("adspath")(0), _
                                           oResults.Properties("name")(0).ToString(), _
                                            "OU", "OU")
                child.Nodes.Add("Blank")
            Next
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Getting OU's")
            End If
        Finally
            oResultsColl.Dispose()
            oRoot.Dispose()

            If Not currentNode Is Nothing And currentNode.Name = "root" Then
                TreeView1.Nodes("root").Expand()
            End If


        End Try
    End Sub
#End Region

#Region "Tree View"
    ''' <summary>
    ''' Lazy loading: a node whose only child is the "Blank" placeholder has it removed and its real
    ''' children fetched by populateOU using the node's key. No placeholder remains afterwards, so
    ''' expanding again does not query the directory, and an OU with no sub-containers ends up with
    ''' no children. The root, recognised by its domain-name text, is skipped because form load
    ''' filled it.
    ''' </summary>
    Private Sub TreeView1_BeforeExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand

        Try
            If e.Node.Text <> Global_Variables.strDomain Then
                Dim node As TreeNode = e.Node
                If node.Nodes.Count = 1 And node.Nodes.Item(0).Text = "Blank" Then
                    node.Nodes.Item(0).Remove()
                    populateOU(e.Node.Name)
                End If

            End If
        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then
                DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error Expanding treeview")
            End If
        End Try

    End Sub
#End Region

#Region "Close"
    ''' <summary>
    ''' Closes the wizard form.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
#End Region

#Region "Enter Filter"

    ''' <summary>
    ''' Pressing Enter in the filter box runs the same search as the Show Users button; the
    ''' KeyEventArgs is passed on as the EventArgs the click handler takes.
    ''' </summary>
    Private Sub UserFilter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UserFilter.KeyDown
        If e.KeyCode = Keys.Enter Then
            BtnShowUsers_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter in the group filter box runs the group search in the same way.
    ''' </summary>
    Private Sub GroupFilter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GroupFilter.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnShowGroups_Click(sender, e)
        End If
    End Sub
#End Region


End Class
