' Keeps account types in step across three places: the AccountTypes table in the UAM.mdb Jet
' database, this form's AdvTree1, and the catalog tree on the create-user form. In AdvTree1, root
' nodes are parents and their children are account types; each node's Tag holds the GUID string
' used as the database key. Add, rename and delete each change the database first and then the
' matching catalog node, finding it by comparing Tags at the top level and then one level down.
' The right-click handler only offers Add on root nodes and the other actions on child nodes, and
' the add and delete code relies on that shape. Properties and double-click open the template
' properties dock panel and hand the node's Tag to LoadTemplates.LoadTemplate.
#Region "Imports"
Imports System.Data.OleDb
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
#End Region

Public Class frmAccountTypes

#Region "AddAccountType"
    ''' <summary>
    ''' Runs only when licensed. It inserts one row of 15 values: a new GUID, the name 'New Type',
    ''' 12 empty strings, and the selected node's Tag as the parent. OleDb placeholders are
    ''' positional, so the parameters must be added in the order GUID then Parent. The popup menu
    ''' only enables this item on a root node, so the new type always lands one level under a root.
    ''' </summary>
    Private Sub AddAccountType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAccountType.Click
        Try
            'Variables
            Dim typeGuid As Guid = Guid.NewGuid
            Dim connString As String
            Dim queryString As String
            Dim myConnection As OleDbConnection
            Dim myCommand As OleDbCommand
            Dim ParentGUID As String
            'This is for the node
            Dim rootNode As Node
            Dim newNode As Node
            Dim x As Integer
            Dim ModifyNode As Node

            If Global_Variables.Licensed Then
                'Variables
                connString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Global_Variables.DBPATH & "UAM.mdb;Persist Security Info=False"
                queryString = "INSERT INTO AccountTypes VALUES (?,'New Type','','','','','','','','','','','','',?);"

                'Com Object
                myConnection = New OleDbConnection(connString)
                Using myConnection
                    myConnection.Open()
                    myCommand = New OleDbCommand(queryString, myConnection)
                    myCommand.Parameters.AddWithValue("@GUID", typeGuid.ToString)
                    ' A root whose TagString is Nothing is stored with an empty parent instead.
                    myCommand.Parameters.AddWithValue("@Parent", If(AdvTree1.SelectedNode.TagString, ""))
                    myCommand.ExecuteNonQuery()
                    myCommand.Dispose()
                    myConnection.Close()
                End Using

                'Add to treeview
                newNode = New Node
                newNode.Text = "New Type"
                ' The Tag holds the same GUID string as the database row, and rename, delete and
                ' properties use it to find that row.
                newNode.Tag = typeGuid.ToString
                newNode.Image = ImageList1.Images("USER")
                AdvTree1.SelectedNode.Nodes.Add(newNode)
                newNode.EnsureVisible()
                newNode.ExpandVisibility = eNodeExpandVisibility.Visible
                ParentGUID = newNode.Parent.Tag

                'Add Node Catalog
                rootNode = New Node
                rootNode.Text = "New Type"
                rootNode.Tag = typeGuid.ToString
                rootNode.Image = ImageList1.Images("USER")
                '
                'Add to catalog
                '
                x = 0
                ' Only top-level catalog nodes are searched. The first one whose Tag equals the
                ' new node's parent Tag receives the copy. If none matches, the row and the
                ' AdvTree1 node still exist, but the catalog gets no entry.
                For x = 0 To Global_Variables.frmCreateUser.CUTemplates.AdvTree.Nodes.Count - 1
                    If Global_Variables.frmCreateUser.CUTemplates.AdvTree.Nodes(x).Tag = newNode.Parent.Tag Then
                        ModifyNode = Global_Variables.frmCreateUser.CUTemplates.AdvTree.Nodes(x)
                        ModifyNode.Nodes.Add(rootNode)
                        Exit For
                    End If
                Next
            Else
                ' Without a license nothing is written and only the status bar changes.
                frmMain.Instance.lbStatus.Text = "No License - Account Type can not be added"
            End If

        Catch ex As Exception
            ' An error after the insert, such as a failure while updating the trees, leaves the
            ' new database row in place.
            MessageBoxEx.Show(ex.Message & " - " & ex.Source)
        End Try

    End Sub
#End Region

