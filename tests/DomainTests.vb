Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Text
Imports System.Windows.Forms
Imports UAM
Imports Xunit

''' <summary>
''' The AD tree pane, its menu and the domain mode, as the program's start joins them, against the
''' test's copy of the seed domain store.
''' </summary>
Public Class DomainTests
    Implements IDisposable

    ''' <summary>
    ''' Distinguished names of the two staff units whose accounts the menu tests change. StoreValue
    ''' compares "dn: " plus these against an entry's first line, so they must match the store's
    ''' spelling exactly.
    ''' </summary>
    Private Const SALES_OU As String = "OU=Sales,OU=Staff,DC=uam,DC=test"
    Private Const ENGINEERING_OU As String = "OU=Engineering,OU=Staff,DC=uam,DC=test"

    ''' <summary>
    ''' xUnit disposes the class instance after each test, so CloseAll runs after every test in this
    ''' class, including one whose asserts fail.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    ''' <summary>The value of an attribute of an entry in the test's copy of the store, or Nothing.</summary>
    Private Shared Function StoreValue(ByVal Dn As String, ByVal Attr As String) As String
        ' The path is read again on each call, so the value comes from the file as it stands now,
        ' after a menu action has written it.
        Dim Store As String = Environment.GetEnvironmentVariable("UAM_DOMAIN_STORE")
        ' Carriage returns are dropped first, so CRLF and LF files both split into entries at each
        ' blank line. Each block is then one entry.
        For Each Block As String In File.ReadAllText(Store).Replace(vbCr, "").Split(New String() {vbLf & vbLf}, StringSplitOptions.None)
            ' Trimming line feeds makes the dn line the first line. A block of only line feeds
            ' leaves one empty line, which matches no dn.
            Dim Lines() As String = Block.Trim(ChrW(10)).Split(ChrW(10))
            ' Only the entry whose first line is exactly this dn is searched. The same attribute
            ' in other entries is ignored.
            If Lines(0) <> "dn: " & Dn Then Continue For
            For Each Line As String In Lines
                ' The first matching line wins. For example, "lockoutTime: 0" with Attr
                ' "lockoutTime" skips 11 + 2 characters and gives "0". An attribute whose name
                ' merely starts with Attr does not match, because ": " must follow the name
                ' directly.
                If Line.StartsWith(Attr & ": ") Then Return Line.Substring(Attr.Length + 2)
            Next
        Next
        ' Nothing means that either the dn or the attribute is absent, and the tests read it that
        ' way.
        Return Nothing
    End Function

    ''' <summary>The node whose texts are Path from the root down, each unit opened as a user opens it.</summary>
    Private Shared Function OpenNode(ByVal Tree As TreeView, ByVal ParamArray Path() As String) As TreeNode
        ' The walk starts at the top-level nodes. Each step searches only the children of the node
        ' the previous step matched.
        Dim Nodes As TreeNodeCollection = Tree.Nodes
        Dim Found As TreeNode = Nothing
        For Each Text As String In Path
            ' Single throws when a level has no node with the text, or more than one. A wrong or
            ' ambiguous path therefore fails here. Expanding before descending lets children that
            ' load on expand exist for the next step.
            Found = Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = Text)
            Found.Expand()
            Nodes = Found.Nodes
        Next
        ' Pending messages are processed once so that the expand handling has finished before the
        ' caller inspects the node. With an empty Path the loop never runs and Nothing is
        ' returned.
        Application.DoEvents()
        Return Found
    End Function

    ''' <summary>Right-clicks the node as a user does, then clicks the menu item it opened.</summary>
    Private Shared Sub MenuOn(ByVal Pane As frmTreeView_AD, ByVal Node As TreeNode, ByVal Item As ToolStripMenuItem)
        ' The node must be scrolled into view and laid out, so that Bounds gives the point that is
        ' clicked.
        Node.EnsureVisible()
        Application.DoEvents()
        Dim At As Drawing.Rectangle = Node.Bounds
        ' OnMouseUp is protected on Control, so it is reached by reflection. A right-button
        ' release two pixels inside the node's top-left corner is what the pane answers: it opens
        ' its menu and selects the node, as the next two asserts check.
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Pane.TreeView1,
            New Object() {New MouseEventArgs(MouseButtons.Right, 1, At.X + 2, At.Y + 2, 0)})
        Assert.True(Pane.ContextMenuStrip1.Visible)
        Assert.Same(Node, Pane.TreeView1.SelectedNode)
        ' The item runs against the selected node. The menu is then closed and messages are
        ' processed, so the next MenuOn starts with the menu shut.
        Item.PerformClick()
        Pane.ContextMenuStrip1.Close()
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub Start_TreeShowsUnitsAndUsers_DisabledWithItsIcon()
        ' frmTreeView is the AD pane that StartMain's main window docks.
        StartMain()
        Dim Tree As TreeView = frmTreeView.TreeView1

        ' The top-level units are compared in the order the tree holds them, not sorted, unlike
        ' the users below.
        Assert.Equal("uam.test", Tree.Nodes("root").Text)
        Assert.Equal({"Users", "Domain Controllers", "Staff", "Groups", "Leavers"}, Tree.Nodes("root").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Dim SalesNode As TreeNode = OpenNode(Tree, "uam.test", "Staff", "Sales")
        Assert.Equal("LDAP://uam.test/" & SALES_OU, SalesNode.Name)
        ' The users are sorted before the comparison, so the order in which they are added does
        ' not matter.
        Assert.Equal({"Ann Lee", "Bob Marsh"}, SalesNode.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).OrderBy(Function(t) t))
        ' The icon key separates an enabled account ("Usern") from a disabled one
        ' ("DisabledUser").
        Assert.Equal("Usern", SalesNode.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Ann Lee").ImageKey)
        Assert.Equal("DisabledUser", SalesNode.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Bob Marsh").ImageKey)
        Dim EngineeringNode As TreeNode = OpenNode(Tree, "uam.test", "Staff", "Engineering")
        Assert.Equal({"Contractors", "Carol Diaz", "Dan Novak"}, EngineeringNode.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        ' A sub-unit that has not been opened holds one child with the text "Dummy". That child
        ' gives it an expand box before its contents are loaded.
        Assert.Equal("Dummy", EngineeringNode.Nodes(0).Nodes(0).Text)
    End Sub

    <Fact>
    Public Sub Mode_IsNativeFromTheStandIn()
        StartMain()
        ' Domain_Mode is first set to WinNT, so the assert below shows that the call to
        ' DomainMode.Mode itself switched it to native.
        Domain_Mode = Domain_Type.DOMAIN_WinNT

        ' Mode returns a Short, hence the CShort on the enum value. The same call must also set
        ' the flat domain name and the status text checked below.
        Assert.Equal(CShort(DomainMode.eDomainMode.DM_NATIVE), DomainMode.Mode("uam.test"))
        Assert.Equal(Domain_Type.DOMAIN_2K_NATIVE, Domain_Mode)
        Assert.Equal("UAM", WinNTDomainName)
        Assert.Equal("AD Mode", frmMain.Instance.lbStatus.Text)
    End Sub

    <Fact>
    Public Sub Menu_EnableDisableUnlock_ChangeTheAccountInTheStore()
        StartMain()
        Dim Pane As frmTreeView_AD = frmTreeView
        ' Opening the path down to an account's text returns that account's own node.
        Dim Ann As TreeNode = OpenNode(Pane.TreeView1, "uam.test", "Staff", "Sales", "Ann Lee")

        ' ToolStripMenuItem3 disables the account: 514 is 512 (normal account) plus the 2 bit for
        ' a disabled account. The node's icon must follow the change.
        MenuOn(Pane, Ann, Pane.ToolStripMenuItem3)
        Assert.Equal("514", StoreValue("CN=Ann Lee," & SALES_OU, "userAccountControl"))
        Assert.Equal("DisabledUser", Ann.ImageKey)

        Dim Bob As TreeNode = OpenNode(Pane.TreeView1, "uam.test", "Staff", "Sales", "Bob Marsh")
        ' ToolStripMenuItem2 enables the account, so the disabled 514 goes back to 512.
        MenuOn(Pane, Bob, Pane.ToolStripMenuItem2)
        Assert.Equal("512", StoreValue("CN=Bob Marsh," & SALES_OU, "userAccountControl"))
        Assert.Equal("Usern", Bob.ImageKey)

        Dim Carol As TreeNode = OpenNode(Pane.TreeView1, "uam.test", "Staff", "Engineering", "Carol Diaz")
        ' ToolStripMenuItem4 unlocks the account: a lockoutTime of 0 in the store means not
        ' locked. The status line then names the account.
        MenuOn(Pane, Carol, Pane.ToolStripMenuItem4)
        Assert.Equal("0", StoreValue("CN=Carol Diaz," & ENGINEERING_OU, "lockoutTime"))
        Assert.Equal("Account Unlocked - Carol Diaz", frmMain.Instance.lbStatus.Text)
    End Sub

    <Fact>
    Public Sub Menu_ResetPassword_StoresTheDialogsPassword_CancelChangesNothing()
        StartMain()
        ' As a user who turned the confirmation off in the options.
        Write_XML_Value(strXMLFile, "Settings/Preferences", "ConfirmResets", "No")
        Dim Pane As frmTreeView_AD = frmTreeView
        Dim Dan As TreeNode = OpenNode(Pane.TreeView1, "uam.test", "Staff", "Engineering", "Dan Novak")
        ' The whole store text is kept, so that the cancel step can be checked to write nothing at
        ' all.
        Dim Store As String = File.ReadAllText(Environment.GetEnvironmentVariable("UAM_DOMAIN_STORE"))

        ' Cancelling the Reset Password dialog must leave the store's text unchanged.
        WithDialog("Reset Password", Sub(Dialog) CType(Dialog, frmPasswordChange).Cancel_Button.PerformClick(),
                   Sub() MenuOn(Pane, Dan, Pane.ToolStripMenuItem1))
        Assert.Equal(Store, File.ReadAllText(Environment.GetEnvironmentVariable("UAM_DOMAIN_STORE")))

        WithDialog("Reset Password", Sub(Dialog)
                                         CType(Dialog, frmPasswordChange).txtPassword.Text = "N3w-Secret!"
                                         CType(Dialog, frmPasswordChange).OK_Button.PerformClick()
                                     End Sub,
                   Sub() MenuOn(Pane, Dan, Pane.ToolStripMenuItem1))
        ' The store holds a password as "{SHA256}" plus the Base64 of the SHA-256 of its UTF-8
        ' bytes, so the expected value is computed the same way.
        Dim Hash As Byte() = SHA256.Create().ComputeHash(Encoding.UTF8.GetBytes("N3w-Secret!"))
        Assert.Equal("{SHA256}" & Convert.ToBase64String(Hash), StoreValue("CN=Dan Novak," & ENGINEERING_OU, "unicodePwd"))
        ' In AD a pwdLastSet of 0 requires a change at next logon. The reset must leave a value
        ' other than "0".
        Assert.NotEqual("0", StoreValue("CN=Dan Novak," & ENGINEERING_OU, "pwdLastSet"))
    End Sub

    <Fact>
    Public Sub PickingAnotherDomain_ReloadsTheTreeAndSavesIt()
        StartMain()
        Dim Pane As frmTreeView_AD = frmTreeView

        ' Choosing "UAM" in the box must save it as Settings/Setup/Domain and reload the tree.
        ' Under that name the root lists logon names directly, with no units.
        Pane.ComboBoxEx1.SelectedItem = "UAM"
        Application.DoEvents()

        Assert.Equal("UAM", Read_XML_Value(strXMLFile, "Settings/Setup", "Domain"))
        Assert.Equal("UAM", Pane.TreeView1.Nodes("root").Text)
        Dim Users = Pane.TreeView1.Nodes("root").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToList()
        ' The names are sorted before the comparison, so the order of the tree's nodes does not
        ' matter.
        Assert.Equal({"Administrator", "alee", "bmarsh", "cdiaz", "dnovak", "epark"}, Users.OrderBy(Function(u) u))
    End Sub

    <Fact>
    Public Sub DomainThatCannotLoad_ThenAGoodOne_ShowsItsUnits()
        StartMain()
        Dim Pane As frmTreeView_AD = frmTreeView
        ' OnKeyDown is protected, so Enter in the combo box is raised by reflection, as a key
        ' press there would raise it.
        Dim Enter As MethodInfo = GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)

        ' A domain that cannot be reached must bring up a box titled "Getting WinNT Users", which
        ' is answered OK.
        Pane.ComboBoxEx1.Text = "nowhere.example"
        WithDialog("Getting WinNT Users", Sub(Box) Box.DialogResult = DialogResult.OK,
                   Sub() Enter.Invoke(Pane.ComboBoxEx1, {New KeyEventArgs(Keys.Enter)}))
        Pane.ComboBoxEx1.Text = "uam.test"
        ' Before the mend, the log file was still open here and this box said so.
        WithDialog("Error getting AD users", Sub(Box) Box.DialogResult = DialogResult.OK,
                   Sub() Enter.Invoke(Pane.ComboBoxEx1, {New KeyEventArgs(Keys.Enter)}))

        ' After both boxes, the good domain's units must still appear under the root.
        Dim Units = Pane.TreeView1.Nodes("root").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToList()
        Assert.Contains("Staff", Units)
        Assert.Contains("Leavers", Units)
    End Sub

    <Fact>
    Public Sub OpeningAUnit_WhileTheServerIsDown_ReportsTheUnitAndTheUserSearch()
        StartMain()
        ' Staff is found while the store is still in place, before its contents are loaded.
        Dim Staff As TreeNode = frmTreeView.TreeView1.Nodes("root").Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Staff")
        Dim Store As String = Environment.GetEnvironmentVariable("UAM_DOMAIN_STORE")
        ' With the store file moved aside, every lookup fails as if the server were down.
        File.Move(Store, Store & ".away")
        ' Each box's title is recorded in the order the boxes appear, and each box is answered OK.
        Dim Told As New List(Of String)
        Dim Answer As Action(Of Form) = Sub(Box)
                                            Told.Add(Box.Text)
                                            Box.DialogResult = DialogResult.OK
                                        End Sub

        ' Before the mend, the unit search's failure ended in a null reference and the user search never ran.
        WithDialog("Getting OU's", Answer, Sub() WithDialog("Getting Users", Answer, Sub() Staff.Expand()))
        ' Equality with the two titles means each box appeared exactly once, with the unit
        ' search's box first.
        Assert.Equal({"Getting OU's", "Getting Users"}, Told)
    End Sub

End Class
