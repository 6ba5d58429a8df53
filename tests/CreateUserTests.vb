Imports System.Data.OleDb
Imports System.DirectoryServices
Imports System.IO
Imports System.Windows.Forms
Imports UAM
Imports Xunit

''' <summary>
''' What the Create User and Import tests share: a licensed start with one new template, the
''' domain's entries as the program leaves them, and the user's clicks on the panes.
''' </summary>
Friend Module CreateUserSteps

    Public Const SALES As String = "OU=Sales,OU=Staff,DC=uam,DC=test"

    ''' <summary>
    ''' Starts the program, licensed by the test; adds a template with the Templates pane's Add
    ''' item and points the seed site's home server at the test's folder, so that the
    ''' \\server\C$\... folders land there. Gives back the template's GUID.
    ''' </summary>
    Public Function StartWithTemplate() As String
        StartMain()
        Global_Variables.Licensed = True
        ' CreateUserAddGroups keeps the connection string of the first start in this process (a
        ' module field set at its first use); each test has a database of its own.
        GetType(frmMain).Assembly.GetType("UAM.CreateUserAddGroups").GetField("connectionString", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static) _
            .SetValue(Nothing, Global_Variables.strProvider & Global_Variables.DBPATH & "UAM.mdb;User Id=admin;Password=;")
        Global_Variables.frmTemplates.AddToolStripMenuItem.PerformClick()
        Sql("UPDATE Server SET NTSRV=? WHERE GUID='5D1E7A40S'", Folder().TrimStart("/"c).Replace("/", "\"))
        Return Global_Variables.frmTemplates.TemplateList.Items.Cast(Of ListViewItem).Last().Name
    End Function

    ''' <summary>The test's folder, which holds its Settings.xml, UAM.mdb and domain store.</summary>
    Public Function Folder() As String
        Return Path.GetDirectoryName(Global_Variables.strXMLFile)
    End Function

    Public Sub Setting(ByVal Section As String, ByVal Key As String, ByVal Value As String)
        Write_XML_Value(Global_Variables.strXMLFile, "Settings/" & Section, Key, Value)
    End Sub

    ''' <summary>Parameterized SQL on the test's UAM.mdb, for what no pane can write.</summary>
    Public Sub Sql(ByVal Text As String, ByVal ParamArray Values() As String)
        Using Connection As New OleDbConnection(Global_Variables.strProvider & Global_Variables.DBPATH & "UAM.mdb")
            Connection.Open()
            Dim Command As New OleDbCommand(Text, Connection)
            For Each Value As String In Values
                Command.Parameters.AddWithValue("?", Value)
            Next
            Command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>The values of an attribute of the entry that Filter finds, joined by "|"; Nothing when none is found.</summary>
    Public Function Attr(ByVal Filter As String, ByVal Name As String) As String
        Dim Searcher As New DirectorySearcher(New DirectoryEntry("LDAP://uam.test"))
        Searcher.Filter = Filter
        Dim Found As SearchResult = Searcher.FindOne()
        If Found Is Nothing Then Return Nothing
        Dim Values As PropertyValueCollection = Found.GetDirectoryEntry().Properties(Name)
        Return String.Join("|", Enumerable.Range(0, Values.Count).Select(Function(i) CStr(Values(i))))
    End Function

    ''' <summary>"{SHA256}" and base64, as the domain stand-in keeps a password.</summary>
    Public Function Hashed(ByVal Password As String) As String
        Using Sha As Security.Cryptography.SHA256 = Security.Cryptography.SHA256.Create()
            Return "{SHA256}" & Convert.ToBase64String(Sha.ComputeHash(Text.Encoding.UTF8.GetBytes(Password)))
        End Using
    End Function

    ''' <summary>Brings a docked pane's tab to the front, as clicking it does.</summary>
    Public Sub ShowPane(ByVal Title As String)
        For Each HDBar As DevComponents.DotNetBar.Bar In frmMain.Instance.DotNetBarManager1.Bars
            For Each Item As DevComponents.DotNetBar.DockContainerItem In HDBar.Items
                If Item.Text = Title Then HDBar.SelectedDockContainerItem = Item
            Next
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>Picks the template and the site on the Create User pane by their text.</summary>
    Public Sub Pick(ByVal Template As String, ByVal Site As String)
        Dim Pane As frmCreateNewUser = Global_Variables.frmCreateUser
        Pane.NUTemplate.SelectedIndex = Pane.NUTemplate.FindStringExact(Template)
        Pane.NUSiteName.SelectedIndex = Pane.NUSiteName.FindStringExact(Site)
    End Sub

    ''' <summary>Clicks Staff in the AD tree, opens it and clicks one of its units: each click fills the OU box.</summary>
    Public Sub PickOU(ByVal Unit As String)
        Dim Tree As TreeView = Global_Variables.frmTreeView.TreeView1
        Dim Staff As TreeNode = Tree.Nodes("root").Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Staff")
        Tree.SelectedNode = Staff
        Staff.Expand()
        Tree.SelectedNode = Staff.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = Unit)
    End Sub

    Public Function LastLogEntry() As String
        Dim Items As ListView.ListViewItemCollection = Global_Variables.frmLog.LogView.Items
        Return Items(Items.Count - 1).Text
    End Function

