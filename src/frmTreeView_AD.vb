' Shows the users of a chosen domain in a tree and lets the operator reset a password, or enable,
' disable or unlock an account, from a right-click menu. On load the domain comes from the XML
' settings or the environment and is matched against the known domain names. DomainMode.Mode then
' decides whether the flat WinNT provider or the LDAP provider fills the tree. The LDAP path adds
' one level of OUs, containers and users, and fills deeper levels only when a node is first
' expanded. Each LDAP node's Name holds the object's ADS path, which the menu handlers cut down to
' a distinguished name.
Imports System.DirectoryServices
Imports System.Windows.Forms.TreeView
Imports System.Windows
Imports DevComponents
Imports System.DirectoryServices.AccountManagement
Imports System.Security.Principal
Public Class frmTreeView_AD
    ''' <summary>
    ''' Gate for both loaders. It starts False and only the handlers in this form set it True, so a
    ''' loader call made before Load has set it returns False without touching the tree.
    ''' </summary>
    Dim bUpdateTree As Boolean = False

    Private Sub frmTreeView_AD_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim tempDomain As String = ""
        Try

            strDomain = Read_XML_Value(strXMLFile, "Settings/Setup", "Domain", Nothing)

            ' An empty stored value falls back to the environment, trying the DNS domain name
            ' first and the NetBIOS domain name second.
            If strDomain = vbNullString Then

                strDomain = Environ("USERDNSDOMAIN")
                If IsNothing(strDomain) Then strDomain = Environ("USERDOMAIN")
                If strDomain.Length = 0 Then

                    strDomain = Environ("USERDOMAIN")

                End If
            End If
            ' The loop stops at the first empty entry in DOMAINNAMES. Matching is
            ' case-insensitive, and a match replaces strDomain with the list's spelling, so the
            ' combo box shows the listed form.
            For Each item As String In DOMAINNAMES
                If item.Length = 0 Then Exit For
                ComboBoxEx1.Items.Add(item)
                If UCase(strDomain) = UCase(item) Then
                    strDomain = item
                End If
            Next

            ComboBoxEx1.Text = strDomain
            ' THIS SECTION IS TO SHEPHERD THE DOMAIN FROM LONG DNS NAME TO 'DC=NAME, DC=LOCAL'
            tempDomain = Nothing
            ' Turns a dotted DNS name into DC= parts appended to DNName. For "ad.corp.local": the
            ' first pass adds "DC=ad,DC=" and keeps "corp.local", the second adds "corp,DC=" and
            ' keeps "local", and the last finds no dot and adds "local", giving
            ' "DC=ad,DC=corp,DC=local".
            Dim tempStr = "DC=" & strDomain

            Do
                pos1 = InStr(1, tempStr, ".", CompareMethod.Text)
                If pos1 = 0 Then
                    DNName = DNName & tempStr
                Else
                    DNName = DNName & Strings.Left(tempStr, pos1 - 1) & ",DC="
                End If
                tempStr = Mid(tempStr, pos1 + 1, 100)
            Loop Until pos1 = 0
        Catch ex As Exception
            ' Outside debugging mode the error is dropped and loading still goes ahead with
            ' whatever strDomain holds.
            If Logging = Logging_Mode.debugging Then DotNetBar.MessageBoxEx.Show(ex.Message, "Error Loading Domains names in Treeview")
        End Try


        Try
            ' Must be set before either loader runs, since both return at once while it is False.
            bUpdateTree = True
            If DomainMode.Mode(strDomain) = DomainMode.eDomainMode.DM_NT4 Then

                Me.Cursor = Cursors.WaitCursor
                LOAD_DOMAIN_DATA_WinNT()
                Me.Cursor = Cursors.Default
            Else

                Me.Cursor = Cursors.WaitCursor
                LOAD_DOMAIN_DATA_W2K()
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ' The flag stays True after a failure, so a later combo-box change can still reload
            ' the tree.
            bUpdateTree = True
            If Logging = Logging_Mode.debugging Then DotNetBar.MessageBoxEx.Show(ex.Message, "Error Loading Treeview data")
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the tree from LDAP. It clears the tree, appends header lines to the shared log
    ''' file, then adds top-level OUs and containers followed by top-level users. Returns True on
    ''' success, and False when gated off or when something here throws. Both populate methods catch
    ''' and show their own errors, so their failures still end in True.
    ''' </summary>
    Public Function LOAD_DOMAIN_DATA_W2K() As Boolean

        If bUpdateTree = False Then Return False
        Dim logFileIO As System.IO.StreamWriter = Nothing

        Try
            ' Indent is in pixels, so child nodes sit only 2 pixels in from their parent.
            Me.TreeView1.Indent = 2
            ' Reset Treeview
            Me.TreeView1.Nodes.Clear()
            ' Open log file 
            logFileIO = New System.IO.StreamWriter(LOG_Path & LOG_FILE, True)
            ' These header lines are written in every logging mode; only the progress lines below
            ' depend on debugging mode.
            logFileIO.WriteLine(Today() & " " & TimeOfDay() & " AD Name: " & strDomain)
            logFileIO.WriteLine(Today() & " " & TimeOfDay() & " WinNT Domain Name: " & WinNTDomainName)
            logFileIO.WriteLine(Today() & " " & TimeOfDay() & " DNS Server Name: " & DNSServer)
            If Logging = Logging_Mode.debugging Then
                logFileIO.WriteLine(Today() & " " & TimeOfDay() & " Start Loading Domain Data")
                logFileIO.WriteLine(Today() & " " & TimeOfDay() & " Retrieving OU's " & TimeOfDay())
            End If
            ' Order matters: on an empty tree populateOU creates the "root" node, and
            ' populateUsers, given the domain path, attaches users to the tree's top node, so the
            ' OU pass must come first.
            Me.populateOU("LDAP://" & strDomain)
            Me.populateUsers("LDAP://" & strDomain)
            ' Update log file 
            If Logging = Logging_Mode.debugging Then logFileIO.WriteLine(Today() & " " & TimeOfDay() & " Domain Data Loaded " & TimeOfDay())
            ' Close log file 
            logFileIO.Close()
            logFileIO.Dispose()
            Return True
        Catch ex As Exception
            ' The log file is closed on this path too, or the next load cannot open it.
            If logFileIO IsNot Nothing Then logFileIO.Close()
            DotNetBar.MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error getting AD users")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Fills the tree from the WinNT provider as one flat list of user accounts under a single
    ''' root, with no lazy expansion. Returns True only when at least one user was found; a count of
    ''' zero also clears WinNTDomainName.
    ''' </summary>
    Public Function LOAD_DOMAIN_DATA_WinNT() As Boolean
        Dim logFileIO As System.IO.StreamWriter
        Dim child As DirectoryEntry
        Dim tempDomain As String = ""

        ' Reset before the gate check, so a gated call also leaves User_Count at zero.
        User_Count = 0

        If bUpdateTree = False Then Return False

        Try
            ' The log file is opened only when logging is not None, and every later write and the
            ' Close test the same condition.
            If Logging <> Logging_Mode.None Then
                logFileIO = New System.IO.StreamWriter(LOG_Path & LOG_FILE, True)
                logFileIO.WriteLine(Today() & " " & TimeOfDay() & " Domain/Server: " & strDomain)
            End If

            If strDomain <> "" Then
                Dim entry = New System.DirectoryServices.DirectoryEntry("WinNT://" & strDomain)
                TreeView1.Nodes.Clear()
                User_Count = 0

                ' The root uses image index 0 and users index 1. Each user node's key is the bare
                ' account name, not an ADS path as in the LDAP tree.
                nodX = TreeView1.Nodes.Add("root", strDomain, 0)
                For Each child In entry.Children
                    ' Only children whose schema class is "User" are counted and shown; every
                    ' other child class is skipped.
                    If child.SchemaClassName = "User" Then
                        User_Count = User_Count + 1
                        nodX.Nodes.Add(child.Name, child.Name, 1, 1)
                    End If
                Next
                child.Dispose()
                entry.Dispose()

                TreeView1.ExpandAll()
            End If

            ' Zero users covers both an empty strDomain and a domain that yielded no user entries.
            If User_Count = 0 Then
                LOAD_DOMAIN_DATA_WinNT = False
                WinNTDomainName = ""
                If Logging <> Logging_Mode.None Then
                    logFileIO.WriteLine(Today() & " " & TimeOfDay() & " Unable to get Domain info for: " & strDomain)
                End If
            End If

            If Logging <> Logging_Mode.None Then logFileIO.Close()

        Catch ex As Exception
            ' The log file is closed on this path too, or the next load cannot open it.
            If logFileIO IsNot Nothing Then logFileIO.Close()
            DotNetBar.MessageBoxEx.Show(ex.Message & ex.Source, "Getting WinNT Users")
        End Try

        ' The result depends only on the count, so an error thrown after some users were added
        ' still returns True.
        If User_Count = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Adds the direct OU and container children of ADSPath under the node keyed by that path. On
    ''' an empty tree it first creates the root node keyed "root", showing strDomain. Each new node
    ''' is keyed by its ADS path and given a "Dummy" child so it shows an expand sign before its
    ''' contents are loaded.
    ''' </summary>
    Private Sub populateOU(ByVal ADSPath As String)

        Dim dirEntry As DirectoryEntry = New DirectoryEntry(ADSPath)
        Dim OUSearcher As DirectorySearcher = New DirectorySearcher(dirEntry)
        Dim userSearchResultCollection As SearchResultCollection
        Dim childEntry As SearchResult
        Dim newNode, parentNode As TreeNode

        With OUSearcher 'THIS SECTION DETERMINES WHAT OU'S WILL DISPLAY
            .Filter = "(|(objectClass=organizationalUnit)(objectClass=container))"
            .PropertiesToLoad.Add("name")
            .PropertiesToLoad.Add("ADSPATH")
            ' OneLevel returns only direct children; deeper levels are loaded later by
            ' BeforeExpand.
            .SearchScope = SearchScope.OneLevel
        End With

        If TreeView1.Nodes.Count = 0 Then
            parentNode = TreeView1.Nodes.Add("root", strDomain, "World", "World")
        Else
            ' Searches the whole tree by key. Keys are the ADS paths from earlier results, so the
            ' Name passed in from BeforeExpand finds its own node.
            Dim tempNodes = TreeView1.Nodes.Find(ADSPath, True)
            If tempNodes.Count > 0 Then
                parentNode = tempNodes(0)
            Else
                ' With no parent found, the first Nodes.Add throws, and the catch below shows that
                ' error.
                parentNode = Nothing
            End If

        End If

        Try
            userSearchResultCollection = OUSearcher.FindAll
            For Each childEntry In userSearchResultCollection

                ' The key is the first adspath value and the text is the object's name, so the key
                ' is what later searches and menu handlers read.
                newNode = parentNode.Nodes.Add(childEntry.Properties("adspath").Item(0), childEntry.Properties("name").Item(0).ToString, "OU", "OU")
                ' Placeholder that marks the node as not yet loaded; BeforeExpand removes it and
                ' loads the real children.
                newNode.Nodes.Add("Dummy")

            Next

        Catch ex As Exception

            DotNetBar.MessageBoxEx.Show(ex.Message, "Getting OU's")
        Finally
            ' FindAll may have thrown before the collection was assigned.
            If userSearchResultCollection IsNot Nothing Then userSearchResultCollection.Dispose()
            dirEntry.Dispose()
            ' The root is expanded only when it was the parent, so the first level shows after the
            ' initial load.
            If parentNode Is Nothing = False And parentNode.Name = "root" Then TreeView1.Nodes("root").Expand()
        End Try

    End Sub

    ''' <summary>
    ''' Adds the direct user objects of ADSPath under the matching node. A node's text is either the
    ''' display name or the name, chosen by the DisplayName preference. Its image keys mark the
    ''' account as disabled or not, and the right-click menu depends on those keys.
    ''' </summary>
    Private Sub populateUsers(ByVal ADSPath As String)

        Dim dirEntry As DirectoryEntry
        Dim userSearcher As DirectorySearcher
        Dim userSearchResultCollection As SearchResultCollection
        Dim childEntry As SearchResult
        Dim newNode, parentNode As TreeNode
        Dim userName As String

        Dim UseDName As String = Read_XML_Value(strXMLFile, "Settings/Preferences", "DisplayName", "No")

        userName = ""
        dirEntry = New DirectoryEntry(ADSPath)
        userSearcher = New DirectorySearcher(dirEntry)

        With userSearcher
            .Filter = "(&(objectCategory=person)(objectClass=user))"
            .PropertiesToLoad.Add("name")
            .PropertiesToLoad.Add("ADSPATH")
            .PropertiesToLoad.Add("UserAccountControl")
            .PropertiesToLoad.Add("DisplayName")
            .SearchScope = SearchScope.OneLevel
        End With

        ' For the domain itself the parent is the tree's top node, which populateOU created as the
        ' root.
        If ADSPath = "LDAP://" & strDomain Then
            parentNode = TreeView1.TopNode
        Else
            Dim tempNodes = TreeView1.Nodes.Find(ADSPath, True)
            If tempNodes.Count > 0 Then
                parentNode = tempNodes(0)
            Else
                parentNode = Nothing
            End If

        End If

        Try
            userSearchResultCollection = userSearcher.FindAll
            For Each childEntry In userSearchResultCollection
                If UseDName.ToUpper = "YES" Then
                    Try
                        ' When an entry has no DisplayName, Item(0) throws and the inner catch
                        ' falls back to the name.
                        userName = childEntry.Properties("DisplayName").Item(0).ToString
                    Catch
                        userName = childEntry.Properties("name").Item(0).ToString
                    End Try
                Else
                    userName = childEntry.Properties("name").Item(0).ToString
                End If
                ' userAccountControl is a bit field in which bit value 2 marks a disabled account.
                ' For example, 514 (512 + 2) shows as disabled, while 512 shows as a normal user.
                Dim ValueRead As Integer = CType(childEntry.Properties.Item("userAccountControl").Item(0), Integer)
                If (ValueRead And 2) Then
                    ' Disabled users use the same image whether selected or not. Enabled users
                    ' show "Usern" normally and "Userh" when selected.
                    parentNode.Nodes.Add(childEntry.Properties("adspath").Item(0), userName, "DisabledUser", "DisabledUser")
                Else
                    parentNode.Nodes.Add(childEntry.Properties("adspath").Item(0), userName, "Usern", "Userh")
                End If

            Next

        Catch ex As Exception

            DotNetBar.MessageBoxEx.Show(ex.Message, "Getting Users")
        Finally
            ' FindAll may have thrown before the collection was assigned.
            If userSearchResultCollection IsNot Nothing Then userSearchResultCollection.Dispose()
            dirEntry.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Selecting an OU node copies its ADS path into frmCreateUser's strOU field. Any error here is
    ''' swallowed.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Try

            If e.Node.SelectedImageKey = "OU" Then
                frmCreateUser.strOU.Text = e.Node.Name
            End If

        Catch
        End Try
    End Sub
    Private Sub TreeView1_BeforeExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand

        Try


            ' The root node, whose text equals strDomain, is never lazily loaded, because its
            ' children are filled at startup.
            If e.Node.Text <> strDomain Then

                Dim testNode As TreeNode

                testNode = e.Node
                ' A lone "Dummy" child means the node has not been loaded yet. It is removed
                ' before populating, so later expansions find real children and skip loading. An
                ' OU with no children ends up with none, so it loses its expand sign.
                If testNode.Nodes.Count = 1 And testNode.Nodes(0).Text = "Dummy" Then
                    testNode.Nodes(0).Remove()
                    populateOU(e.Node.Name)
                    populateUsers(e.Node.Name)
                End If
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' A right-click selects the node under the pointer and opens the account menu when that node
    ''' has a user image key.
    ''' </summary>
    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim p As New Point(e.X, e.Y)

            Dim selNode As TreeNode = TreeView1.GetNodeAt(p)
            Dim oldSelectedNode As TreeNode
            If Not (selNode Is Nothing) Then
                ' The menu handlers act on TreeView1.SelectedNode, so the clicked node must be
                ' selected before the menu opens.
                TreeView1.SelectedNode = selNode
                oldSelectedNode = TreeView1.SelectedNode

                Select Case selNode.ImageKey
                    Case "Usern", "DisabledUser"
                        ' Show returns without waiting for a menu choice, so the handlers run
                        ' later against the node selected here.
                        ContextMenuStrip1.Show(TreeView1, p)
                    Case "Userh"
                        ContextMenuStrip1.Show(TreeView1, p)
                    Case 1
                        ContextMenuStrip1.Show(TreeView1, p)
                    Case 2
                        ContextMenuStrip1.Show(TreeView1, p)
                End Select

                TreeView1.SelectedNode = oldSelectedNode
                oldSelectedNode = Nothing
            End If
        End If


    End Sub
    ''' <summary>
    ''' Resets the selected user's password. It finds the account by distinguished name, asks for
    ''' the new password in a dialog, optionally confirms, then calls SetPassword.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click

        Dim frmPasswordChange As New frmPasswordChange
        Try 'This procedure was added to have the reset password show on ADView Treeview

            Dim pos As Integer = InStr(TreeView1.SelectedNode.Name, "CN=")
            Dim userid As String = TreeView1.SelectedNode.Name.Substring(pos - 1)

            Dim ct As PrincipalContext = New PrincipalContext(ContextType.Domain, strDomain)
            Dim user As UserPrincipal = UserPrincipal.FindByIdentity(ct, IdentityType.DistinguishedName, userid)

            ' The new password comes back through the shared PSWD; when it is Nothing after the
            ' dialog, no reset happens.
            frmPasswordChange.ShowDialog(Me.Owner)
            Me.Refresh()
            If PSWD <> Nothing Then
                Temp_String = Read_XML_Value(strXMLFile, "Settings/Preferences", "ConfirmResets", "No")
                ' Confirmation is on only when the setting is exactly "Yes"; this check is
                ' case-sensitive, unlike the DisplayName one.
                If Temp_String = "Yes" Then
                    Dim response As Integer = DotNetBar.MessageBoxEx.Show("Change Password for: " & TreeView1.SelectedNode.Text, "Change Password", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    ' Answering No leaves the password unchanged.
                    If response = vbNo Then Exit Sub
                End If
                user.SetPassword(PSWD)
                frmMain.Instance.lbStatus.Text = "Password Reset - " & user.Name
                LOG_TAB("GREEN", " Password reset - " & user.Name)
                WriteLog(user.Name & " Password Reset")
            End If
            user.Dispose()
            ct.Dispose()

        Catch ex As Exception
            LOG_TAB("GREEN", " Error Resetting Password")
            DotNetBar.MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error Password reset")
        End Try

    End Sub
    ''' <summary>
    ''' Enables the selected account and saves it, then switches the node's images to "Usern" so the
    ''' tree matches without a reload.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Try
            Dim pos As Integer = InStr(TreeView1.SelectedNode.Name, "CN=")
            Dim userid As String = TreeView1.SelectedNode.Name.Substring(pos - 1)

            Dim ct As PrincipalContext = New PrincipalContext(ContextType.Domain, strDomain)
            Dim user As UserPrincipal = UserPrincipal.FindByIdentity(ct, IdentityType.DistinguishedName, userid)
            user.Enabled = True
            user.Save()
            frmMain.Instance.lbStatus.Text = "Account Enabled - " & user.Name
            LOG_TAB("Green", "Account Enabled - " & user.Name)
            WriteLog("Account Enabled - " & user.Name)
            TreeView1.SelectedNode.SelectedImageKey = "Usern"
            TreeView1.SelectedNode.StateImageKey = "Usern"
            TreeView1.SelectedNode.ImageKey = "Usern"
            user.Dispose()
            ct.Dispose()

        Catch ex As Exception
            DotNetBar.MessageBoxEx.Show(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Disables the selected account and saves it, then switches the node's images to
    ''' "DisabledUser" so the right-click menu and the tree match the new state.
    ''' </summary>
    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        Try

            Dim pos As Integer = InStr(TreeView1.SelectedNode.Name, "CN=")
            Dim userid As String = TreeView1.SelectedNode.Name.Substring(pos - 1)

            Dim ct As PrincipalContext = New PrincipalContext(ContextType.Domain, strDomain)
            Dim user As UserPrincipal = UserPrincipal.FindByIdentity(ct, IdentityType.DistinguishedName, userid)
            user.Enabled = False
            user.Save()
            frmMain.Instance.lbStatus.Text = "Account Disabled - " & user.Name
            LOG_TAB("Green", "Account Disabled - " & user.Name)
            WriteLog("Account Disabled - " & user.Name)
            TreeView1.SelectedNode.SelectedImageKey = "DisabledUser"
            TreeView1.SelectedNode.StateImageKey = "DisabledUser"
            TreeView1.SelectedNode.ImageKey = "DisabledUser"

            user.Dispose()
            ct.Dispose()

        Catch ex As Exception
            DotNetBar.MessageBoxEx.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Unlocks the selected account. The node's images stay as they are, because the tree shows
    ''' only the disabled bit.
    ''' </summary>
    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        Try

            Dim pos As Integer = InStr(TreeView1.SelectedNode.Name, "CN=")
            Dim userid As String = TreeView1.SelectedNode.Name.Substring(pos - 1)

            Dim ct As PrincipalContext = New PrincipalContext(ContextType.Domain, strDomain)
            Dim user As UserPrincipal = UserPrincipal.FindByIdentity(ct, IdentityType.DistinguishedName, userid)
            user.UnlockAccount()
            user.Save()
            frmMain.Instance.lbStatus.Text = "Account Unlocked - " & user.Name
            LOG_TAB("Green", "Account Unlocked - " & user.Name)
            WriteLog("Account Unlocked - " & user.Name)

            user.Dispose()
            ct.Dispose()
        Catch ex As Exception
            DotNetBar.MessageBoxEx.Show(ex.Message)
        End Try
    End Sub
    Private Sub ComboBoxEx1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ComboBoxEx1.KeyDown
        ' Enter reloads the tree for the typed domain and saves that domain to the settings, so
        ' the next Load starts with it.
        If e.KeyCode = Keys.Enter Then


            Try
                strDomain = ComboBoxEx1.Text
                Me.Cursor = Cursors.WaitCursor
                Write_XML_Value(strXMLFile, "Settings/Setup", "Domain", strDomain)
                If DomainMode.Mode(strDomain) = DomainMode.eDomainMode.DM_NT4 Then
                    TreeView1.Nodes.Clear()
                    LOAD_DOMAIN_DATA_WinNT()
                    Me.Cursor = Cursors.Default
                Else
                    TreeView1.Nodes.Clear()
                    Me.Cursor = Cursors.WaitCursor
                    LOAD_DOMAIN_DATA_W2K()
                    Me.Cursor = Cursors.Default
                End If
            Catch
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' A change of selection in the list takes the same path as Enter: it stores the domain in the
    ''' settings and rebuilds the tree with the matching provider.
    ''' </summary>
    Private Sub ComboBoxEx1_SelectedValueChanged(sender As Object, e As System.EventArgs) Handles ComboBoxEx1.SelectedValueChanged
        Try
            strDomain = ComboBoxEx1.Text
            Me.Cursor = Cursors.WaitCursor
            Write_XML_Value(strXMLFile, "Settings/Setup", "Domain", strDomain)
            If DomainMode.Mode(strDomain) = DomainMode.eDomainMode.DM_NT4 Then
                TreeView1.Nodes.Clear()
                LOAD_DOMAIN_DATA_WinNT()
                Me.Cursor = Cursors.Default
            Else
                TreeView1.Nodes.Clear()
                Me.Cursor = Cursors.WaitCursor
                LOAD_DOMAIN_DATA_W2K()
                Me.Cursor = Cursors.Default
            End If
        Catch
            Me.Cursor = Cursors.Default
        End Try
    End Sub

End Class