#Region "AccountType CellEdit - change name"
    ''' <summary>
    ''' Validates the edited text, saves it as the Name of the row whose GUID is the node's Tag, and
    ''' then copies it to the catalog. Setting e.Cancel makes the tree keep the old text. For
    ''' example, "   " trims to "" and is rejected.
    ''' </summary>
    Private Sub AdvTree1_AfterCellEdit(ByVal sender As Object, ByVal e As DevComponents.AdvTree.CellEditEventArgs) Handles AdvTree1.AfterCellEdit
        Try
            '
            'Variables
            '
            Dim connString As String
            Dim queryString As String
            Dim myConnection As OleDbConnection
            Dim myCommand As OleDbCommand
            Dim AccountGUID As String = ""
            Dim y As Integer
            Dim z As Integer
            '
            'Determine if new name is acceptable
            '
            If IsNothing(e.NewText) Then
                e.Cancel = True
                Exit Sub
            End If

            If String.IsNullOrEmpty(e.NewText.Trim) Then
                e.Cancel = True
                Exit Sub
            End If
            '
            'Change name
            '
            AccountGUID = e.Cell.Parent.Tag

            connString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Global_Variables.DBPATH & "UAM.mdb;Persist Security Info=False"
            ' The placeholders are positional, so Name has to be added before GUID.
            queryString = "UPDATE AccountTypes SET Name = ? WHERE GUID = ?;"

            myConnection = New OleDbConnection(connString)
            myConnection.Open()
            myCommand = New OleDbCommand(queryString, myConnection)
            myCommand.Parameters.AddWithValue("@Name", e.NewText)
            myCommand.Parameters.AddWithValue("@GUID", If(AccountGUID, ""))
            myCommand.ExecuteNonQuery()
            myCommand.Dispose()
            myConnection.Close()
            '
            'Change Catalog
            '
            y = 0
            ' The match has two levels: first the top-level catalog node whose Tag equals the
            ' edited node's parent Tag, then the child with the edited node's own Tag. The first
            ' hit is renamed and the method returns. If nothing matches, only the database has
            ' changed.
            For y = 0 To Global_Variables.frmCreateUser.CUTemplates.AdvTree.Nodes.Count - 1
                If Global_Variables.frmCreateUser.CUTemplates.AdvTree.Nodes.Item(y).Tag = e.Cell.Parent.Parent.Tag Then
                    For z = 0 To Global_Variables.frmCreateUser.CUTemplates.AdvTree.Nodes.Item(y).Nodes.Count - 1
                        If Global_Variables.frmCreateUser.CUTemplates.AdvTree.Nodes.Item(y).Nodes.Item(z).Tag = e.Cell.Parent.Tag Then
                            Global_Variables.frmCreateUser.CUTemplates.AdvTree.Nodes.Item(y).Nodes.Item(z).Text = e.NewText
                            Exit Sub
                        End If
                    Next
                End If
            Next

        Catch ex As Exception
            ' The tree keeps the old name.
            e.Cancel = True
            MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error Editing AccountType Name")
        End Try
    End Sub
#End Region

#Region "PopUp Menu"
    ''' <summary>
    ''' Handles right-clicks only. With no parent the selected node is a root, which allows only
    ''' Add; a child node allows Properties, Rename and Delete. If nothing is selected, reading
    ''' Parent throws and the catch shows the error. The menu opens at the click point relative to
    ''' the tree.
    ''' </summary>
    Private Sub AdvTree1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AdvTree1.MouseUp
        Try
            Dim p As New Point(e.X, e.Y)

            If e.Button = Windows.Forms.MouseButtons.Right Then
                If IsNothing(AdvTree1.SelectedNode.Parent) Then
                    ContextMenuStrip1.Items("AddAccountType").Enabled = True
                    ContextMenuStrip1.Items("Properties").Enabled = False
                    ContextMenuStrip1.Items("Rename").Enabled = False
                    ContextMenuStrip1.Items("Delete").Enabled = False
                Else
                    ContextMenuStrip1.Items("AddAccountType").Enabled = False
                    ContextMenuStrip1.Items("Properties").Enabled = True
                    ContextMenuStrip1.Items("Rename").Enabled = True
                    ContextMenuStrip1.Items("Delete").Enabled = True
                End If

                ContextMenuStrip1.Show(AdvTree1, p)
            End If

        Catch ex As Exception
            DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error with popup menu")
        End Try
    End Sub

#End Region

#Region "Delete AccountType"
    ''' <summary>
    ''' Needs a license and a child node. Both checks sit inside the first Try, so Exit Sub leaves
    ''' the whole method. After that come four steps, each with its own Try: delete the AccountTypes
    ''' row, delete Groups rows whose Template_GUID matches, delete TemplateVariables rows with that
    ''' GUID, then remove the tree nodes. A failing step shows a message, and the following steps
    ''' still run.
    ''' </summary>
    Private Sub DeleteAccountTypeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Delete.Click

        Dim guid As String = ""
        Dim x As Short 'Loop x
        Dim y As Integer 'Loop y
        Dim connString As String
        Dim queryString As String
        Dim myConnection As OleDbConnection
        Dim myCommand As OleDbCommand

        Try

            '
            'Delete AccountType out of Catalog
            '
            If Global_Variables.Licensed = False Then
                frmMain.Instance.lbStatus.Text = "No License - AccountTypes can not be deleted"
                Exit Sub
            End If
            If IsNothing(AdvTree1.SelectedNode.Parent) Then
                Exit Sub
            End If

            ' The later steps reuse this guid and the connString set just below.
            guid = Trim(AdvTree1.SelectedNode.Tag)
            '
            'AccountType No Longer Exists
            '
            connString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Global_Variables.DBPATH & "UAM.mdb;Persist Security Info=False"
            queryString = "Delete from AccountTypes Where GUID=?"
            myConnection = New OleDbConnection(connString)
            myConnection.Open()
            myCommand = New OleDbCommand(queryString, myConnection)
            myCommand.Parameters.AddWithValue("@GUID", guid)
            myCommand.ExecuteNonQuery()
            myCommand.Dispose()
            myConnection.Close()

        Catch ex As Exception
            If myConnection IsNot Nothing Then myConnection.Close()
            MessageBoxEx.Show(ex.Message & " - " & ex.Source)
        End Try

        '
        'Groups are no longer govererned by a template
        '
        queryString = "Delete from Groups Where Template_GUID=?"
        myConnection = New OleDbConnection(connString)
        Try
            myConnection.Open()
            myCommand = New OleDbCommand(queryString, myConnection)
            myCommand.Parameters.AddWithValue("@Template_GUID", guid)
            myCommand.ExecuteNonQuery()
            myCommand.Dispose()
            myConnection.Close()
        Catch ex As Exception
            myConnection.Close()
            MessageBoxEx.Show(ex.Message & " - " & ex.Source)
        End Try

        '
        'The finake is deleted
        '
        queryString = "Delete from TemplateVariables Where GUID=?"
        myConnection = New OleDbConnection(connString)
        Try
            myConnection.Open()
            myCommand = New OleDbCommand(queryString, myConnection)
            myCommand.Parameters.AddWithValue("@GUID", guid)
            myCommand.ExecuteNonQuery()
            myCommand.Dispose()
            myConnection.Close()
        Catch ex As Exception
            myConnection.Close()
            MessageBoxEx.Show(ex.Message & " - " & ex.Source)
        End Try

        Try
            '
            ' Delete out of Catalog
            '
            For x = 0 To Global_Variables.frmCreateUser.CUTemplates.AdvTree.Nodes.Count - 1 'Main tree
                ' The catalog entry is found the same way as in rename: parent Tag at the top
                ' level, then own Tag. The AdvTree1 node is removed only when that catalog match
                ' is found. Without a match, the rows are gone but the node stays, and the status
                ' still reads "Account Type Deleted".
                If Global_Variables.frmCreateUser.CUTemplates.AdvTree.Nodes(x).Tag = AdvTree1.SelectedNode.Parent.Tag Then
                    For y = 0 To Global_Variables.frmCreateUser.CUTemplates.AdvTree.Nodes(x).Nodes.Count - 1
                        If Global_Variables.frmCreateUser.CUTemplates.AdvTree.Nodes(x).Nodes(y).Tag = AdvTree1.SelectedNode.Tag Then
                            Global_Variables.frmCreateUser.CUTemplates.AdvTree.Nodes(x).Nodes(y).Remove()
                            AdvTree1.SelectedNode.Remove()
                            frmMain.Instance.lbStatus.Text = "Account Type Deleted"
                            Exit Sub
                        End If
                    Next
                End If
            Next

            frmMain.Instance.lbStatus.Text = "Account Type Deleted"
        Catch ex As Exception
            MessageBoxEx.Show(ex.Message, "Error deleting AccountType")
        End Try
    End Sub


