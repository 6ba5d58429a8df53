Imports System.Data.OleDb
Imports System.Reflection
Imports System.Windows.Forms
Imports DevComponents.DotNetBar
Imports UAM
Imports Xunit

''' <summary>
''' The panes that new users are made from: templates, account types, their property grid with
''' groups, variables and logon hours, sites and the AD attribute defaults, each driven from the
''' main window as a user drives it, against the test's copy of UAM.mdb.
''' </summary>
Public Class TemplateTests
    Implements IDisposable

    ''' <summary>
    ''' Reflection flags for reaching the private instance fields and methods through which the
    ''' tests drive label editing, grid rows and row editors.
    ''' </summary>
    Private Const NON_PUBLIC As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Licensed is reset before CloseAll, so a test that switched the licence on does not leave
        ' it on for the next test's instance.
        Global_Variables.Licensed = False
        CloseAll()
    End Sub

    ''' <summary>Runs the SQL on the test's copy of UAM.mdb; the first column of each row it gives.</summary>
    Private Shared Function Sql(ByVal Text As String, ByVal ParamArray Values() As String) As List(Of String)
        Dim Rows As New List(Of String)
        ' Each call opens its own connection, so it reads back what the program has written to the
        ' file through its own connections.
        Using Connection As New OleDbConnection(strProvider & DBPATH & "UAM.mdb")
            Connection.Open()
            Dim Command As New OleDbCommand(Text, Connection)
            For Each Value As String In Values
                ' OleDb binds parameters by position: each "?" in the text takes the next value in
                ' order, and the "?" name given here is not used for matching.
                Command.Parameters.AddWithValue("?", Value)
            Next
            ' Statements that return no rows (INSERT, UPDATE, CREATE) also run through
            ' ExecuteReader; the loop reads nothing and the list comes back empty.
            Dim Reader As OleDbDataReader = Command.ExecuteReader()
            While Reader.Read()
                ' Only column 0 is read, and NULL becomes Nothing; GetString needs a text column,
                ' which is why one query casts EX_VERSION to TEXT.
                Rows.Add(If(Reader.IsDBNull(0), Nothing, Reader.GetString(0)))
            End While
            Reader.Close()
        End Using
        Return Rows
    End Function

    ''' <summary>
    ''' Starts the program as a new run does (the grids' property bags start empty), sets the
    ''' licence, and brings the panes' tabs to the front.
    ''' </summary>
    Private Shared Function Open(ByVal ParamArray Panes() As Func(Of Form)) As frmMain
        ' New, empty property bags are set before StartMain, so startup fills them as on a first
        ' run instead of adding to items left by an earlier test.
        Global_Variables.PGTemplateProperties = New CustomCls.CustomClass
        Global_Variables.PGADProperties = New CustomCls.CustomClass
        Dim Main As frmMain = StartMain()
        ' The licence is switched on only after startup, so startup itself runs unlicensed and the
        ' test's own actions run licensed.
        Global_Variables.Licensed = True
        Front(Panes)
        Return Main
    End Function

    ''' <summary>Brings the panes' tabs to the front, as a user clicks them.</summary>
    Private Shared Sub Front(ByVal ParamArray Panes() As Func(Of Form))
        For Each Pane As Func(Of Form) In Panes
            ' Each pane's form is looked for among the dock items of every bar, and the item
            ' holding it becomes that bar's selected tab; Pane() is called again for each item, so
            ' the Func must return the same form every time for the Is check to match.
            For Each HDBar As Bar In frmMain.Instance.DotNetBarManager1.Bars
                For Each Item As DockContainerItem In HDBar.Items.OfType(Of DockContainerItem)()
                    If Item.Control Is Pane() Then HDBar.SelectedDockContainerItem = Item
                Next
            Next
        Next
        ' DoEvents lets the messages queued by the tab switch be handled before the test goes on.
        Application.DoEvents()
    End Sub

    ''' <summary>Adds a template from the Templates pane's menu; its key.</summary>
    Private Shared Function AddTemplate() As String
        frmTemplates.AddToolStripMenuItem.PerformClick()
        ' Single throws unless exactly one item is called "New Template", so a caller must not
        ' already have an unrenamed one; the item's Name is the key the tests use as the
        ' template's GUID.
        Return frmTemplates.TemplateList.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "New Template").Name
    End Function

    ''' <summary>Types the text into the label edit box the control opened and presses Enter.</summary>
    Private Shared Sub TypeLabel(ByVal Owner As Object, ByVal Text As String)
        ' The text box is read from the control's private field, where the control keeps it while
        ' a label edit is open.
        Dim Box As TextBox = CType(Owner.GetType().GetField("edit_text_box", NON_PUBLIC).GetValue(Owner), TextBox)
        Box.Text = Text
        ' OnKeyDown is protected, so it is invoked by reflection; the Enter key press reaches
        ' whatever handler the control attached to the box, as a real key press would.
        GetType(Control).GetMethod("OnKeyDown", NON_PUBLIC).Invoke(Box, {New KeyEventArgs(Keys.Enter)})
        Application.DoEvents()
    End Sub

    ''' <summary>Selects the grid's row for the property, as a click on it does.</summary>
    Private Shared Function Row(ByVal Grid As AdvPropertyGrid, ByVal Name As String) As GridItem
        ' The DevComponents grid hosts a standard PropertyGrid, and exactly one is expected among
        ' its child controls.
        Dim Inner As PropertyGrid = Grid.Controls.OfType(Of PropertyGrid)().Single()
        Dim Rows As New List(Of GridItem)
        ' Walk collects every descendant row depth-first, including category rows; those have no
        ' PropertyDescriptor, and the filter below skips them.
        Dim Walk As Action(Of GridItem) = Sub(Item)
                                              For Each Child As GridItem In Item.GridItems
                                                  Rows.Add(Child)
                                                  Walk(Child)
                                              Next
                                          End Sub
        ' The root row is only reachable through a private field, so the walk starts from it by
        ' reflection.
        Walk(CType(GetType(PropertyGrid).GetField("root_grid_item", NON_PUBLIC).GetValue(Inner), GridItem))
        ' Single requires the property name to match exactly one row across all categories;
        ' setting SelectedGridItem is what a click on the row does.
        Inner.SelectedGridItem = Rows.Single(Function(r) r.PropertyDescriptor IsNot Nothing AndAlso r.PropertyDescriptor.Name = Name)
        Return Inner.SelectedGridItem
    End Function

    ''' <summary>Types a value into the property's row and leaves it: the grid raises its change events.</summary>
    Private Shared Sub Edit(ByVal Grid As AdvPropertyGrid, ByVal Name As String, ByVal Value As Object)
        Dim Item As GridItem = Row(Grid, Name)
        ' Reflection copies by-reference arguments back into the array, so any message SetValue
        ' gives out lands in Args(1) and is shown when SetValue returns False.
        Dim Args() As Object = {Value, Nothing}
        Assert.True(CBool(Item.GetType().GetMethod("SetValue", NON_PUBLIC Or BindingFlags.Public).Invoke(Item, Args)), CStr(Args(1)))
    End Sub

    ''' <summary>Presses the property row's button, which runs the row's editor.</summary>
    Private Shared Sub Press(ByVal Grid As AdvPropertyGrid, ByVal Name As String)
        Dim Item As GridItem = Row(Grid, Name)
        Dim Inner As PropertyGrid = Grid.Controls.OfType(Of PropertyGrid)().Single()
        ' The grid's private view object is handed to EditValue as the editor's host, as pressing
        ' the row's button does.
        Dim View As Object = GetType(PropertyGrid).GetField("property_grid_view", NON_PUBLIC).GetValue(Inner)
        Item.GetType().GetMethod("EditValue", NON_PUBLIC Or BindingFlags.Public).Invoke(Item, {View})
    End Sub

    Private Shared Function Tool(ByVal Grid As AdvPropertyGrid, ByVal Name As String) As BaseItem
        ' Single fails if no toolbar item, or more than one, has this Name.
        Return Grid.Toolbar.Items.Single(Function(i) i.Name = Name)
    End Function

    <Fact>
    Public Sub WithoutLicence_AddingATemplateOrDeletingAnAccountTypeWritesNothing()
        Open(Function() frmTemplates, Function() frmAccountType)
        ' Setup runs licensed: one template and one account type under it exist before the licence
        ' is taken away.
        Dim Key As String = AddTemplate()
        frmAccountType.AdvTree1.SelectedNode = frmAccountType.AdvTree1.Nodes.Single()
        frmAccountType.AddAccountType.PerformClick()
        frmAccountType.AdvTree1.SelectedNode = frmAccountType.AdvTree1.Nodes.Single().Nodes.Single()
        Global_Variables.Licensed = False

        ' The unlicensed add must leave the table and the list at the one earlier template and
        ' give the reason in the status bar.
        frmTemplates.AddToolStripMenuItem.PerformClick()
        Assert.Equal({Key}, Sql("SELECT GUID FROM Templates"))
        Assert.Equal(1, frmTemplates.TemplateList.Items.Count)
        Assert.Equal("No License - Templates can not be Added", frmMain.Instance.lbStatus.Text)

        ' Delete acts on the account-type node selected before the licence was removed;
        ' unlicensed, neither the row nor the tree node goes.
        frmAccountType.Delete.PerformClick()
        Assert.Single(Sql("SELECT GUID FROM AccountTypes"))
        Assert.Single(frmAccountType.AdvTree1.Nodes.Single().Nodes)
        Assert.Equal("No License - AccountTypes can not be deleted", frmMain.Instance.lbStatus.Text)
    End Sub

    <Fact>
    Public Sub NextStart_ListsTemplatesAccountTypesSitesAndAttributes_KeyedByGuid()
        Open()
        ' Rows with fixed keys are inserted straight into the tables, then the program is closed
        ' and shown again, so every pane is filled from the tables alone.
        Sql("INSERT INTO Templates (GUID, Name) VALUES ('T1A', 'Staff')")
        Sql("INSERT INTO AccountTypes (GUID, Name, ParentGuid) VALUES ('A1', 'Teachers', 'T1A')")
        Sql("INSERT INTO W2K VALUES ('Boolean', 'msExchHideFromAddressLists', 'true')")
        CloseAll()
        ' Only the AD property bag is renewed before the restart; PGADProperties(0) below expects
        ' the inserted attribute to be its first item.
        Global_Variables.PGADProperties = New CustomCls.CustomClass
        UAM.My.MyProject.Forms.frmMain.Show()
        Front(Function() frmW2K)

        ' Each view is looked up by GUID: the list by item key, the combo by Value, the trees by
        ' Tag, with account types as children of their template's node.
        Assert.Equal("Staff", frmTemplates.TemplateList.Items("T1A").Text)
        Assert.Equal("Staff", frmCreateUser.NUTemplate.Items.Cast(Of ComboBoxItem)().Single(Function(c) c.Value = "T1A").ToString())
        Assert.Equal("Teachers", frmAccountType.AdvTree1.Nodes.Single(Function(n) n.Tag = "T1A").Nodes.Single(Function(n) n.Tag = "A1").Text)
        Assert.Equal("Teachers", frmCreateUser.CUTemplates.AdvTree.Nodes.Single(Function(n) n.Tag = "T1A").Nodes.Single(Function(n) n.Tag = "A1").Text)
        ' No row is inserted for this site key here, so it comes from the test's copy of UAM.mdb.
        Assert.Equal("Main Site", frmSites.ServerList.Items("5D1E7A40S").Text)
        Dim Attribute As CustomCls.CustomProperty = PGADProperties(0)
        ' The category follows from the Boolean type column, and the stored lowercase 'true' reads
        ' back as "True", which is what CStr gives for a Boolean.
        Assert.Equal({"msExchHideFromAddressLists", "AD Boolean Attributes", "True"}, {Attribute.Name, Attribute.Category, CStr(Attribute.Value)})
    End Sub

    <Fact>
    Public Sub NextStart_AnAttributeRowThatCannotBeRead_IsReported()
        Open()
        ' A NULL in the type column leaves the row unreadable; loading it must put up a message
        ' box rather than fail silently.
        Sql("INSERT INTO W2K VALUES (NULL, 'info', 'Notes')")
        CloseAll()
        Global_Variables.PGADProperties = New CustomCls.CustomClass
        UAM.My.MyProject.Forms.frmMain.Show()
        Dim Told As Boolean = False
        ' Told records that a box with this caption appeared while the pane was brought forward;
        ' setting its DialogResult closes the modal box.
        WithDialog("Loading Active Directory Properties", Sub(Box)
                                                              Told = True
                                                              Box.DialogResult = DialogResult.OK
                                                          End Sub, Sub() Front(Function() frmW2K))
        Assert.True(Told)
    End Sub

    <Fact>
    Public Sub AddTemplate_ReachesEveryView_AndTheListSwitchesView()
        Open(Function() frmTemplates)
        Dim Key As String = AddTemplate()

        ' One new template, named "New Template", must reach the table, the list, the new-user
        ' combo and both template trees, all keyed by the same GUID.
        Assert.Equal({"New Template"}, Sql("SELECT Name FROM Templates WHERE GUID=?", Key))
        Assert.Equal("New Template", frmTemplates.TemplateList.Items(Key).Text)
        Assert.Equal(Key, frmCreateUser.NUTemplate.Items.Cast(Of ComboBoxItem)().Single().Value)
        Assert.Equal(Key, frmCreateUser.CUTemplates.AdvTree.Nodes.Single().Tag)
        Assert.Equal(Key, frmAccountType.AdvTree1.Nodes.Single().Tag)

        ' The view toggle is the ButtonItem named btnToggleView on the only Bar in the pane's tool
        ' strip container.
        Dim Toggle As ButtonItem = frmTemplates.ToolStripContainer1.ContentPanel.Controls.OfType(Of Bar)().Single().Items.OfType(Of ButtonItem)().Single(Function(i) i.Name = "btnToggleView")
        ' A click on the toggle itself switches to large icons; its btnReportView sub-item
        ' switches back to the details view.
        ClickItem(Toggle)
        Assert.Equal(View.LargeIcon, frmTemplates.TemplateList.View)
        ClickItem(Toggle.SubItems.Single(Function(i) i.Name = "btnReportView"))
        Assert.Equal(View.Details, frmTemplates.TemplateList.View)
    End Sub

    <Fact>
    Public Sub ToolbarAdd_AddsTheFirstTemplateToAnEmptyList_AndEveryView()
        Open(Function() frmTemplates)
        Assert.Equal(0, frmTemplates.TemplateList.Items.Count)
        ' The toolbar's add button is found by its tooltip, and it must add even when the list
        ' starts empty.
        Dim Add As ButtonItem = frmTemplates.ToolStripContainer1.ContentPanel.Controls.OfType(Of Bar)().Single().Items.OfType(Of ButtonItem)().Single(Function(i) i.Tooltip = "Add Template")
        ClickItem(Add)

        Dim Key As String = frmTemplates.TemplateList.Items.Cast(Of ListViewItem)().Single().Name
        Assert.Equal({"New Template"}, Sql("SELECT Name FROM Templates WHERE GUID=?", Key))
        Assert.Equal(Key, frmCreateUser.NUTemplate.Items.Cast(Of ComboBoxItem)().Single().Value)
        Assert.Equal(Key, frmCreateUser.CUTemplates.AdvTree.Nodes.Single().Tag)
        Assert.Equal(Key, frmAccountType.AdvTree1.Nodes.Single().Tag)
    End Sub

    <Fact>
    Public Sub CopyPaste_CopiesTheRowItsGroupsAndVariablesIntoEveryView()
        Open(Function() frmTemplates)
        Dim Key As String = AddTemplate()
        ' The template gets a column value, a group row and a variable row, so the paste can be
        ' checked for copying all three.
        Sql("UPDATE Templates SET HomePath=? WHERE GUID=?", "E:\Users", Key)
        Sql("INSERT INTO Groups VALUES (?,'G1','G1','Sales Team')", Key)
        Sql("INSERT INTO TemplateVariables VALUES (?,'Dept','Sales')", Key)

        frmTemplates.CopyToolStripMenuItem.PerformClick()
        frmTemplates.PasteToolStripMenuItem.PerformClick()

        ' The copy gets a new GUID and the name prefixed with "Copy of "; Single asserts that
        ' exactly one such row exists.
        Dim Copy As String = Sql("SELECT GUID FROM Templates WHERE Name='Copy of New Template'").Single()
        Assert.Equal({"E:\Users"}, Sql("SELECT HomePath FROM Templates WHERE GUID=?", Copy))
        ' The group row keeps its own GUID and primary-group GUID; only its owning template GUID
        ' changes to the copy's.
        Assert.Equal({"Sales Team"}, Sql("SELECT Name FROM Groups WHERE Template_GUID=? AND GUID='G1' AND Primary_Group_Guid='G1'", Copy))
        Assert.Equal({"Sales"}, Sql("SELECT Template_Variables_Value FROM TemplateVariables WHERE GUID=? AND Template_Variables_Attribute='Dept'", Copy))
        Assert.Equal("Copy of New Template", frmTemplates.TemplateList.Items(Copy).Text)
        Assert.Equal("Copy of New Template", frmCreateUser.NUTemplate.Items.Cast(Of ComboBoxItem)().Single(Function(c) c.Value = Copy).ToString())
        Assert.Equal("Copy of New Template", frmCreateUser.CUTemplates.AdvTree.Nodes.Single(Function(n) n.Tag = Copy).Text)
        Assert.Equal("Copy of New Template", frmAccountType.AdvTree1.Nodes.Single(Function(n) n.Tag = Copy).Text)
        ' Paste is disabled once it has been used, so the same copy cannot be pasted a second
        ' time.
        Assert.False(frmTemplates.PasteToolStripMenuItem.Enabled)
    End Sub

    <Fact>
    Public Sub RenameInPlace_SavesTheNameAndRenamesEveryView()
        Open(Function() frmTemplates)
        Dim Key As String = AddTemplate()

        frmTemplates.RenameToolStripMenuItem.PerformClick()
        ' Rename opens the ListView's label editor, whose text box TypeLabel reaches through the
        ' list's private item control.
        TypeLabel(GetType(ListView).GetField("item_control", NON_PUBLIC).GetValue(frmTemplates.TemplateList), "Staff")

        ' The new name must be saved to the row and shown in all four views without reloading
        ' them.
        Assert.Equal({"Staff"}, Sql("SELECT Name FROM Templates WHERE GUID=?", Key))
        Assert.Equal("Staff", frmTemplates.TemplateList.Items(Key).Text)
        Assert.Equal("Staff", frmCreateUser.NUTemplate.Items.Cast(Of ComboBoxItem)().Single().ToString())
        Assert.Equal("Staff", frmCreateUser.CUTemplates.AdvTree.Nodes.Single().Text)
        Assert.Equal("Staff", frmAccountType.AdvTree1.Nodes.Single().Text)
    End Sub

    <Fact>
    Public Sub Delete_AfterYes_RemovesItsAccountTypesGroupsAndVariablesFromEveryTableAndView()
        Open(Function() frmTemplates)
        Dim Key As String = AddTemplate()
        ' An account type is added under the template, and each of the two owners gets a group and
        ' a variable row, so the delete can be checked for reaching rows owned by the account type
        ' too.
        frmAccountType.AdvTree1.SelectedNode = frmAccountType.AdvTree1.Nodes.Single()
        frmAccountType.AddAccountType.PerformClick()
        Dim TypeKey As String = Sql("SELECT GUID FROM AccountTypes WHERE ParentGuid=?", Key).Single()
        For Each Owner As String In {Key, TypeKey}
            Sql("INSERT INTO Groups VALUES (?,'G1','G1','Sales Team')", Owner)
            Sql("INSERT INTO TemplateVariables VALUES (?,'Dept','Sales')", Owner)
        Next

        ' The confirmation box is answered Yes before the delete goes ahead.
        WithDialog("Delete Template", Sub(Box) Box.DialogResult = DialogResult.Yes, Sub() frmTemplates.Delete.PerformClick())

        ' Each string names a table and its owner column, so one IN (?,?) query per table checks
        ' both keys; Groups is keyed by Template_GUID, the others by GUID.
        For Each Table As String In {"Templates WHERE GUID", "AccountTypes WHERE GUID", "Groups WHERE Template_GUID", "TemplateVariables WHERE GUID"}
            Assert.Empty(Sql("SELECT * FROM " & Table & " IN (?,?)", Key, TypeKey))
        Next
        Assert.Equal(0, frmTemplates.TemplateList.Items.Count)
        Assert.Equal(0, frmCreateUser.NUTemplate.Items.Count)
        Assert.Equal(0, frmCreateUser.CUTemplates.AdvTree.Nodes.Count)
        Assert.Equal(0, frmAccountType.AdvTree1.Nodes.Count)
        Assert.Equal("Template Deleted", frmMain.Instance.lbStatus.Text)
    End Sub

    <Fact>
    Public Sub Properties_OpenTheTemplate_AChangedValueIsSavedToItsColumn()
        Dim Main As frmMain = Open(Function() frmTemplates)
        Dim Key As String = AddTemplate()
        Dim Grid As AdvPropertyGrid = frmTemplateProperty_Grid.TemplatePropertyGrid1

        ' Properties loads the selected template into the shared property grid, whose Tag holds
        ' its key and whose dock container's title names it.
        frmTemplates.PropertiesToolStripMenuItem.PerformClick()
        Assert.Equal(Key, Grid.Tag)
        Assert.Equal("Template Properties - New Template", Main.DockContainerTemplateProp.Text)
        ' The row shown as "Home Path" is saved to the HomePath column at once, with no separate
        ' save step.
        Edit(Grid, "Home Path", "E:\Users\%Username%")

        Assert.Equal({"E:\Users\%Username%"}, Sql("SELECT HomePath FROM Templates WHERE GUID=?", Key))
    End Sub

    <Fact>
    Public Sub Variables_AddedWithItsValue_ThenDeleted()
        Open(Function() frmTemplates)
        Dim Key As String = AddTemplate()
        Dim Grid As AdvPropertyGrid = frmTemplateProperty_Grid.TemplatePropertyGrid1
        frmTemplates.PropertiesToolStripMenuItem.PerformClick()

        ' The Add tool asks for the variable's name in a box with one TextBox; accepting it adds a
        ' grid row of that name, which is then given its value.
        WithDialog("Add Variable", Sub(Box)
                                       Box.Controls.OfType(Of TextBox)().Single().Text = "Dept"
                                       Box.AcceptButton.PerformClick()
                                   End Sub, Sub() ClickItem(Tool(Grid, "Add")))
        Edit(Grid, "Dept", "Sales")
        Assert.Equal({"Sales"}, Sql("SELECT Template_Variables_Value FROM TemplateVariables WHERE GUID=? AND Template_Variables_Attribute='Dept'", Key))

        ' Row selects the variable so the Delete tool acts on it; both the table row and the
        ' property bag entry must then be gone.
        Row(Grid, "Dept")
        ClickItem(Tool(Grid, "Delete"))
        Assert.Empty(Sql("SELECT * FROM TemplateVariables WHERE GUID=?", Key))
        ' The bag is scanned by index and no item may still be named Dept.
        Assert.Equal(0, Enumerable.Range(0, PGTemplateProperties.ItemCount).Count(Function(i) PGTemplateProperties(i).Name = "Dept"))
    End Sub

    <Fact>
    Public Sub AccountType_AddedRenamedOpenedAndDeleted()
        Dim Main As frmMain = Open(Function() frmAccountType)
        Dim Key As String = AddTemplate()
        Dim Tree As DevComponents.AdvTree.AdvTree = frmAccountType.AdvTree1
        ' Account types are added under whichever template node is selected.
        Tree.SelectedNode = Tree.Nodes.Single()

        frmAccountType.AddAccountType.PerformClick()
        Dim TypeKey As String = Sql("SELECT GUID FROM AccountTypes WHERE ParentGuid=? AND Name='New Type'", Key).Single()
        Assert.Equal(TypeKey, Tree.Nodes.Single().Nodes.Single().Tag)
        Assert.Equal(TypeKey, frmCreateUser.CUTemplates.AdvTree.Nodes.Single().Nodes.Single().Tag)

        Tree.SelectedNode = Tree.Nodes.Single().Nodes.Single()
        ' Renaming edits through the AdvTree's inner TreeView, whose label box TypeLabel fills.
        frmAccountType.Rename.PerformClick()
        TypeLabel(Tree.Controls.OfType(Of TreeView)().Single(), "Teachers")
        Assert.Equal({"Teachers"}, Sql("SELECT Name FROM AccountTypes WHERE GUID=?", TypeKey))
        Assert.Equal("Teachers", Tree.Nodes.Single().Nodes.Single().Text)
        Assert.Equal("Teachers", frmCreateUser.CUTemplates.AdvTree.Nodes.Single().Nodes.Single().Text)

        ' Properties on an account type reuses the template property grid, with the type's GUID as
        ' Tag and a title naming the account type.
        frmAccountType.Properties.PerformClick()
        Assert.Equal(TypeKey, frmTemplateProperty_Grid.TemplatePropertyGrid1.Tag)
        Assert.Equal("AccountType Properties - Teachers", Main.DockContainerTemplateProp.Text)
        ' The row shown as "Logon Script" is saved to the LoginScript column of AccountTypes.
        Edit(frmTemplateProperty_Grid.TemplatePropertyGrid1, "Logon Script", "staff.bat")
        Assert.Equal({"staff.bat"}, Sql("SELECT LoginScript FROM AccountTypes WHERE GUID=?", TypeKey))

        ' No dialog is handled here, so deleting an account type is expected to act at once.
        frmAccountType.Delete.PerformClick()
        Assert.Empty(Sql("SELECT * FROM AccountTypes WHERE GUID=?", TypeKey))
        Assert.Empty(Tree.Nodes.Single().Nodes)
        Assert.Empty(frmCreateUser.CUTemplates.AdvTree.Nodes.Single().Nodes)
    End Sub

    <Fact>
    Public Sub GroupButton_SavesThePickedGroups_AndShowsThemOnReopen()
        Open(Function() frmTemplates)
        Dim Key As String = AddTemplate()
        Dim Grid As AdvPropertyGrid = frmTemplateProperty_Grid.TemplatePropertyGrid1
        frmTemplates.PropertiesToolStripMenuItem.PerformClick()

        ' In the group picker, a group chosen in the second grid is added with btnAdd, and OK
        ' saves the picked list.
        WithDialog("Add Groups", Sub(Box)
                                     Dim Groups As frmAddGroups = CType(Box, frmAddGroups)
                                     Groups.DataGridView2.ClearSelection()
                                     Groups.DataGridView2.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "Sales Team").Selected = True
                                     Groups.btnAdd.PerformClick()
                                     Groups.OK_Button.PerformClick()
                                 End Sub, Sub() Press(Grid, "Group"))
        Assert.Equal({"Sales Team"}, Sql("SELECT Name FROM Groups WHERE Template_GUID=?", Key))

        Dim Shown As New List(Of String)
        ' Reopening the picker must list the saved group in its first grid; Cancel closes it
        ' without saving.
        WithDialog("Add Groups", Sub(Box)
                                     Dim Groups As frmAddGroups = CType(Box, frmAddGroups)
                                     Shown.AddRange(Groups.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
                                     Groups.Cancel_Button.PerformClick()
                                 End Sub, Sub() Press(Grid, "Group"))
        Assert.Equal({"Sales Team"}, Shown)
    End Sub

    <Fact>
    Public Sub GroupButton_ASaveTheDatabaseRefuses_KeepsTheSavedGroups_AndSaysSo()
        Open(Function() frmTemplates)
        Dim Key As String = AddTemplate()
        ' One group is saved under a fixed GUID before the database starts refusing inserts.
        Sql("INSERT INTO Groups VALUES (?,'DEA3796CF869314EB1F3B9238224B122','DEA3796CF869314EB1F3B9238224B122','Sales Team')", Key)
        ' The database refuses every new group row, as a Jet file locked by another user does.
        Sql("CREATE TRIGGER Locked BEFORE INSERT ON Groups BEGIN SELECT RAISE(ABORT, 'Could not update; currently locked.'); END")
        frmTemplates.PropertiesToolStripMenuItem.PerformClick()

        Dim Told As Boolean = False
        WithDialog("Add Groups", Sub(Box)
                                     Dim Groups As frmAddGroups = CType(Box, frmAddGroups)
                                     Groups.DataGridView2.ClearSelection()
                                     ' Engineers is picked and added, but its insert is refused,
                                     ' so OK must put up the "Error Writing to Group Table" box.
                                     Groups.DataGridView2.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "Engineers").Selected = True
                                     Groups.btnAdd.PerformClick()
                                     WithDialog("Error Writing to Group Table", Sub(Message)
                                                                                    Told = True
                                                                                    Message.DialogResult = DialogResult.OK
                                                                                End Sub, Sub() Groups.OK_Button.PerformClick())
                                     ' Cancel closes the picker after the failed save; the earlier
                                     ' Sales Team row must stay the only group.
                                     Groups.Cancel_Button.PerformClick()
                                 End Sub, Sub() Press(frmTemplateProperty_Grid.TemplatePropertyGrid1, "Group"))
        Assert.Equal({"Sales Team"}, Sql("SELECT Name FROM Groups WHERE Template_GUID=?", Key))
        Assert.True(Told)
    End Sub

    <Fact>
    Public Sub LogonHoursButton_SavesTheHoursAndSetsLogonTime()
        Open(Function() frmTemplates)
        Dim Key As String = AddTemplate()
        frmTemplates.PropertiesToolStripMenuItem.PerformClick()

        WithDialog("Logon Hours", Sub(Box)
                                      ' The first 24 check boxes in the form's Controls order are
                                      ' cleared, and the rest stay checked.
                                      For Each Hour As CheckBox In Box.Controls.OfType(Of CheckBox)().Take(24)
                                          Hour.Checked = False
                                      Next
                                      CType(Box, frmLogonHours).OK_Button.PerformClick()
                                  End Sub, Sub() Press(frmTemplateProperty_Grid.TemplatePropertyGrid1, "Logon Hours"))

        ' The saved string has one character per hour of the week, 168 in all: 24 zeros for the
        ' cleared boxes followed by 144 ones.
        Dim Hours As String = New String("0"c, 24) & New String("1"c, 144)
        Assert.Equal({Hours}, Sql("SELECT LogonHours FROM Templates WHERE GUID=?", Key))
        ' Logon_Time must equal what LogonHoursTimeZone derives from the same string.
        Assert.Equal(LogonHoursTimeZone(Hours), Global_Variables.Logon_Time)
        ' Each byte's clear bits are 8 minus its count of 1 bits; summed over all bytes this must
        ' be exactly 24, one per cleared hour, wherever those bits end up.
        Assert.Equal(24, Global_Variables.Logon_Time.Sum(Function(b) 8 - Convert.ToString(b, 2).Count(Function(c) c = "1"c)))
    End Sub

    <Fact>
    Public Sub Sites_ChoosingOneLoadsIt_AChangeIsSavedToTheServerRow()
        Open(Function() frmSites, Function() frmSiteProperty)
        ' Selecting the list item alone must load the site into the grid, as its Tag shows.
        frmSites.ServerList.Items("5D1E7A40S").Selected = True
        Dim Grid As AdvPropertyGrid = frmSiteProperty.AdvPropertyGrid1
        Assert.Equal("5D1E7A40S", Grid.Tag)

        ' HomeServer is saved to the NTSRV column.
        Edit(Grid, "HomeServer", "FS02")
        ' The version is chosen by name but stored as a number in EX_VERSION, cast to text below
        ' because Sql reads only strings.
        Edit(Grid, "ExchangeVersion", "Exchange 2013")

        Assert.Equal({"FS02"}, Sql("SELECT NTSRV FROM Server WHERE GUID='5D1E7A40S'"))
        Assert.Equal({"2"}, Sql("SELECT CAST(EX_VERSION AS TEXT) FROM Server WHERE GUID='5D1E7A40S'"))
        Assert.Equal("Changes Saved...", frmMain.Instance.lbStatus.Text)
    End Sub

    <Fact>
    Public Sub W2KAttribute_AddedChangedAndDeleted()
        Open(Function() frmW2K)
        Dim Grid As AdvPropertyGrid = frmW2K.AdvPropertyGrid1

        ' The add form takes the attribute's name, type and value, and OK writes one W2K row.
        WithDialog("Add AD Attribute", Sub(Box)
                                           Dim Add As frmAddADProperties = CType(Box, frmAddADProperties)
                                           Add.cboAttribute.Text = "department"
                                           Add.cboType.SelectedItem = "String"
                                           Add.txtValue.Text = "Sales"
                                           Add.OK_Button.PerformClick()
                                       End Sub, Sub() ClickItem(Tool(Grid, "Add")))
        ' The three columns are joined with "|", so one string checks the whole row and that it is
        ' the only row.
        Assert.Equal({"String|department|Sales"}, Sql("SELECT TYPE || '|' || Attribute || '|' || Value FROM W2K"))

        Edit(Grid, "department", "Marketing")
        Assert.Equal({"String|department|Marketing"}, Sql("SELECT TYPE || '|' || Attribute || '|' || Value FROM W2K"))

        ' Jet's Text columns hold 255 characters; the test's copy of UAM.mdb gets the same limit.
        Sql("CREATE TRIGGER Size BEFORE INSERT ON W2K WHEN length(NEW.Value) > 255 BEGIN SELECT RAISE(ABORT, 'The field is too small to accept the amount of data you attempted to add.'); END")
        ' A 300-character value goes over the limit; the error box is answered OK, and the stored
        ' value must stay Marketing.
        WithDialog("Updating Active Directory Properties", Sub(Box) Box.DialogResult = DialogResult.OK, Sub() Edit(Grid, "department", New String("x"c, 300)))
        Assert.Equal({"String|department|Marketing"}, Sql("SELECT TYPE || '|' || Attribute || '|' || Value FROM W2K"))

        ' Row selects the attribute so that the Delete tool removes it.
        Row(Grid, "department")
        ClickItem(Tool(Grid, "Delete"))
        Assert.Empty(Sql("SELECT * FROM W2K"))
    End Sub

End Class
