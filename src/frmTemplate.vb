' Manages user-account templates stored in the Templates table of the UAM.mdb Access database, and
' keeps that table, its Groups and TemplateVariables rows, and four views in step: the ListView
' here, the NUTemplate combobox and CUTemplates tree on frmCreateUser, and AdvTree1 on
' frmAccountType. Each template is keyed by a random hex string that serves as the ListView item
' key, the combobox item Value and the tree node Tag, so add, rename and delete find a template's
' entries in every view by that one string. Each change writes the database first with positional
' OleDb parameters on a fresh connection, then updates the views. Copy stores the selected key in
' the shared COPY_TEMPLATE_GUID, which form load clears and Paste consumes. Add, paste and delete
' check the shared Licensed flag and only post to the main form's status label when it is false.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports DevComponents.DotNetBar
Imports UAM.Global_Variables

Public Class frmTemplate

   ''' <summary>
   ''' Any view other than LargeIcon, including List or SmallIcon, goes to LargeIcon; only LargeIcon
   ''' goes to Details.
   ''' </summary>
   Private Sub btnToggleView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToggleView.Click
      If TemplateList.View = View.LargeIcon Then
         TemplateList.View = View.Details
      Else
         TemplateList.View = View.LargeIcon
      End If
   End Sub

   Private Sub btnReportView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportView.Click
      TemplateList.View = View.Details
   End Sub

   Private Sub btnIconView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIconView.Click
      TemplateList.View = View.LargeIcon
   End Sub

   Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      Delete_Template()
   End Sub

   ' Adds new template to listview and combobox on create user form
   Private Sub AddToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripMenuItem.Click
      ' Randomize seeds Rnd from the system timer, so each run yields a different sequence of
      ' keys.
      Randomize()
      Dim cmd As OleDb.OleDbCommand
      Dim conn As OleDb.OleDbConnection
      Dim nstr As String
      ' Rnd() is in [0,1), so the integer ranges from 1 to 1,000,000,000 and is shown as uppercase
      ' hex; e.g. Rnd()=0.5 gives 500000001 = "1DCD6501", then "1DCD6501A" after the suffix below.
      ' Keys for added templates end in "A", and keys for pasted copies end in "C".
      Dim GUID As String = Hex(Int((1000000000 * Rnd()) + 1))
      GUID = GUID & "A"
      If Licensed = True Then
         ' Jet 4.0 provider opening UAM.mdb in the DBPATH folder.
         nstr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBPATH & "UAM.mdb" & ";Persist Security Info=" & "False"
         ' Values bind by position, so the 14 slots must follow the column order of Templates: the
         ' key, the name, and then 12 empty settings, the same slots that Paste fills from
         ' COLDATA(1) to COLDATA(12).
         Dim sSql As String = "INSERT INTO Templates VALUES (?,'New Template','','','','','','','','','','','','');"
         conn = New OleDb.OleDbConnection(nstr)
         Try
            conn.Open()
            cmd = New OleDb.OleDbCommand(sSql, conn)
            ' OleDb ignores parameter names and binds "?" markers in the order they are added, so
            ' this single value becomes the key.
            cmd.Parameters.AddWithValue("?", GUID)
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            conn.Close()
            ' Add template to listview
            TemplateList.Items.Add(GUID, "New Template", "COG")
            TemplateList.Focus()
            TemplateList.Items.Item(GUID).Selected = True
            TemplateList.Items.Item(GUID).EnsureVisible()
            ' Add template to combobox on Create User form
            frmCreateUser.NUTemplate.Items.Add(New ComboBoxItem("New Template", GUID))
            ' Add node to account , templates listview
            Dim nuNode As New DevComponents.AdvTree.Node
            nuNode.Text = "New Template"
            ' Rename and delete find tree nodes by comparing Tag with the key.
            nuNode.Tag = GUID
            nuNode.Image = frmAccountType.ImageList1.Images("COG")
            frmAccountType.AdvTree1.Nodes.Add(nuNode)
            nuNode.ExpandVisibility = DevComponents.AdvTree.eNodeExpandVisibility.Auto
         Catch ex As System.Exception
            ' An exception at any step above skips the rest of this block, so after a failed
            ' insert neither the list, the combobox nor the account-type tree gets the new
            ' template.
            MessageBoxEx.Show(ex.Message & " - " & ex.Source)
         End Try

         ' Add template to Templates Listview on Create User form
         Try
            ' This block sits outside the first Try, so it runs even when the insert failed, and
            ' it discards any exception.
            Dim NUNode As New DevComponents.AdvTree.Node
            NUNode.Text = "New Template"
            NUNode.Tag = GUID
            NUNode.Image = frmCreateNewUser.ImageList1.Images("TEMPLATE")
            frmCreateUser.CUTemplates.AdvTree.Nodes.Add(NUNode)
            NUNode.Selectable = False
            NUNode.ExpandVisibility = DevComponents.AdvTree.eNodeExpandVisibility.Auto
         Catch
         End Try
      Else
         frmMain.Instance.lbStatus.Text = "No License - Templates can not be Added"
      End If
   End Sub

   Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
      ' Storing the GUID for Paste function
      COPY_TEMPLATE_GUID = Trim(TemplateList.SelectedItems.Item(0).Name)
      ' Enable paste
      PasteToolStripMenuItem.Enabled = True
   End Sub

   Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
      Paste(COPY_TEMPLATE_GUID)
      ' Disabling after one paste means each Copy allows a single Paste.
      PasteToolStripMenuItem.Enabled = False
   End Sub

   ''' <summary>
   ''' Duplicates a template: reads the source Templates row into COLDATA, makes a new key ending in
   ''' "C", inserts the row as "Copy of &lt;name&gt;", adds the list item, copies the Groups and
   ''' TemplateVariables rows under the new key, and then adds the copy to the other three views. A
   ''' failed read or insert returns before any group or variable is copied.
   ''' </summary>
   Private Sub Paste(ByVal COPYGUID As String)
      Dim cmd As OleDb.OleDbCommand
      Dim conn As OleDb.OleDbConnection
      Dim nstr As String
      Dim GUID As String = ""
      Dim NEWNAME As String = ""
      Dim sSql As String
      Dim i As Short
      ' COLDATA(1) to COLDATA(12) hold the twelve settings columns in insert order, and index 0 is
      ' never set; the array is reused below as scratch for group and variable rows.
      Dim COLDATA(13) As String
      Dim CB(2) As Boolean
      Dim NUM(2) As Short
      If Licensed = False Then
         frmMain.Instance.lbStatus.Text = "No License - Template cannot be copied."
         Exit Sub
      End If

      ' Unlike the other methods, this connection string starts with the shared strProvider and
      ' passes user admin with an empty password.
      nstr = strProvider & DBPATH & "UAM.mdb" & ";User Id=" & "admin" & ";Password=" & "" & ";"
      sSql = "SELECT * FROM Templates Where GUID=?"

      Using Connection As New OleDb.OleDbConnection(nstr)
         Dim command = New OleDbCommand(sSql, Connection)
         ' If(COPYGUID, "") turns a cleared key (Nothing) into an empty string, which matches no
         ' row.
         command.Parameters.AddWithValue("?", If(COPYGUID, ""))
         Dim dr As OleDbDataReader
         Try
            Connection.Open()
            dr = command.ExecuteReader
            ' If several rows match, the last one read wins; if none match, COLDATA stays Nothing
            ' and the insert stores empty strings.
            While dr.Read()
               If dr.IsDBNull(dr.GetOrdinal("Profilepath")) Then COLDATA(1) = Nothing Else COLDATA(1) = dr.GetString(dr.GetOrdinal("Profilepath"))
               If dr.IsDBNull(dr.GetOrdinal("HomePath")) Then COLDATA(2) = Nothing Else COLDATA(2) = dr.GetString(dr.GetOrdinal("HomePath"))
               If dr.IsDBNull(dr.GetOrdinal("ADUC_Profile")) Then COLDATA(3) = Nothing Else COLDATA(3) = dr.GetString(dr.GetOrdinal("ADUC_Profile"))
               If dr.IsDBNull(dr.GetOrdinal("ADUC_HOME")) Then COLDATA(4) = Nothing Else COLDATA(4) = dr.GetString(dr.GetOrdinal("ADUC_HOME"))
               If dr.IsDBNull(dr.GetOrdinal("Shareprofile")) Then COLDATA(5) = Nothing Else COLDATA(5) = dr.GetString(dr.GetOrdinal("Shareprofile"))
               If dr.IsDBNull(dr.GetOrdinal("ShareHome")) Then COLDATA(6) = Nothing Else COLDATA(6) = dr.GetString(dr.GetOrdinal("ShareHome"))
               If dr.IsDBNull(dr.GetOrdinal("HomeSharePoint")) Then COLDATA(7) = Nothing Else COLDATA(7) = dr.GetString(dr.GetOrdinal("HomeSharePoint"))
               If dr.IsDBNull(dr.GetOrdinal("ProfileSharePoint")) Then COLDATA(8) = Nothing Else COLDATA(8) = dr.GetString(dr.GetOrdinal("ProfileSharePoint"))
               If dr.IsDBNull(dr.GetOrdinal("LoginScript")) Then COLDATA(9) = Nothing Else COLDATA(9) = dr.GetString(dr.GetOrdinal("LoginScript"))
               If dr.IsDBNull(dr.GetOrdinal("HomeDirDrive")) Then COLDATA(10) = Nothing Else COLDATA(10) = dr.GetString(dr.GetOrdinal("HomeDirDrive"))
               If dr.IsDBNull(dr.GetOrdinal("LogonHours")) Then COLDATA(11) = Nothing Else COLDATA(11) = dr.GetString(dr.GetOrdinal("LogonHours"))
               If dr.IsDBNull(dr.GetOrdinal("ProfilePathV2")) Then COLDATA(12) = Nothing Else COLDATA(12) = dr.GetString(dr.GetOrdinal("ProfilePathV2"))
            End While

            dr.Close()
         Catch myException As Exception
            ' Nothing is copied from a row that could not be read.
            MessageBoxEx.Show(myException.Message & " - " & myException.Source)
            Exit Sub
         End Try
      End Using

      ' Get the name for the copy
      Try
         Randomize()
         ' Same key scheme as Add but with the suffix "C"; e.g. 500000001 gives "1DCD6501C".
         GUID = Hex(Int((1000000000 * Rnd()) + 1))
         GUID = GUID + "C"

         ' Finds the source item by key to build the name; e.g. a source shown as "New Template"
         ' gives "Copy of New Template". The source row's own Name column is never read.
         For i = 0 To frmTemplates.TemplateList.Items.Count
            If TemplateList.Items(i).Name = COPYGUID Then
               NEWNAME = "Copy of " & TemplateList.Items.Item(i).Text
               Exit For
            End If
         Next i

         ' The insert below opens this connection, so it uses the same connection string as the
         ' read.
         conn = New OleDb.OleDbConnection(nstr)
      Catch myException As Exception
         MessageBoxEx.Show(myException.Message, "Error getting template name")
      End Try

      ' Insert New Record into database
      Try
         ' The 14 positional values follow the same order as in Add: the key, the name, then
         ' COLDATA(1) to COLDATA(12).
         sSql = "INSERT INTO Templates VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?);"

         conn.Open()
         cmd = New OleDb.OleDbCommand(sSql, conn)
         ' COLDATA(7), (8) and (10) get a trailing space, and Nothing & " " is " ", so those three
         ' columns receive " " when null in the source while the other nulls become "" through If
         ' below.
         For Each Value As String In New String() {GUID, NEWNAME, COLDATA(1), COLDATA(2), COLDATA(3), COLDATA(4), COLDATA(5), COLDATA(6), COLDATA(7) & " ", COLDATA(8) & " ", COLDATA(9), COLDATA(10) & " ", COLDATA(11), COLDATA(12)}
            cmd.Parameters.AddWithValue("?", If(Value, ""))
         Next
         cmd.ExecuteNonQuery()
         cmd.Dispose()
         conn.Close()
         ' The list item appears only after the insert succeeded.
         TemplateList.Items.Add(GUID, NEWNAME, "COG")
      Catch myException As Exception
         MessageBoxEx.Show(myException.Message & " - " & myException.Source)
         ' Without the template row, no groups, variables or nodes are added for it.
         Exit Sub
      End Try

      ' Add Records to groups table
      sSql = "SELECT * FROM Groups Where Template_GUID = ?"

      Using Connection As New OleDb.OleDbConnection(nstr)
         Dim command = New OleDbCommand(sSql, Connection)
         command.Parameters.AddWithValue("?", If(COPYGUID, ""))
         Dim dr As OleDbDataReader
         Try
            Connection.Open()
            dr = command.ExecuteReader
            While dr.Read()
               ' COLDATA is reused here; entries 4 to 12 still hold template values but are not
               ' part of the group insert.
               If dr.IsDBNull(dr.GetOrdinal("GUID")) Then COLDATA(1) = Nothing Else COLDATA(1) = dr.GetString(dr.GetOrdinal("GUID"))
               If dr.IsDBNull(dr.GetOrdinal("Primary_Group_Guid")) Then COLDATA(2) = Nothing Else COLDATA(2) = dr.GetString(dr.GetOrdinal("Primary_Group_Guid"))
               If dr.IsDBNull(dr.GetOrdinal("Name")) Then COLDATA(3) = Nothing Else COLDATA(3) = dr.GetString(dr.GetOrdinal("Name"))

               sSql = "INSERT INTO Groups VALUES(?,?,?,?);"
               ' Each group row is written with the new template key first, then the source row's
               ' GUID, Primary_Group_Guid and Name, all bound by position. SQLQuery opens its own
               ' connection per row while this reader is still open, and it reports its own
               ' errors, so the loop carries on.
               SQLQuery(sSql, GUID, COLDATA(1), COLDATA(2), COLDATA(3))
            End While
            dr.Close()
         Catch myException As Exception
            ' Read errors go only to the console, so a failed group copy leaves the new template
            ' in place and moves on to the variables.
            Console.WriteLine(myException.Message)
         End Try
      End Using

      ' Add Records to TemplateVariables table

      sSql = "SELECT * FROM TemplateVariables Where GUID=?"
      Using Connection As New OleDb.OleDbConnection(nstr)
         Dim command = New OleDbCommand(sSql, Connection)
         command.Parameters.AddWithValue("?", If(COPYGUID, ""))
         Dim dr As OleDbDataReader
         Try
            Connection.Open()
            dr = command.ExecuteReader
            While dr.Read()
               If dr.IsDBNull(dr.GetOrdinal("Template_Variables_Attribute")) Then COLDATA(1) = Nothing Else COLDATA(1) = dr.GetString(dr.GetOrdinal("Template_Variables_Attribute"))
               If dr.IsDBNull(dr.GetOrdinal("Template_Variables_Value")) Then COLDATA(2) = Nothing Else COLDATA(2) = dr.GetString(dr.GetOrdinal("Template_Variables_Value"))

               sSql = "INSERT INTO TemplateVariables VALUES(?,?,?);"

               ' Each variable row is copied as new key, attribute and value; null values are
               ' bound as "" inside SQLQuery.
               SQLQuery(sSql, GUID, COLDATA(1), COLDATA(2))
            End While
            dr.Close()
         Catch myException As Exception
            Console.WriteLine(myException.Message)
         End Try
      End Using

      ' Add Item to Account form templates listview in frmAccountType.vb
      Try
         Dim AATNode As New DevComponents.AdvTree.Node
         AATNode.Text = NEWNAME
         AATNode.Tag = GUID
         AATNode.Image = frmAccountType.ImageList1.Images("COG")
         frmAccountType.AdvTree1.Nodes.Add(AATNode)
         AATNode.ExpandVisibility = DevComponents.AdvTree.eNodeExpandVisibility.Auto
         ' The tree is sorted after the add, so the copy takes its sorted place rather than
         ' sitting at the end.
         frmAccountType.AdvTree1.Nodes.Sort()
      Catch ex As System.Exception
         MessageBoxEx.Show(ex.Message & " - " & ex.Source)
      End Try

      ' Add template to Templates Listview on Create User form
      Try
         Dim NUNode As New DevComponents.AdvTree.Node
         NUNode.Text = NEWNAME
         NUNode.Tag = GUID
         NUNode.Image = frmCreateNewUser.ImageList1.Images("TEMPLATE")
         ' The node is added to frmCreateUser's tree while its image comes from frmCreateNewUser's
         ' ImageList1; errors in this block are discarded.
         frmCreateUser.CUTemplates.AdvTree.Nodes.Add(NUNode)
         NUNode.Selectable = False
         NUNode.ExpandVisibility = DevComponents.AdvTree.eNodeExpandVisibility.Auto
         frmCreateUser.CUTemplates.AdvTree.Nodes.Sort()
      Catch
      End Try
      ' Add template to combobox on CreateUser.vb template form
      Try
         ' The combobox entry is added last, and any failure here is ignored.
         frmCreateUser.NUTemplate.Items.Add(New ComboBoxItem(NEWNAME, GUID))
      Catch ex As Exception

      End Try
   End Sub

   Private Sub RenameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameToolStripMenuItem.Click
      ' Starts renaming
      TemplateList.SelectedItems.Item(0).BeginEdit()
   End Sub

   ' Show template form
   Private Sub PropertiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropertiesToolStripMenuItem.Click
      Try
         ' Makes the template properties dock container visible, then selects and focuses it so
         ' its tab is in front.
         BarUtilities.SetDockContainerVisible(frmMain.Instance.DockContainerTemplateProp, True)


         frmMain.Instance.DockContainerTemplateProp.Visible = True
         frmMain.Instance.DockContainerTemplateProp.Selected = True
         frmMain.Instance.DockContainerTemplateProp.Focus()
         ' Retitles the first bar whose selected tab text contains either title with the chosen
         ' template's name, and clears AutoHide so the panel stays open; Or evaluates both
         ' Contains calls.
         For Each HDBar As Bar In frmMain.Instance.DotNetBarManager1.Bars
            If HDBar.SelectedDockContainerItem.Text.Contains("Template Properties") Or HDBar.SelectedDockContainerItem.Text.Contains("AccountType Properties") Then
               HDBar.SelectedDockContainerItem.Text = "Template Properties - " & TemplateList.SelectedItems.Item(0).Text
               HDBar.AutoHide = False
               Exit For
            End If
         Next

         Dim LVI As ListViewItem = TemplateList.SelectedItems(0)
         Dim GUID As String = LVI.Name
         ' The selected item's key is passed to LoadTemplate; the item's Name is then set again
         ' from the local variable.
         LoadTemplate(GUID, True)
         LVI.Name = GUID
      Catch myException As Exception
         ' Errors are shown only in debugging logging mode and are otherwise silent.
         If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(myException.Message, "Error Loading Template properties")
      End Try
   End Sub

   ' Edit Template Name in listview and database
   Private Sub TemplateList_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles TemplateList.AfterLabelEdit
      Dim cmd As OleDb.OleDbCommand
      Dim conn As OleDb.OleDbConnection
      Dim nstr As String
      Dim GUID As String = ""
      Dim i As Short
      Dim sSql As String
      Try
         ' The ListView gives a Nothing label when the edit ends without a change, so the old text
         ' stays and nothing is written.
         If IsNothing(e.Label()) Then
            e.CancelEdit = True
            Exit Sub
         End If

         ' Blank or whitespace-only names are rejected, but the saved name is not trimmed; e.g. "
         ' " is refused while " A " is stored as " A ".
         If String.IsNullOrEmpty(e.Label.Trim) Then
            e.CancelEdit = True
            Exit Sub
         End If
         ' During the edit the selected item is the one being renamed, so its Name gives the key.
         GUID = Trim(TemplateList.SelectedItems.Item(0).Name)
         nstr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBPATH & "UAM.mdb" & ";Persist Security Info=" & "False"

         sSql = "UPDATE Templates SET Name = ? WHERE GUID = ?;"

         conn = New OleDb.OleDbConnection(nstr)
         conn.Open()
         cmd = New OleDb.OleDbCommand(sSql, conn)
         ' The new name is added first and the key second, matching the SET ? ... WHERE ? order.
         cmd.Parameters.AddWithValue("?", e.Label())
         cmd.Parameters.AddWithValue("?", GUID)
         cmd.ExecuteNonQuery()
         cmd.Dispose()
         conn.Close()
      Catch ex As System.Exception
         ' The views keep the old name.
         e.CancelEdit = True
         MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error Editing Template Name")
         Exit Sub
      End Try
      ' Renames Template Name in the Create User UI template listview and combobox
      Try
         ' Views are touched only after the database update succeeded, because the Catch above
         ' returns.
         If Not frmCreateUser Is Nothing Then
            For i = 0 To frmCreateUser.NUTemplate.Items.Count - 1
               ' DirectCast requires every combobox entry to be a ComboBoxItem; the matching entry
               ' is removed and re-added at the end, so its position in the list changes.
               If DirectCast(frmCreateUser.NUTemplate.Items(i), ComboBoxItem).Value = GUID Then
                  frmCreateUser.NUTemplate.Items.RemoveAt(i)
                  frmCreateUser.NUTemplate.Items.Add(New ComboBoxItem(e.Label(), GUID))
               End If
            Next i
            For i = 0 To frmCreateUser.CUTemplates.AdvTree.Nodes.Count - 1
               ' Tree nodes keep their place and only their text changes.
               If frmCreateUser.CUTemplates.AdvTree.Nodes.Item(i).Tag = GUID Then frmCreateUser.CUTemplates.AdvTree.Nodes.Item(i).Text = e.Label
            Next i

            ' The account-type tree is renamed the same way, by matching Tag with the key.
            For i = 0 To frmAccountType.AdvTree1.Nodes.Count - 1
               If frmAccountType.AdvTree1.Nodes.Item(i).Tag = GUID Then frmAccountType.AdvTree1.Nodes.Item(i).Text = e.Label
            Next i
         End If
      Catch ex As System.Exception
         ' Failures here leave the database renamed; they are shown only in debugging mode.
         If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error Updating Create User form Templates", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End Try


   End Sub

   ' loads template on double click
   Private Sub TemplateList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TemplateList.DoubleClick
      Try
         BarUtilities.SetDockContainerVisible(frmMain.Instance.DockContainerTemplateProp, True)
         frmMain.Instance.DockContainerTemplateProp.Visible = True
         frmMain.Instance.DockContainerTemplateProp.Selected = True
         frmMain.Instance.DockContainerTemplateProp.Focus()
         For Each HDBar As Bar In frmMain.Instance.DotNetBarManager1.Bars
            If HDBar.SelectedDockContainerItem.Text.Contains("Template Properties") Or HDBar.SelectedDockContainerItem.Text.Contains("AccountType Properties") Then
               HDBar.SelectedDockContainerItem.Text = "Template Properties - " & TemplateList.SelectedItems(0).Text
               HDBar.AutoHide = False
               Exit For
            End If
         Next

         Dim LVI As ListViewItem = TemplateList.SelectedItems(0)
         Dim GUID As String = LVI.Name
         LoadTemplate(GUID, True)
         LVI.Name = GUID
      Catch myException As Exception
         If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(myException.Message, "Error Loading Template properties")
      End Try
   End Sub

   ' Resets Copy/Paste Template GUID
   Private Sub frmTemplate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      ' Clearing on load stops Paste from reusing a key copied before the form was shown.
      COPY_TEMPLATE_GUID = Nothing
   End Sub

   ' Displays popup menu
   Private Sub TemplateList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TemplateList.MouseUp
      Try
         Dim P As New Point(e.X, e.Y)
         ' The menu opens only for a right-click over an item; P is in the list's client
         ' coordinates, as the menu's Show call expects.
         If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim LVI As ListViewItem = Me.TemplateList.GetItemAt(e.X, e.Y)
            If Not LVI Is Nothing Then
               ContextMenuStrip1.Show(TemplateList, P)
            End If
         End If
      Catch ex As Exception
      End Try
   End Sub

   ' Deletes Selected Template from database and listview
   Private Sub Delete_Template()
      Dim cmd As OleDb.OleDbCommand
      Dim conn As OleDb.OleDbConnection
      Dim nstr As String
      Dim GUID As String = ""
      Dim i As Short
      Dim Res As Boolean = True

      If Licensed = True Then
         ' Needs at least one selected item; only the first is deleted.
         If TemplateList.SelectedItems.Count = 0 Then Exit Sub
         If TemplateList.SelectedItems.Item(0) Is Nothing Then Exit Sub

         ' Answering No returns before any change; the dialog title names the template.
         If MessageBoxEx.Show("Sure to delete Template and all Account Types linkrd to this Template ?", "Delete Template - " & TemplateList.SelectedItems.Item(0).Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub

         ' Linked account types are deleted first; if that fails, the template stays. Then the
         ' Templates row, its Groups and its TemplateVariables. Each delete runs on its own
         ' connection inside its own Try, so a failing step is reported and the later steps still
         ' run.
         GUID = Trim(TemplateList.SelectedItems.Item(0).Name)
         ' Delete all account types
         Res = DeleteAccountTypes(GUID)
         ' When DeleteAccountTypes returns False, the method returns before the template row,
         ' groups and variables are removed.
         If Res = False Then Exit Sub
         ' Delete Template
         nstr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBPATH & "UAM.mdb" & ";Persist Security Info=" & "False"

         Dim sSql As String = "Delete from Templates Where GUID=?"

         conn = New OleDb.OleDbConnection(nstr)
         Try
            conn.Open()
            cmd = New OleDb.OleDbCommand(sSql, conn)
            cmd.Parameters.AddWithValue("?", GUID)
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            conn.Close()
         Catch myException As Exception
            MessageBoxEx.Show(myException.Message & " - " & myException.Source)
         End Try

         ' Delete all groups for template
         sSql = "Delete from Groups Where Template_GUID=?"
         conn = New OleDb.OleDbConnection(nstr)
         Try
            conn.Open()
            cmd = New OleDb.OleDbCommand(sSql, conn)
            cmd.Parameters.AddWithValue("?", GUID)
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            conn.Close()
         Catch myException As Exception
            MessageBoxEx.Show(myException.Message & " - " & myException.Source)
         End Try

         ' Delete all Template Variables
         sSql = "Delete from TemplateVariables Where GUID=?"
         conn = New OleDb.OleDbConnection(nstr)
         Try
            conn.Open()
            cmd = New OleDb.OleDbCommand(sSql, conn)
            cmd.Parameters.AddWithValue("?", GUID)
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            conn.Close()
         Catch myException As Exception
            MessageBoxEx.Show(myException.Message & " - " & myException.Source)
         End Try


         ' Delete from listview and Create User combobox
         Try
            ' The views are updated even if some database deletes above failed.
            TemplateList.SelectedItems(0).Remove()
            If Not frmCreateUser Is Nothing Then
               For i = 0 To frmCreateUser.NUTemplate.Items.Count - 1
                  Dim CI As ComboBoxItem = frmCreateUser.NUTemplate.Items(i)
                  ' Each removal loop stops at the first entry whose key matches.
                  If CI.Value = GUID Then
                     frmCreateUser.NUTemplate.Items.RemoveAt(i)
                     Exit For
                  End If
               Next i
            End If
            ' Remove from create user templates listview
            For i = 0 To frmCreateUser.CUTemplates.AdvTree.Nodes.Count - 1
               ' Unlike the combobox loop, this tree loop and the account-type loop below run
               ' without the frmCreateUser Nothing check; errors in either land in the Catch
               ' below.
               If frmCreateUser.CUTemplates.AdvTree.Nodes.Item(i).Tag = GUID Then
                  frmCreateUser.CUTemplates.AdvTree.Nodes.Item(i).Remove()
                  Exit For
               End If
            Next i

            ' REMOVE FROM ACCOUNT TYPE FORM
            For i = 0 To frmAccountType.AdvTree1.Nodes.Count - 1
               If frmAccountType.AdvTree1.Nodes.Item(i).Tag = GUID Then
                  frmAccountType.AdvTree1.Nodes.Item(i).Remove()
                  Exit For
               End If
            Next i
            ' The status text is set only when every view removal above finished without an
            ' exception.
            frmMain.Instance.lbStatus.Text = "Template Deleted"
         Catch ex As System.Exception
            MessageBoxEx.Show(ex.Message, "Error deleting template")
         End Try
      Else
         frmMain.Instance.lbStatus.Text = "No License - Templates can not be deleted"
      End If
   End Sub

   ' Executes an action query with the given parameter values
   Private Sub SQLQuery(ByVal SQL As String, ByVal ParamArray Values() As String)
      Dim cmd As OleDb.OleDbCommand
      Dim conn As OleDb.OleDbConnection

      Dim nstr As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBPATH & "UAM.mdb" & ";Persist Security Info=" & "False"
      conn = New OleDb.OleDbConnection(nstr)
      Try
         conn.Open()
         cmd = New OleDb.OleDbCommand(SQL, conn)
         For Each Value As String In Values
            cmd.Parameters.AddWithValue("?", If(Value, ""))
         Next
         cmd.ExecuteNonQuery()
         cmd.Dispose()
         conn.Close()
      Catch myException As Exception
         MessageBoxEx.Show(myException.Message & " - " & myException.Source)
      End Try
   End Sub

   Private Sub Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Delete.Click
      Delete_Template()
   End Sub

   ''' <summary>
   ''' Works like AddToolStripMenuItem_Click, but it also sorts both trees after adding, and the
   ''' license check sits inside the same Try as the insert.
   ''' </summary>
   Private Sub ButtonItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem16.Click

      Randomize()
      Dim cmd As OleDb.OleDbCommand
      Dim conn As OleDb.OleDbConnection
      Dim nstr As String
      Dim GUID As String = Hex(Int((1000000000 * Rnd()) + 1))
      GUID = GUID & "A"
      Try
         If Licensed = True Then

            nstr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBPATH & "UAM.mdb" & ";Persist Security Info=" & "False"
            ' Builds the same 14-value insert as Add, with only the key bound as a parameter.
            Dim sSql As String = "INSERT INTO Templates VALUES (?,'" & "New Template" & "','','','','','','','','','','','','');"
            conn = New OleDb.OleDbConnection(nstr)
            conn.Open()
            cmd = New OleDb.OleDbCommand(sSql, conn)
            cmd.Parameters.AddWithValue("?", GUID)
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            conn.Close()

            ' Add template to listview
            TemplateList.Items.Add(GUID, "New Template", "COG")
            TemplateList.Focus()
            TemplateList.Items.Item(GUID).Selected = True
            TemplateList.Items.Item(GUID).EnsureVisible()

            ' Add template to combobox
            frmCreateUser.NUTemplate.Items.Add(New ComboBoxItem("New Template", GUID))
         Else
            frmMain.Instance.lbStatus.Text = "No License - Templates can not be added"
            ' Without a license, the method returns before any tree node is added.
            Exit Sub
         End If
      Catch myException As Exception
         MessageBoxEx.Show(myException.Message & " - " & myException.Source)
      End Try

      ' This block and the next run even if the insert failed, so tree nodes can be added for a
      ' key with no row.
      Try
         ' Add node to account , templates listview
         Dim nuNode As New DevComponents.AdvTree.Node
         nuNode.Text = "New Template"
         nuNode.Tag = GUID
         ' Images come from frmAccountType's ImageList1 under the "COG" key, the same key the list
         ' uses.
         nuNode.Image = frmAccountType.ImageList1.Images("COG")
         frmAccountType.AdvTree1.Nodes.Add(nuNode)
         nuNode.ExpandVisibility = DevComponents.AdvTree.eNodeExpandVisibility.Auto
         frmAccountType.AdvTree1.Nodes.Sort()
      Catch myException As Exception
         MessageBoxEx.Show(myException.Message & " - " & myException.Source)
      End Try

      Try

         ' Add template to Templates Listview on Create User form
         Dim NUNode As New DevComponents.AdvTree.Node
         NUNode.Text = "New Template"
         NUNode.Tag = GUID
         NUNode.Image = frmCreateNewUser.ImageList1.Images("TEMPLATE")
         frmCreateUser.CUTemplates.AdvTree.Nodes.Add(NUNode)
         ' The Create User tree node cannot be selected.
         NUNode.Selectable = False
         NUNode.ExpandVisibility = DevComponents.AdvTree.eNodeExpandVisibility.Auto
         frmCreateUser.CUTemplates.AdvTree.Nodes.Sort()
      Catch
      End Try
   End Sub

   Private Sub ButtonItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem17.Click
      ' One of the entry points to Delete_Template, alongside the Delete button.
      Delete_Template()
   End Sub
End Class