#End Region

#Region "Rename AccountType"
    ' rename the account types
    Private Sub RenameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rename.Click
        ' Committing the in-place edit raises AfterCellEdit, which validates the name and saves
        ' it.
        AdvTree1.SelectedNode.BeginEdit()

    End Sub

#End Region

#Region "AccountType Properties"
    ''' <summary>
    ''' Shows and focuses the template properties dock panel. It then retitles the first bar whose
    ''' selected dock item mentions either title, and loads the selected node's template through
    ''' LoadTemplate with its Tag and False. The new title still contains "AccountType Properties",
    ''' so later calls keep finding the same bar. Errors are shown only in debugging logging mode.
    ''' </summary>
    Private Sub Properties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Properties.Click
        Try
            Dim Bar As Bar
            Dim x As Node
            Dim Tag As String

            BarUtilities.SetDockContainerVisible(frmMain.Instance.DockContainerTemplateProp, True)
            frmMain.Instance.DockContainerTemplateProp.Visible = True
            frmMain.Instance.DockContainerTemplateProp.Selected = True
            frmMain.Instance.DockContainerTemplateProp.Focus()
            For Each Bar In frmMain.Instance.DotNetBarManager1.Bars
                If Bar.SelectedDockContainerItem.Text.Contains("Template Properties") Or Bar.SelectedDockContainerItem.Text.Contains("AccountType Properties") Then
                    Bar.SelectedDockContainerItem.Text = "AccountType Properties - " & AdvTree1.SelectedNode.Text
                    Bar.AutoHide = False
                    Exit For
                End If
            Next
            x = AdvTree1.SelectedNode

            ' The Tag is read as a String and written back afterwards, so after this call the node
            ' holds the string form.
            Tag = (x.Tag)

            Call LoadTemplates.LoadTemplate(Tag, False)

            x.Tag = Tag

        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then
                MessageBoxEx.Show(ex.Message, "Error Loading Template properties")
            End If
        End Try


    End Sub