End Module

''' <summary>
''' The Create User pane's Create button, which runs CreateUser.AddUser.
''' </summary>
Public Class CreateUserTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    <Fact>
    Public Sub Create_FromTemplate_MakesTheAccountWithItsNamesPasswordFlagsAttributesGroupsFoldersMailboxAndRunCommand()
        Dim Guid As String = StartWithTemplate()
        Dim Pane As frmCreateNewUser = Global_Variables.frmCreateUser
        Sql("UPDATE Templates SET HomePath=?, ProfilePath=?, ADUC_Home=?, HomeDirDrive=?, ADUC_Profile=? WHERE GUID=?",
            "C:\Users\%UserName%", "C:\Profiles\%UserName%", "\\%Server%\%UserName%$", "H:", "\\%Server%\Profiles\%UserName%", Guid)
        ' The template's groups: its Properties, then the Groups dialog that the grid's Group button
        ' opens (shown here without the modal loop), with Sales Team as the primary group.
        ShowPane("Templates")
        Global_Variables.frmTemplates.TemplateList.Items(Guid).Selected = True
        Global_Variables.frmTemplates.PropertiesToolStripMenuItem.PerformClick()
        Dim Groups As New frmAddGroups
        Groups.Show()
        For Each Row As DataGridViewRow In Groups.DataGridView2.Rows
            Row.Selected = {"Sales Team", "All Staff"}.Contains(CStr(Row.Cells(0).Value))
        Next
        Groups.btnAdd.PerformClick()
        For Each Row As DataGridViewRow In Groups.DataGridView1.Rows
            Row.Selected = CStr(Row.Cells(0).Value) = "Sales Team"
        Next
        Groups.Button3.PerformClick()
        Groups.OK_Button.PerformClick()
        ' AD attributes that every new user gets, from the AD Properties pane's Add box.
        For Each Pair As String() In {New String() {"department", "Sales"}, New String() {"description", "%last% (%SAMAccountName%)"}}
            Dim Attribute As New frmAddADProperties
            Attribute.Show()
            Attribute.cboAttribute.Text = Pair(0)
            Attribute.txtValue.Text = Pair(1)
            Attribute.OK_Button.PerformClick()
        Next
        ' An account type under the template, with a logon script of its own.
        ShowPane("Account Types")
        Dim Tree As DevComponents.AdvTree.AdvTree = Global_Variables.frmAccountType.AdvTree1
        Tree.SelectedNode = Tree.Nodes.Cast(Of DevComponents.AdvTree.Node).First(Function(n) CStr(n.Tag) = Guid)
        Global_Variables.frmAccountType.AddAccountType.PerformClick()
        Sql("UPDATE AccountTypes SET LoginScript='sales.cmd' WHERE ParentGuid=?", Guid)
        Setting("RunCommands", "BatchFileCreate", "touch " & Folder() & "/%UserName%.ran")
        Setting("RunCommands", "WaitNew", "Yes")
        Setting("Preferences", "PasswordNeverExpire", "Yes")
        Setting("Preferences", "CantChangePassword", "Yes")
        Setting("Preferences", "ForcePasswordChange", "Yes")
        Dim Commands As Integer = Management.Automation.Runspaces.Runspace.CommandLog.Count

        Pick("New Template", "Main Site")
        Pane.CUTemplates.SelectedNode = Pane.CUTemplates.AdvTree.Nodes.Cast(Of DevComponents.AdvTree.Node).First(Function(n) CStr(n.Tag) = Guid).Nodes(0)
        PickOU("Sales")
        Pane.strFirst.Text = "John"
        Pane.strLast.Text = "Smith"
        Pane.Create_Mail_Account.Checked = True
        Pane.Run_script.Checked = True
        Pane.btnCreate.PerformClick()

        Dim User As String = "(sAMAccountName=jsmith)"
        Assert.Equal("CN=John Smith," & SALES, Attr(User, "distinguishedName"))
        Assert.Equal("jsmith@uam.test", Attr(User, "userPrincipalName"))
        Assert.Equal("John Smith|John|Smith", Attr(User, "displayName") & "|" & Attr(User, "givenName") & "|" & Attr(User, "sn"))
        Assert.Equal(Hashed("Welcome1!"), Attr(User, "unicodePwd"))
        Assert.Equal(CStr(512 Or &H40 Or &H10000), Attr(User, "userAccountControl"))
        Assert.Equal("0", Attr(User, "pwdLastSet"))
        Dim Server As String = "\\" & Folder().TrimStart("/"c).Replace("/", "\")
        Assert.Equal(Server & "\jsmith$|H:|sales.cmd|" & Server & "\Profiles\jsmith",
                     String.Join("|", {"homeDirectory", "homeDrive", "scriptPath", "profilePath"}.Select(Function(a) Attr(User, a))))
        Assert.Equal("Sales|Smith (jsmith)", Attr(User, "department") & "|" & Attr(User, "description"))
        Assert.Equal("CN=Sales Team,OU=Groups,DC=uam,DC=test|CN=All Staff,OU=Groups,DC=uam,DC=test", Attr(User, "memberOf"))
        Assert.Equal("1110", Attr(User, "primaryGroupID"))
        Assert.True(Directory.Exists(Path.Combine(Folder(), "C$", "Users", "jsmith")))
        Assert.True(Directory.Exists(Path.Combine(Folder(), "C$", "Profiles", "jsmith")))
        Assert.True(File.Exists(Path.Combine(Folder(), "jsmith.ran")))
        Assert.Contains("Invoke-Command -Session $PS_Session -ScriptBlock{Enable-Mailbox -Identity 'UAM\jsmith' -Database 'Mailbox Database' -EV UAMError}",
                        Management.Automation.Runspaces.Runspace.CommandLog.Skip(Commands))
        For Each Label As Label In {Pane.UserAccount, Pane.ADDGROUPS, Pane.CreateDirs, Pane.MailAccount, Pane.run}
            Assert.Equal("Completed", Label.Text)
        Next
        Assert.Equal("Finished", Pane.Progress.Text)
        Assert.EndsWith("Created User jsmith", LastLogEntry())
        Assert.Contains("User Created.", File.ReadAllText(Path.Combine(Folder(), "UAM.log")))
    End Sub

    <Fact>
    Public Sub Create_TakenName_TakesTheNextNumberEachTime_InTheTemplatesOU()
        Dim Guid As String = StartWithTemplate()
        Dim Pane As frmCreateNewUser = Global_Variables.frmCreateUser
        Sql("INSERT INTO TemplateVariables VALUES (?, 'OU', ?)", Guid, SALES)
        Pick("New Template", "Main Site")
        ' Ann Lee (alee) is in the seed domain; AltSetupID, AltSamAccountName and AltUPN add %n%.
        Pane.strFirst.Text = "Ann"
        Pane.strLast.Text = "Lee"
        Pane.btnCreate.PerformClick()
        Pane.btnCreate.PerformClick()

        Assert.Equal(SALES, Pane.strOU.Text)
        For Each Number As String In {"0", "1"}
            Dim User As String = "(sAMAccountName=alee" & Number & ")"
            Assert.Equal("CN=Ann Lee " & Number & "," & SALES, Attr(User, "distinguishedName"))
            Assert.Equal("alee" & Number & "@uam.test", Attr(User, "userPrincipalName"))
        Next
    End Sub

    <Fact>
    Public Sub Create_CopyingGroups_GoesOnPastAGroupOrUserThatIsNotFound_AndSetsTheWholePrimaryGroupRID()
        Dim Guid As String = StartWithTemplate()
        Dim Pane As frmCreateNewUser = Global_Variables.frmCreateUser
        Sql("INSERT INTO Groups VALUES (?, 'G1', 'G1', 'Domain Admins')", Guid)
        ' Ann Lee is also in a group of another domain of the forest, which this domain does not find.
        File.AppendAllText(Environment.GetEnvironmentVariable("UAM_DOMAIN_STORE"),
                           vbLf & "dn: CN=Partners,CN=Users,DC=partner,DC=test" & vbLf & "objectClass: group" & vbLf & "member: CN=Ann Lee," & SALES & vbLf)
        Pick("New Template", "Main Site")
        PickOU("Sales")
        Pane.Copy_user.Checked = True
        Dim Unit As TreeNode = Global_Variables.frmTreeView.TreeView1.SelectedNode
        Unit.Expand()
        ' Copied from Ann Lee; then from Bob Marsh, whom another administrator deletes after he was picked.
        For Each [Case] As String() In {New String() {"Ann Lee", "John", "jsmith"}, New String() {"Bob Marsh", "Tom", "tsmith"}}
            Global_Variables.frmTreeView.TreeView1.SelectedNode = Unit.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = [Case](0))
            If [Case](0) = "Bob Marsh" Then
                Dim Bob As New DirectoryEntry("LDAP://CN=Bob Marsh," & SALES)
                Bob.Parent.Children.Remove(Bob)
            End If
            Pane.strFirst.Text = [Case](1)
            Pane.strLast.Text = "Smith"
            Pane.btnCreate.PerformClick()

            Dim User As String = "(sAMAccountName=" & [Case](2) & ")"
            Assert.Equal("512", Attr(User, "primaryGroupID"))
            Assert.Equal("Completed", Pane.ADDGROUPS.Text)
            Assert.EndsWith("Errors Creating User " & [Case](2), LastLogEntry())
        Next
        Assert.Equal("CN=Domain Admins,CN=Users,DC=uam,DC=test|CN=Sales Team,OU=Groups,DC=uam,DC=test", Attr("(sAMAccountName=jsmith)", "memberOf"))
    End Sub

    <Fact>
    Public Sub Create_AttributeValueThatDoesNotConvert_IsAWarning_AndTheNextAttributesAreStillSet()
        StartWithTemplate()
        Dim Pane As frmCreateNewUser = Global_Variables.frmCreateUser
        For Each Row As String() In {New String() {"Integer", "uidNumber", "1,500"}, New String() {"String", "department", "Sales"}}
            Dim Attribute As New frmAddADProperties
            Attribute.Show()
            Attribute.cboType.SelectedItem = Row(0)
            Attribute.cboAttribute.Text = Row(1)
            Attribute.txtValue.Text = Row(2)
            Attribute.OK_Button.PerformClick()
        Next
        Pick("New Template", "Main Site")
        PickOU("Sales")
        Pane.strFirst.Text = "John"
        Pane.strLast.Text = "Smith"
        Pane.btnCreate.PerformClick()

        Assert.Equal("", Attr("(sAMAccountName=jsmith)", "uidNumber"))
        Assert.Equal("Sales", Attr("(sAMAccountName=jsmith)", "department"))
        Assert.EndsWith("Errors Creating User jsmith", LastLogEntry())
    End Sub

    <Fact>
    Public Sub Create_WithTheAccountStepUnticked_MakesNoAccount_InAMixedModeDomain()
        Dim Guid As String = StartWithTemplate()
        Dim Pane As frmCreateNewUser = Global_Variables.frmCreateUser
        ' The template's OU variable, named in lower case as it was typed into the Add Variable box.
        Sql("INSERT INTO TemplateVariables VALUES (?, 'ou', ?)", Guid, SALES)
        Using Domain As New DirectoryEntry("LDAP://DC=uam,DC=test")
            Domain.Properties("nTMixedDomain").Value = 1
            Domain.CommitChanges()
        End Using
        ' The domain is loaded again, as Enter in the AD pane's domain box does.
        Dim Tree As frmTreeView_AD = Global_Variables.frmTreeView
        Tree.ComboBoxEx1.Text = "uam.test"
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Tree.ComboBoxEx1, {New KeyEventArgs(Keys.Enter)})
        Assert.Equal(Domain_Type.DOMAIN_2K_MIXED, Global_Variables.Domain_Mode)
        Pick("New Template", "Main Site")
        Pane.strFirst.Text = "John"
        Pane.strLast.Text = "Smith"
        Pane.Create_User_Account.Checked = False
        Pane.btnCreate.PerformClick()

        Assert.Equal("Finished", Pane.Progress.Text)
        Assert.Equal(SALES, Pane.strOU.Text)
        Assert.Null(Attr("(sAMAccountName=jsmith)", "cn"))
    End Sub

    ''' <summary>True when the Highlighter's orange frame is drawn around the box.</summary>
    Private Shared Function Highlighted(ByVal Box As Control) As Boolean
        Using Picture As New Drawing.Bitmap(Box.Parent.Width, Box.Parent.Height)
            Box.Parent.DrawToBitmap(Picture, New Drawing.Rectangle(0, 0, Picture.Width, Picture.Height))
            Return Picture.GetPixel(Box.Left - 2, Box.Top + Box.Height \ 2).ToArgb = Drawing.Color.Orange.ToArgb
        End Using
    End Function

    <Fact>
    Public Sub Create_StopsWithoutAnAccount_WhenTemplateSiteOrOUIsMissing_OrTheNameHasAForbiddenCharacter()
        StartWithTemplate()
        Dim Pane As frmCreateNewUser = Global_Variables.frmCreateUser
        Pane.strFirst.Text = "John"
        Pane.strLast.Text = "Smith"
        Dim Cases As New List(Of Tuple(Of Action, Control)) From {
            Tuple.Create(Of Action, Control)(Sub() Pick("", "Main Site"), Pane.NUTemplate),
            Tuple.Create(Of Action, Control)(Sub() Pick("New Template", ""), Pane.NUSiteName),
            Tuple.Create(Of Action, Control)(Sub()
                                                 Pick("New Template", "Main Site")
                                                 Pane.strOU.Text = ""
                                             End Sub, Pane.strOU)}
        For Each [Case] In Cases
            PickOU("Sales")
            [Case].Item1.Invoke()
            WithDialog("not selected", Sub(Box) Box.DialogResult = DialogResult.OK, Sub() Pane.btnCreate.PerformClick())
            Application.DoEvents()
            For Each Box As Control In {Pane.NUTemplate, Pane.NUSiteName, Pane.strOU}
                Assert.Equal(Box Is [Case].Item2, Highlighted(Box))
            Next
            Assert.Null(Attr("(sAMAccountName=jsmith)", "cn"))
        Next

        PickOU("Sales")
        Pane.strFirst.Text = "Jo;hn"
        Pane.btnCreate.PerformClick()
        Assert.EndsWith("Invalid Char in user name: INVAILD_CHAR", LastLogEntry())
        Assert.Equal("Invalid Char in name.", frmMain.Instance.lbStatus.Text)
        Assert.Null(Attr("(sAMAccountName=jsmith)", "cn"))
    End Sub

