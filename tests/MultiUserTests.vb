Imports System.IO
Imports System.Windows.Forms
Imports System.DirectoryServices
Imports System.Management.Automation.Runspaces
Imports UAM
Imports Xunit

''' <summary>
''' Tools > Multi-User Tasks as a user runs it: pick accounts, Next, a task, Next, Start, against
''' the test's copy of the seed domain.
''' </summary>
Public Class MultiUserTests
    Implements IDisposable

    Private Const ANN As String = "CN=Ann Lee,OU=Sales,OU=Staff,DC=uam,DC=test"
    Private Const BOB As String = "CN=Bob Marsh,OU=Sales,OU=Staff,DC=uam,DC=test"
    Private Const CAROL As String = "CN=Carol Diaz,OU=Engineering,OU=Staff,DC=uam,DC=test"
    Private Const DAN As String = "CN=Dan Novak,OU=Engineering,OU=Staff,DC=uam,DC=test"
    Private Const EVE As String = "CN=Eve Park,OU=Contractors,OU=Engineering,OU=Staff,DC=uam,DC=test"
    ''' <summary>
    ''' The wizard form set by Open. The helpers and Dispose use it, so each test calls Open first.
    ''' </summary>
    Private F As frmMulti_User

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The wizard's pages off the tab control are not the form's children: they go first.
        If F IsNot Nothing Then F.TabPage1.Dispose() : F.TabPage2.Dispose() : F.TabPage3.Dispose()
        CloseAll()
    End Sub

    ''' <summary>Opens the window from the main window's Tools menu.</summary>
    Private Sub Open()
        ' Clicking the Tools item creates the form. It is then taken from Global_Variables, not
        ' from the click.
        StartMain().MultiUserToolStripMenuItem.PerformClick()
        F = Global_Variables.frmMultiUser
    End Sub

    ''' <summary>Types a SamAccountName filter and presses Enter in the box.</summary>
    Private Sub Filter(ByVal Text As String)
        ' Find searches nested controls too, because its second argument is True. The (0) throws
        ' if no control has that name.
        Dim Box As Control = F.Controls.Find("UserFilter", True)(0)
        Box.Text = Text
        ' OnKeyDown is protected, so the Enter press is raised by reflection.
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Box, {New KeyEventArgs(Keys.Enter)})
    End Sub

    ''' <summary>Ticks the listed users (all when none is named), then Next, the task, its options, Next.</summary>
    Private Sub ToTask(ByVal Task As String, Optional ByVal Options As Action = Nothing, Optional ByVal Users As String() = Nothing)
        For Each Item As ListViewItem In F.UserList.Items
            ' When Users is Nothing every item is ticked. Otherwise only the listed texts are
            ' ticked and all the others are unticked, so ticks from an earlier round do not carry
            ' over.
            Item.Checked = Users Is Nothing OrElse Users.Contains(Item.Text)
        Next
        F.btnNext.PerformClick()
        Choose(Task, Options)
    End Sub

    ''' <summary>On the task page: selects the task, sets its options, Next to the grid.</summary>
    Private Sub Choose(ByVal Task As String, Optional ByVal Options As Action = Nothing)
        ' AllNodes flattens the tree, so a task in a sub-branch is found by its text. First throws
        ' when no node matches.
        F.TreeView2.SelectedNode = AllNodes(F.TreeView2.Nodes).First(Function(N) N.Text = Task)
        ' Options run after the task is selected, so option controls that the selection shows can
        ' be set.
        If Options IsNot Nothing Then Options()
        F.btnNext.PerformClick()
    End Sub

    ''' <summary>
    ''' Lists nodes in pre-order, each followed by all its descendants. For example, A with children
    ''' B and C gives A, B, C.
    ''' </summary>
    Private Shared Function AllNodes(ByVal Nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return Nodes.Cast(Of TreeNode).SelectMany(Function(N) {N}.Concat(AllNodes(N.Nodes)))
    End Function

    ''' <summary>Clear All, ticks the rows of these names, Start.</summary>
    Private Sub Start(ParamArray Names As String())
        ' Clear All unticks every row first, so only the named rows run.
        F.btnClearAll.PerformClick()
        For Each Row As DataGridViewRow In F.DataGridView1.Rows
            ' Column 2 holds the account's name and column 0 the tick box. The match is on exact
            ' text.
            If Names.Contains(CStr(Row.Cells(2).Value)) Then Row.Cells(0).Value = True
        Next
        F.btnStart.PerformClick()
    End Sub

    ''' <summary>The grid's rows as name, or name=Task text when Task is set.</summary>
    Private Function Rows(Optional ByVal Task As Boolean = False) As String()
        ' Column 3 holds the row's result. A name with result "Account Enabled" gives
        ' "Name=Account Enabled". A row with no result gives "Name=", because & turns Nothing into
        ' an empty string.
        Return F.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(R) CStr(R.Cells(2).Value & If(Task, "=" & R.Cells(3).Value, ""))).ToArray()
    End Function

    ''' <summary>The status bar's text.</summary>
    Private Function Status() As String
        ' lbStatus is not public, so it is read by reflection.
        Return CType(GetType(frmMulti_User).GetProperty("lbStatus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(F), DevComponents.DotNetBar.LabelItem).Text
    End Function

    ''' <summary>
    ''' A new DirectoryEntry is bound on each call, so the value is the store's current one. Binding
    ''' a DN that no longer exists throws COMException, which the move and delete tests expect. An
    ''' absent attribute reads as Nothing.
    ''' </summary>
    Private Shared Function Attr(ByVal Dn As String, ByVal Name As String) As Object
        Return New DirectoryEntry("LDAP://uam.test/" & Dn).Properties(Name).Value
    End Function

    ''' <summary>Answers a file dialog with the file name.</summary>
    Private Shared Sub FileDialog(ByVal Name As String, ByVal Act As Action)
        ' The dialog is matched by an empty title. The path is typed into its editable combo box,
        ' and whichever of Save or Open it has is pressed.
        WithDialog("", Sub(D)
                           D.Controls.OfType(Of ComboBox).First(Function(C) C.DropDownStyle = ComboBoxStyle.DropDown).Text = Name
                           D.Controls.OfType(Of Button).First(Function(B) B.Text = "Save" OrElse B.Text = "Open").PerformClick()
                       End Sub, Act)
    End Sub

    ''' <summary>Clear All Rows, back to the first page; the next visit fills the grid again.</summary>
    Private Sub Back()
        ' Clearing the rows and then going back twice, from the grid through the task page,
        ' returns to the accounts page. The next visit to the grid fills it again.
        F.btnClearAllUsers.PerformClick()
        F.btnPrev.PerformClick()
        F.btnPrev.PerformClick()
    End Sub

    ''' <summary>Next past the task page, whose task stays chosen, to the grid's names.</summary>
    Private Function Picked() As String()
        ' The task stays chosen, so two Next steps go from the accounts page past the task page to
        ' the grid.
        F.btnNext.PerformClick()
        F.btnNext.PerformClick()
        Return Rows()
    End Function

    <Fact>
    Public Sub PicksAccountsByFilterGroupUnitAndFile()
        Open()
        ' The filter is a wildcard pattern, and only two accounts pass it.
        Filter("*ar*")
        Assert.Equal({"Bob Marsh", "Eve Park"}, F.UserList.Items.Cast(Of ListViewItem).Select(Function(I) I.Text))
        ToTask("Disabled Accounts")
        Assert.Equal({"Bob Marsh", "Eve Park"}, Rows())

        Back()
        ' Every account is unticked, so only the group supplies accounts.
        F.UserList.Items.Cast(Of ListViewItem).ToList().ForEach(Sub(I) I.Checked = False)
        F.btnShowGroups.PerformClick()
        Dim Engineers As ListViewItem = F.GroupList.Items.Cast(Of ListViewItem).First(Function(I) I.Text = "Engineers")
        ' Ticking a group lists its members in the grid.
        Engineers.Checked = True
        Assert.Equal({"Carol Diaz", "Dan Novak", "Eve Park"}, Picked())

        ' A unit alone gives its own users, named by SamAccountName; with sub-units, theirs too.
        Back()
        Engineers.Checked = False
        Dim Staff As TreeNode = F.TreeView1.Nodes("root").Nodes.Cast(Of TreeNode).First(Function(N) N.Text = "Staff")
        Staff.Expand()
        Staff.Nodes.Cast(Of TreeNode).First(Function(N) N.Text = "Engineering").Checked = True
        Assert.Equal({"cdiaz", "dnovak"}, Picked())
        Back()
        ' chkSubOU adds the users of nested units, here the account in Contractors.
        F.chkSubOU.Checked = True
        Assert.Equal({"cdiaz", "dnovak", "epark"}, Picked())

        ' Import: a file of names; those found are listed ticked.
        Dim Names As String = Path.Combine(Path.GetDirectoryName(Global_Variables.strXMLFile), "names.csv")
        ' A name that is not in the store is left out, while the names that are found are listed
        ' ticked.
        File.WriteAllLines(Names, {"Ann Lee", "Nobody", "Dan Novak"})
        Back()
        FileDialog(Names, Sub() F.btnImport.PerformClick())
        Assert.Equal({"Ann Lee", "Dan Novak"}, F.UserList.CheckedItems.Cast(Of ListViewItem).Select(Function(I) I.Text))
    End Sub

    <Fact>
    Public Sub EnableAndDisableChangeOnlyTheTickedAccounts()
        Open()
        ' "*" lists every account, so the grid has six rows and row indices stay the same in the
        ' later steps.
        Filter("*")
        ToTask("Enable Account")
        Start("Bob Marsh", "Carol Diaz")
        ' Only the ticked rows get a result; the others stay empty.
        Assert.Equal({"Administrator=", "Ann Lee=", "Bob Marsh=Account Enabled", "Carol Diaz=Account Enabled", "Dan Novak=", "Eve Park="}, Rows(True))
        Assert.Equal(512, CInt(Attr(BOB, "userAccountControl")))

        ' One Prev goes from the grid back to the task page. The grid keeps its rows, so row 1 is
        ' still the second account.
        F.btnPrev.PerformClick()
        Choose("Disable Account")
        Start("Ann Lee")
        Assert.Equal("Account Disabled", F.DataGridView1.Rows(1).Cells(3).Value)
        ' 514 is 512 plus the disabled bit 2. The already-enabled account stays 512, and 66048,
        ' which is 512 plus 65536 (password never expires), is left untouched.
        Assert.Equal(514, CInt(Attr(ANN, "userAccountControl")))
        Assert.Equal(512, CInt(Attr(BOB, "userAccountControl")))
        Assert.Equal(66048, CInt(Attr(EVE, "userAccountControl")))
    End Sub

    <Fact>
    Public Sub ScansReportTheTickedAccountsAndChangeNothing()
        Open()
        ' A snapshot of the store, so that it can be shown the scans write nothing.
        Dim Store As String = File.ReadAllText(Environment.GetEnvironmentVariable("UAM_DOMAIN_STORE"))
        Filter("*")
        ToTask("Last Logon Time")
        Start("Ann Lee", "Dan Novak")
        ' A logon time is shown as Date.FromFileTime of the stored value in local format. The
        ' other ticked account reads "Never Logged on".
        Assert.Equal({"Administrator=", "Ann Lee=" & Date.FromFileTime(133861543200000000).ToString(), "Bob Marsh=", "Carol Diaz=", "Dan Novak=Never Logged on", "Eve Park="}, Rows(True))

        F.btnPrev.PerformClick()
        Choose("Disabled Accounts")
        Start("Ann Lee", "Bob Marsh")
        ' Skip(1) drops the Administrator row, and Take(3) keeps the next three. The unticked row
        ' stays empty.
        Assert.Equal({"Ann Lee=Account Enabled", "Bob Marsh=Account Disabled", "Carol Diaz="}, Rows(True).Skip(1).Take(3))

        F.btnPrev.PerformClick()
        Choose("Locked Accounts")
        Start("Ann Lee", "Carol Diaz")
        Assert.Equal({"Ann Lee=Account not Locked", "Bob Marsh=", "Carol Diaz=Account locked"}, Rows(True).Skip(1).Take(3))
        ' The status counts only the ticked rows: 2 here, then all 6 after Select All. The
        ' spelling "processsing" must match exactly.
        Assert.Equal("Finished processsing 2 user accounts.", Status())
        F.btnSelectAll.PerformClick()
        F.btnStart.PerformClick()
        Assert.Equal("Finished processsing 6 user accounts.", Status())
        ' The store text must be identical after all three scans.
        Assert.Equal(Store, File.ReadAllText(Environment.GetEnvironmentVariable("UAM_DOMAIN_STORE")))
    End Sub

    <Fact>
    Public Sub MovesTheTickedAccountsAndReportsAMissingUnit()
        Open()
        Filter("*")
        ToTask("Move OU's", Sub()
                                ' The unit box shows on the task's page before it is typed into.
                                Assert.True(F.txtSelectedOU.Visible)
                                ' The target unit is given as a full LDAP path.
                                F.txtSelectedOU.Text = "LDAP://uam.test/OU=Leavers,DC=uam,DC=test"
                            End Sub)
        Start("Ann Lee")
        Assert.Equal("User Moved to LDAP://uam.test/OU=Leavers,DC=uam,DC=test", F.DataGridView1.Rows(1).Cells(3).Value)
        ' After the move the account binds under its new DN, and its old DN throws.
        Assert.Equal("alee", Attr("CN=Ann Lee,OU=Leavers,DC=uam,DC=test", "sAMAccountName"))
        Assert.Throws(Of Runtime.InteropServices.COMException)(Function() Attr(ANN, "sAMAccountName"))
        Assert.Equal("bmarsh", Attr(BOB, "sAMAccountName"))

        ' For a unit that does not exist, the row reports an error and the account stays where it
        ' was.
        F.txtSelectedOU.Text = "LDAP://uam.test/OU=Gone,DC=uam,DC=test"
        Start("Bob Marsh")
        Assert.Equal("Error Moving user to LDAP://uam.test/OU=Gone,DC=uam,DC=test", F.DataGridView1.Rows(2).Cells(3).Value)
        Assert.Equal("bmarsh", Attr(BOB, "sAMAccountName"))
    End Sub

    <Fact>
    Public Sub ChangesTheChosenAttributeOfTheTickedAccounts()
        Open()
        Filter("*")
        ToTask("Change AD Attributes", Sub()
                                            ' "%SamAccountName%" is replaced for each account, so
                                            ' each ticked account's description becomes "Moved"
                                            ' plus its logon name.
                                            F.AD_Properties.SelectedItem = "description"
                                            F.AD_Change.Text = "Moved %SamAccountName%"
                                        End Sub)
        Start("Ann Lee", "Carol Diaz")
        Assert.Equal("Attribute Changed: description", F.DataGridView1.Rows(1).Cells(3).Value)
        Assert.Equal("Moved alee", Attr(ANN, "description"))
        Assert.Equal("Moved cdiaz", Attr(CAROL, "description"))
        ' An unticked account keeps its seed description.
        Assert.Equal("Left in December", Attr(BOB, "description"))

        ' %UserName% is each account's own name, without its CN= prefix.
        F.btnPrev.PerformClick()
        Choose("Change AD Attributes", Sub() F.AD_Change.Text = "For %UserName%")
        Start("Bob Marsh", "Dan Novak")
        Assert.Equal("For Bob Marsh", Attr(BOB, "description"))
        Assert.Equal("For Dan Novak", Attr(DAN, "description"))

        ' A value that the attribute refuses, typed into the attribute box, is reported as an error.
        F.btnPrev.PerformClick()
        Choose("Change AD Attributes", Sub()
                                           ' The name is typed rather than selected. "none" is
                                           ' refused by the numeric attribute, so the value stays
                                           ' 512.
                                           F.AD_Properties.Text = "userAccountControl"
                                           F.AD_Change.Text = "none"
                                       End Sub)
        Start("Dan Novak")
        Assert.StartsWith("Error trying to change Attribute", CStr(F.DataGridView1.Rows(4).Cells(3).Value))
        Assert.Equal(512, CInt(Attr(DAN, "userAccountControl")))

        ' A log file held open by another program: the row says so, and the next rows still run.
        F.btnPrev.PerformClick()
        Choose("Change AD Attributes", Sub()
                                           F.AD_Properties.SelectedItem = "description"
                                           F.AD_Change.Text = "Locked"
                                       End Sub)
        ' FileShare.None holds the log exclusively until End Using, so the log writes for the rows
        ' run inside the block fail.
        Using Held As New FileStream(Global_Variables.LOG_Path & Global_Variables.LOG_FILE, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None)
            Start("Ann Lee", "Eve Park")
        End Using
        ' Both rows report the error, and the status still counts 2, so the loop went on after the
        ' first failure.
        Assert.Equal("Error trying to change Attribute: description", F.DataGridView1.Rows(1).Cells(3).Value)
        Assert.Equal("Error trying to change Attribute: description", F.DataGridView1.Rows(5).Cells(3).Value)
        Assert.Equal("Finished processsing 2 user accounts.", Status())
    End Sub

    <Fact>
    Public Sub ResetsPasswordsAndPasswordOptionsOfTheTickedAccounts()
        Open()
        ' Turning confirmation off stops a prompt for each reset.
        XML.Write_XML_Value(Global_Variables.strXMLFile, "Settings/Preferences", "ConfirmResets", "No")
        Dim Hash As String
        ' The expected stored value is computed in the store's own format.
        Using Sha As Security.Cryptography.SHA256 = Security.Cryptography.SHA256.Create()
            Hash = "{SHA256}" & Convert.ToBase64String(Sha.ComputeHash(Text.Encoding.UTF8.GetBytes("Welcome1!")))
        End Using
        Filter("*")
        ' With ForcePWDchange ticked, the reset sets pwdLastSet to 0 (change at next logon) and
        ' lockoutTime to 0. An untouched account has no unicodePwd.
        ToTask("Reset Passwords", Sub() F.ForcePWDchange.Checked = True)
        Start("Carol Diaz")
        Assert.Equal("Password Reset", F.DataGridView1.Rows(3).Cells(3).Value)
        Assert.Equal(Hash, Attr(CAROL, "unicodePwd"))
        Assert.Equal(0L, CLng(Attr(CAROL, "pwdLastSet")))
        Assert.Equal(0L, CLng(Attr(CAROL, "lockoutTime")))
        Assert.Null(Attr(ANN, "unicodePwd"))

        F.btnPrev.PerformClick()
        ' RadioButton2 gives 66048, which is 512 plus 65536 (password never expires).
        Choose("Reset Passwords", Sub() F.RadioButton2.Checked = True)
        Start("Dan Novak")
        Assert.Equal("Account Set to Never Expire", F.DataGridView1.Rows(4).Cells(3).Value)
        Assert.Equal(66048, CInt(Attr(DAN, "userAccountControl")))

        F.btnPrev.PerformClick()
        ' RadioButton3 sets pwdLastSet to 0 and leaves control at 512. An account that was not
        ' ticked keeps its seed pwdLastSet.
        Choose("Reset Passwords", Sub() F.RadioButton3.Checked = True)
        Start("Eve Park")
        Assert.Equal("User to change password at Next logon", F.DataGridView1.Rows(5).Cells(3).Value)
        Assert.Equal(512, CInt(Attr(EVE, "userAccountControl")))
        Assert.Equal(0L, CLng(Attr(EVE, "pwdLastSet")))
        Assert.Equal(133830432000000000L, CLng(Attr(ANN, "pwdLastSet")))

        ' With no Password in the settings, the reset asks for the password once and sets that.
        XML.Delete_Tree(Global_Variables.strXMLFile, "Settings/Setup/Password")
        F.btnPrev.PerformClick()
        Choose("Reset Passwords", Sub() F.RadioButton1.Checked = True)
        ' One "Enter Password" box is answered, and both ticked accounts must get that same
        ' password.
        WithDialog("Enter Password", Sub(Box)
                                         Box.Controls.OfType(Of TextBox).First().Text = "Typed-2nd!"
                                         Box.AcceptButton.PerformClick()
                                     End Sub, Sub() Start("Ann Lee", "Bob Marsh"))
        Assert.Equal(Hashed("Typed-2nd!"), Attr(ANN, "unicodePwd"))
        Assert.Equal(Hashed("Typed-2nd!"), Attr(BOB, "unicodePwd"))
    End Sub

    <Fact>
    Public Sub ExportWritesTheHeaderAndALineARow()
        Open()
        ' The filter lists several accounts, but only two are ticked, and Start runs one of them.
        Filter("*a*")
        ToTask("Locked Accounts", Users:={"Ann Lee", "Carol Diaz"})
        Start("Carol Diaz")
        Dim Saved As String = Path.Combine(Path.GetDirectoryName(Global_Variables.strXMLFile), "grid.txt")
        FileDialog(Saved, Sub() F.btnExport.PerformClick())
        ' The export writes a tab-separated header, then one line for each grid row, each ending
        ' in a tab. The row that was not run has an empty result, so two tabs sit together.
        Assert.Equal({"Name" & vbTab & "Account Locked" & vbTab & "ADsPath",
                      "Ann Lee" & vbTab & vbTab & "LDAP://uam.test/" & ANN & vbTab,
                      "Carol Diaz" & vbTab & "Account locked" & vbTab & "LDAP://uam.test/" & CAROL & vbTab}, File.ReadAllLines(Saved))
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheAccountRunsItsCommandAndSendsTheMailboxCommand()
        Open()
        Dim Folder As String = Path.GetDirectoryName(Global_Variables.strXMLFile)
        ' The delete command creates the "ran" folder, so the folder's existence proves the
        ' command ran. WaitDelete is set to "Yes" along with it.
        XML.Write_XML_Value(Global_Variables.strXMLFile, "Settings/RunCommands", "BatchFileDelete", "mkdir " & Path.Combine(Folder, "ran"))
        XML.Write_XML_Value(Global_Variables.strXMLFile, "Settings/RunCommands", "WaitDelete", "Yes")
        ' A mailbox is created through objPS, so the delete has one to remove. Afterwards
        ' Get-Mailbox must evaluate False.
        Global_Variables.objPS.RunScript("Add-PSSnapin Microsoft.Exchange.Management.PowerShell.E2010; Enable-Mailbox -Identity 'UAM\alee' -Database 'DB1'")
        Filter("*")
        ToTask("Delete Users", Sub()
                                    F.chkDelAccount.Checked = True
                                    F.chkMail.Checked = True
                                    F.coEmail.SelectedIndex = 0
                                    F.chkRuncmd.Checked = True
                                    F.chkNoPrompt.Checked = True
                                End Sub)
        Start("Ann Lee")
        Assert.Equal({"Administrator=", "Ann Lee=User Deleted", "Bob Marsh="}, Rows(True).Take(3))
        Assert.Throws(Of Runtime.InteropServices.COMException)(Function() Attr(ANN, "sAMAccountName"))
        Assert.Equal("bmarsh", Attr(BOB, "sAMAccountName"))
        ' CommandLog records the commands sent. The exact Disable-Mailbox line, with
        ' -Confirm:$false, must appear.
        Assert.Contains("Disable-Mailbox -Identity 'alee' -Confirm:$false -EV UAMError", Runspace.CommandLog)
        Assert.False(Global_Variables.objPS.Eval("Get-Mailbox -Identity alee"))
        Assert.True(Directory.Exists(Path.Combine(Folder, "ran")))

        ' Delete Shares ticked for an account that has no home or profile folder: nothing to remove
        ' there, and the account goes.
        F.btnPrev.PerformClick()
        ' chkDelAccount and chkNoPrompt stay ticked from the first round; only the mail and
        ' command options change.
        Choose("Delete Users", Sub()
                                    F.chkMail.Checked = False
                                    F.chkRuncmd.Checked = False
                                    F.chkDeleteShares.Checked = True
                                End Sub)
        Start("Bob Marsh")
        Assert.Equal("User Deleted", F.DataGridView1.Rows(2).Cells(3).Value)
        Assert.Throws(Of Runtime.InteropServices.COMException)(Function() Attr(BOB, "sAMAccountName"))

        ' A profile path that ends in a backslash, whose folder holds ntuser.man: a mandatory profile.
        Directory.CreateDirectory(Path.Combine(Folder, "prof"))
        File.WriteAllText(Path.Combine(Folder, "prof", "ntuser.man"), "")
        Using Entry As New DirectoryEntry("LDAP://uam.test/" & CAROL)
            ' The profile path, ending in a backslash, is committed to the account's entry before
            ' the delete runs.
            Entry.Properties("profilePath").Value = Folder & "\prof\"
            Entry.CommitChanges()
        End Using
        Start("Carol Diaz")
        Assert.Equal("User Deleted", F.DataGridView1.Rows(3).Cells(3).Value)
        Assert.Contains("Mandatory Profile Detected.", File.ReadAllText(Global_Variables.LOG_Path & Global_Variables.LOG_FILE))
    End Sub

    <Fact>
    Public Sub DeleteStopsTheMailboxStepWhenNoExchangeSessionOpens()
        Open()
        ' No PowerShell server is set, so the remote session cannot be made.
        Sql("UPDATE PowerShell SET PowerShellServer=?", "")
        Filter("*")
        ToTask("Delete Users", Sub()
                                    F.chkDelAccount.Checked = True
                                    F.chkMail.Checked = True
                                    F.coEmail.SelectedIndex = 0
                                    F.chkNoPrompt.Checked = True
                                End Sub)
        ' The count is taken first, so only the commands sent by this Start are checked.
        Dim Sent As Integer = Runspace.CommandLog.Count
        Start("Carol Diaz")
        ' The row reports the failure, and no command containing "$PS_Session -ScriptBlock" was
        ' sent.
        Assert.Equal("Error Deleteing User", F.DataGridView1.Rows(3).Cells(3).Value)
        Assert.DoesNotContain(Runspace.CommandLog.Skip(Sent), Function(Line) Line.Contains("$PS_Session -ScriptBlock"))
    End Sub

End Class