#End Region

#Region "Double click - open AccountType"
    ''' <summary>
    ''' Does the same as Properties_Click, except that double-clicking a root node does nothing.
    ''' </summary>
    Private Sub AdvTree1_NodeDoubleClick(ByVal sender As Object, ByVal e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles AdvTree1.NodeDoubleClick
        Try
            Dim Bar As Bar
            Dim x As Node
            Dim Tag As String

            If IsNothing(AdvTree1.SelectedNode.Parent) Then
                Exit Sub
            End If

            BarUtilities.SetDockContainerVisible(frmMain.Instance.DockContainerTemplateProp, True)
            frmMain.Instance.DockContainerTemplateProp.Visible = True
            frmMain.Instance.DockContainerTemplateProp.Selected = True
            frmMain.Instance.DockContainerTemplateProp.Focus()
            For Each Bar In frmMain.Instance.DotNetBarManager1.Bars
                If Bar.SelectedDockContainerItem.Text.Contains("Template Properties") Or Bar.SelectedDockContainerItem.Text.Contains("AccountType Properties") Then
                    Bar.SelectedDockContainerItem.Text = "AccountType Properties - " & AdvTree1.SelectedNode.Text
                    Bar.AutoHide = False
                    Exit For
                End If
            Next
            x = AdvTree1.SelectedNode

            Tag = (x.Tag)

            Call LoadTemplates.LoadTemplate(Tag, False)

            x.Tag = Tag

        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then
                MessageBoxEx.Show(ex.Message, "Error Loading Template properties")
            End If
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' DeepSort makes Sort order the child nodes at every level as well as the roots. Any failure
    ''' here is ignored, leaving the tree unsorted.
    ''' </summary>
    Private Sub frmAccountTypes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.AdvTree1.DeepSort = True
            Me.AdvTree1.Nodes.Sort()

        Catch

        End Try


    End Sub

End Class