End Class

''' <summary>
''' The Import pane (frmImport): a delimited file, its named columns, options and ticked rows, run
''' by the Create User pane's Import button.
''' </summary>
Public Class ImportUsersTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    ''' <summary>
    ''' Writes the rows to a file in the test's folder, opens it with Browse (the name typed into
    ''' the Open dialog) and names the columns from the header's right-click menu.
    ''' </summary>
    Private Shared Function OpenFile(ByVal ParamArray Rows() As String) As frmImport
        Dim Import As frmImport = Global_Variables.frmImportUsers
        Dim FileName As String = Path.Combine(Folder(), "users.csv")
        File.WriteAllLines(FileName, Rows)
        ShowPane("Import")
        WithDialog("Open", Sub(Box)
                               Dim All As New List(Of Control)
                               Dim AddAll As Action(Of Control) = Sub(Parent)
                                                                      All.Add(Parent)
                                                                      For Each Child As Control In Parent.Controls
                                                                          AddAll(Child)
                                                                      Next
                                                                  End Sub
                               AddAll(Box)
                               All.First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown).Text = FileName
                               CType(All.First(Function(c) TypeOf c Is Button AndAlso c.Text.Replace("&", "") = "Open"), Button).PerformClick()
                           End Sub, Sub() Import.btnBrowse.PerformClick())
        Dim Names() As ToolStripMenuItem = {Import.FirstNameToolStripMenuItem, Import.LastNameToolStripMenuItem, Import.PasswordToolStripMenuItem, Import.GroupToolStripMenuItem}
        For Column As Integer = 1 To Names.Length
            NameColumn(Column, Names(Column - 1))
        Next
        Return Import
    End Function

    ''' <summary>Right-clicks the column's header and picks the item of its menu.</summary>
    Private Shared Sub NameColumn(ByVal Column As Integer, ByVal Item As ToolStripMenuItem)
        Dim Grid As DataGridView = Global_Variables.frmImportUsers.DataGridView1
        Dim Header As Drawing.Rectangle = Grid.GetCellDisplayRectangle(Column, -1, False)
        Dim Middle As New Drawing.Point(Header.X + Header.Width \ 2, Header.Y + Header.Height \ 2)
        Cursor.Position = Grid.PointToScreen(Middle)
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(Grid, {New MouseEventArgs(MouseButtons.Right, 1, Middle.X, Middle.Y, 0)})
        Item.PerformClick()
    End Sub

    Private Shared Sub PickAndImport()
        Pick("New Template", "Main Site")
        PickOU("Sales")
        Global_Variables.frmCreateUser.btnImport.PerformClick()
    End Sub

    <Fact>
    Public Sub Import_TwoTickedRows_MakeTwoUsersWithTheirPasswordsAndGroups()
        StartWithTemplate()
        Dim Import As frmImport = OpenFile("Mary,Jones,Pass-1,Sales Team", "Tom,Brown,Pass-2,Engineers")
        Assert.Equal({"", "%FIRSTNAME%", "%LASTNAME%", "%PASSWORD%", "%GROUP%"}, Import.DataGridView1.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))
        ' Group picked again on the group column, or the column named back to its default and
        ' then Group again, still counts one group column.
        Dim Groups As Short = Global_Variables.ImportGroupNum
        For Each Item As ToolStripMenuItem In {Import.GroupToolStripMenuItem, Import.IMPORTxToolStripMenuItem, Import.GroupToolStripMenuItem}
            NameColumn(4, Item)
        Next
        Assert.Equal(Groups, Global_Variables.ImportGroupNum)
        Assert.True(Global_Variables.frmCreateUser.btnImport.Enabled)
        Import.btnSelect.PerformClick()
        PickAndImport()

        Assert.Equal("CN=Mary Jones," & SALES, Attr("(sAMAccountName=mjones)", "distinguishedName"))
        Assert.Equal(Hashed("Pass-1"), Attr("(sAMAccountName=mjones)", "unicodePwd"))
        Assert.Equal("CN=Sales Team,OU=Groups,DC=uam,DC=test", Attr("(sAMAccountName=mjones)", "memberOf"))
        Assert.Equal("CN=Tom Brown," & SALES, Attr("(sAMAccountName=tbrown)", "distinguishedName"))
        Assert.Equal(Hashed("Pass-2"), Attr("(sAMAccountName=tbrown)", "unicodePwd"))
        Assert.Equal("CN=Engineers,OU=Groups,DC=uam,DC=test", Attr("(sAMAccountName=tbrown)", "memberOf"))
        Assert.Equal("2 users imported, 0 errors, 0 warnings", frmMain.Instance.lbStatus.Text)
        Dim Log As String = File.ReadAllText(Path.Combine(Folder(), "Import.log"))
        Assert.Contains("Mary Jones" & vbTab & "mjones" & vbTab & "mjones@uam.test" & vbTab & "Pass-1" & vbTab & "No", Log)
        Assert.Contains("Tom Brown" & vbTab & "tbrown" & vbTab & "tbrown@uam.test" & vbTab & "Pass-2" & vbTab & "No", Log)
    End Sub

    <Fact>
    Public Sub Import_BadRow_StopsTheRunWhenStopOnErrorIsSet_AndNotWhenItIsNot()
        StartWithTemplate()
        Setting("Preferences", "ErrorLogFilePath", Folder() & Path.DirectorySeparatorChar)
        Dim Import As frmImport = OpenFile("Mary,Jones,Pass-1,Sales Team", "Ke;n,Bad,Pass-2,Sales Team", "Tom,Brown,Pass-3,Engineers")
        Import.btnSelect.PerformClick()
        Import.StopErrors.Checked = True
        PickAndImport()

        Assert.NotNull(Attr("(sAMAccountName=mjones)", "cn"))
        Assert.Null(Attr("(sAMAccountName=kbad)", "cn"))
        Assert.Null(Attr("(sAMAccountName=tbrown)", "cn"))
        Assert.Equal({"Ke;n,Bad,Pass-2,Sales Team"}, File.ReadAllLines(Path.Combine(Folder(), "Import.err")))

        Import.StopErrors.Checked = False
        Import.DataGridView1.Rows(0).Cells(0).Value = False
        PickAndImport()

        Assert.Null(Attr("(sAMAccountName=kbad)", "cn"))
        Assert.Equal("CN=Tom Brown," & SALES, Attr("(sAMAccountName=tbrown)", "distinguishedName"))
        Assert.Null(Attr("(sAMAccountName=mjones0)", "cn"))
    End Sub

End Class
