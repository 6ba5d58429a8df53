' Lets the user choose which directory groups belong to a template and saves that choice to the
' Groups table of the UAM.mdb Access database. On load, DataGridView2 is filled with the groups
' found by an LDAP search, or by WinNT enumeration in WinNT mode. UpdateListView then moves the
' groups already saved for the template into DataGridView1 and sets Label2 to the primary group's
' name. The add, remove and Button3 handlers change the two grids and the label, and OK replaces
' the template's saved rows in a single transaction. Column 3 of both grids holds the key matched
' against the table's GUID column: a dashless hex ObjectGUID in LDAP mode, or a SID string in
' WinNT mode.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports System.Security.Permissions
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports DevComponents.DotNetBar

Public Class frmAddGroups

    ''' <summary>
    ''' Rows are written from DataGridView1 in grid order. Each row's primary flag comes from
    ''' comparing its name with Label2.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim i As Short

        Dim strSQL As String = ""
        Dim strPrimaryGroupGuid As String = ""
        Dim strTemplate As String
        Dim GuidValue As String

        ' The Tag of the template property grid identifies the template. A Nothing Tag is sent to
        ' the queries as an empty string through If(strTemplate, "").
        strTemplate = Global_Variables.frmTemplateProperty_Grid.TemplatePropertyGrid1.Tag
        GuidValue = ""

        If (Global_Variables.Domain_Mode <> Domain_Type.DOMAIN_WinNT) Then
            Dim sResultPrimaryGroup As SearchResult
            Dim strPrimaryGroup As String = ""
            Dim ParentContainerPrimaryGroup As DirectoryEntry = New DirectoryEntry("LDAP://" & Global_Variables.strDomain)
            Dim SearcherPrimaryGroup As DirectorySearcher = New DirectorySearcher(ParentContainerPrimaryGroup)

            ' Set Filter based on label in form
            If Label2.Text = "" Then
                ' An empty label falls back to "Domain Users", the same default UpdateListView
                ' puts in the label.
                strPrimaryGroup = "Domain Users"
            Else
                strPrimaryGroup = Label2.Text
            End If

            ' Backslash is escaped first so the backslashes added by later escapes are not escaped
            ' again. For example, "Sales (EU)" becomes "Sales \28EU\29" and cannot change the
            ' filter's structure.
            SearcherPrimaryGroup.Filter = "(&(objectCategory=group)(name=" & strPrimaryGroup.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29") & "))"
            SearcherPrimaryGroup.PropertiesToLoad.Add("name")
            SearcherPrimaryGroup.PropertiesToLoad.Add("ADSPATH")
            SearcherPrimaryGroup.PropertiesToLoad.Add("GroupType")
            SearcherPrimaryGroup.PropertiesToLoad.Add("ObjectGUID")
            SearcherPrimaryGroup.SearchScope = System.DirectoryServices.SearchScope.Subtree

            Try
                sResultPrimaryGroup = SearcherPrimaryGroup.FindOne
                If sResultPrimaryGroup Is Nothing Then
                    strPrimaryGroupGuid = Nothing
                    MessageBoxEx.Show("Unable to find Primary Group info.", "Primary Group Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    ' The GUID bytes become uppercase hex with the dashes removed, e.g. 01-AB-…
                    ' gives "01AB…". This is the same format the load code stores in column 3.
                    strPrimaryGroupGuid = BitConverter.ToString(sResultPrimaryGroup.Properties("ObjectGUID").Item(0)).Replace("-", "")
                End If

            Catch ex As Exception
                ' A lookup failure is reported only in debugging mode, and the save still goes
                ' ahead.
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    MessageBoxEx.Show(ex.Message(), "Getting Primary Group")
                End If
            Finally
                ParentContainerPrimaryGroup.Dispose()
                SearcherPrimaryGroup.Dispose()

            End Try
        End If

        Dim strProvider As String
        strProvider = Global_Variables.strProvider & Global_Variables.DBPATH & "UAM.mdb;User Id=admin;Password=;"

        ' Delete existing items in the group table for this template GUID
        Dim strGroupSQL As String
        ' Deleting before inserting replaces the template's whole group set, so rows removed from
        ' DataGridView1 are also removed from the table.
        strGroupSQL = "DELETE * FROM Groups Where Template_GUID=?"

        Dim oConnection As New OleDbConnection(strProvider)
        ' The delete and inserts run in one transaction. If one fails, closing the connection rolls
        ' it back, so the template keeps its saved groups, and the dialog stays open.
        Try
            oConnection.Open()
            Dim oTransaction As OleDbTransaction = oConnection.BeginTransaction()

            Using oConnection2 As New OleDbConnection(strProvider)
                Dim objCommand As New OleDbCommand(strGroupSQL, oConnection, oTransaction)
                objCommand.Parameters.AddWithValue("@Template_GUID", If(strTemplate, ""))
                objCommand.ExecuteNonQuery()
                objCommand.Dispose()

                For i = 0 To (DataGridView1.Rows.Count - 1)

                    ' Get Guid value on correct line
                    GuidValue = ""
                    ' Only the row whose name equals Label2 gets its own GUID as
                    ' Primary_Group_Guid, and every other row gets an empty string. For example,
                    ' with Label2 "Staff", rows Staff(A) and Admins(B) are saved as
                    ' (tpl,A,A,Staff) and (tpl,B,"",Admins). If the label names a group that is
                    ' not in the grid, such as the default Domain Users, no row is marked.
                    If Label2.Text = DataGridView1.Rows(i).Cells(0).Value.ToString Then
                        GuidValue = DataGridView1.Rows(i).Cells(3).Value.ToString
                    End If
                    ' Update DB
                    strGroupSQL = "INSERT into Groups VALUES (?,?,?,?);"

                    Dim objCommand2 As New OleDbCommand(strGroupSQL, oConnection, oTransaction)
                    objCommand2.Parameters.AddWithValue("@Template_GUID", If(strTemplate, ""))
                    objCommand2.Parameters.AddWithValue("@GUID", DataGridView1.Rows(i).Cells(3).Value.ToString)
                    objCommand2.Parameters.AddWithValue("@Primary_Group_Guid", GuidValue)
                    objCommand2.Parameters.AddWithValue("@Name", DataGridView1.Rows(i).Cells(0).Value.ToString)
                    objCommand2.ExecuteNonQuery()
                    objCommand2.Dispose()

                Next i

                ' The commit happens only after every insert has succeeded, so a failure on any
                ' row leaves the delete uncommitted too.
                oTransaction.Commit()
                oConnection.Close()
            End Using

        Catch ex As Exception
            oConnection.Close()
            MessageBoxEx.Show(ex.Message(), "Error Writing to Group Table")
            Exit Sub
        End Try

        ' OK is returned only once the groups are saved.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub


    ''' <summary>
    ''' Cancel writes nothing to the database.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The available-groups grid must be filled before UpdateListView runs, because that method
    ''' matches saved rows against DataGridView2.
    ''' </summary>
    Private Sub frmAddGroups_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Dim type As String = ""
        Dim index As Integer
        Dim row As DataGridViewRow
        Dim adsPath As String = ""
        Dim objectGuid As String
        Dim strDomainNoSuffix As String = ""
        Dim strDomainLdapSuffix As String = ""
        Dim strTemp As String = ""
        Dim i As Short

        Me.Cursor = Cursors.WaitCursor

        'Clear primary group label
        Label2.Text = ""


        ' Find all groups from Domain
        If Global_Variables.Domain_Mode <> Domain_Type.DOMAIN_WinNT Then
            Dim sr As SearchResultCollection = Nothing
            Dim sResult As SearchResult
            Dim ParentContainer As DirectoryEntry = New DirectoryEntry("LDAP://" & Global_Variables.strDomain)
            Dim Searcher As DirectorySearcher = New DirectorySearcher(ParentContainer)

            Searcher.Filter = "(objectClass=Group)"
            Searcher.PropertiesToLoad.Add("name")
            Searcher.PropertiesToLoad.Add("ADSPATH")
            Searcher.PropertiesToLoad.Add("GroupType")
            Searcher.PropertiesToLoad.Add("ObjectGUID")
            Searcher.SearchScope = System.DirectoryServices.SearchScope.Subtree
            Try
                '
                '                Process Group Objects Found
                '
                sr = Searcher.FindAll
                For Each sResult In sr

                    ' Security Group Convert
                    If sResult.Properties("GroupType")(0) And ADS_GROUP_TYPE_SECURITY_ENABLED Then
                        type = "Security Group"
                    Else
                        type = "Distribution Group"
                    End If

                    'Group Convert
                    If sResult.Properties("GroupType")(0) And ADS_GROUP_TYPE_GLOBAL_GROUP Then
                        type = type & " - Global"
                    End If
                    ' Domain Local Convert
                    If sResult.Properties("GroupType")(0) And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP Then
                        strTemp = sResult.Properties("adspath")(0)
                        ' A domain local group whose ADsPath contains "builtin", compared without
                        ' case, is labelled as builtin rather than Domain Local.
                        If InStr(1, strTemp, "builtin", CompareMethod.Text) Then
                            type = type & " - builtin Local"
                        Else
                            type = type & " - Domain Local"
                        End If
                    End If
                    ' Universal Convert
                    If sResult.Properties("GroupType")(0) And ADS_GROUP_TYPE_UNIVERSAL_GROUP Then
                        type = type & " - Universal"
                    End If

                    ' Rows.Add() with no arguments appends an empty row and returns its index,
                    ' which is then filled cell by cell.
                    index = DataGridView2.Rows.Add()
                    row = DataGridView2.Rows(index)

                    'populate row cells For ListViewItem
                    row.Cells(0).Value = sResult.Properties("name")(0).ToString 'name
                    row.Cells(1).Value = type 'Type
                    row.Cells(2).Value = sResult.Properties("adspath")(0) ' ad path
                    ' This uses the same dashless hex form as the OK handler, so saved GUIDs
                    ' compare equal to these cells.
                    objectGuid = BitConverter.ToString(sResult.Properties("ObjectGUID").Item(0)).Replace("-", "")
                    row.Cells(3).Value = objectGuid ' GUID 

                Next

            Catch ex As Exception
                ' On an error, the rows added before the failure stay in the grid, and
                ' UpdateListView still runs on them.
                Me.Cursor = Cursors.Default
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    MessageBoxEx.Show(ex.Message(), "Getting Groups")
                Else
                    ' Do nothing
                End If

            Finally
                If Not IsNothing(sr) Then
                    sr.Dispose()
                End If

                If Not IsNothing(ParentContainer) Then ParentContainer.Dispose()

            End Try


        End If

        ' Find all groups From WinNT Mode (Not Yet support writing to groups in winNT mode, just do lookups for template)
        If Global_Variables.Domain_Mode = Domain_Type.DOMAIN_WinNT Then

            Try
                ' WinNT mode enumerates the children of the domain or machine entry and keeps only
                ' those whose schema class is Group.
                Dim directoryEntry As New DirectoryEntry("WinNT://" & Global_Variables.strDomain)
                For Each childEntry As DirectoryEntry In directoryEntry.Children
                    If childEntry.SchemaClassName = "Group" Then
                        i = i + 1
                        type = "Local"
                        index = DataGridView2.Rows.Add()
                        row = DataGridView2.Rows(index)
                        'populate row cells For ListViewItem
                        row.Cells(0).Value = childEntry.Name 'name
                        row.Cells(1).Value = type  'Type
                        row.Cells(2).Value = childEntry.Path 'ad path

                        ' The SID string (for example "S-1-5-…") takes the place of the GUID, so
                        ' in this mode the table's GUID column holds SIDs.
                        Dim sidBytes As Byte() = DirectCast(childEntry.Properties("objectSID").Value, Byte())
                        Dim sid As New System.Security.Principal.SecurityIdentifier(sidBytes, 0)
                        objectGuid = sid.ToString()

                        row.Cells(3).Value = objectGuid 'GUID


                    End If
                    ' Every child entry is disposed, whether or not it was a group.
                    childEntry.Dispose()
                Next childEntry
                directoryEntry.Dispose()
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    MessageBoxEx.Show(ex.Message(), "Error updating groups - WINNT")
                Else
                    ' Do nothing
                End If
            End Try
        End If

        ' This runs in both modes and after any search error, so saved groups always appear in
        ' DataGridView1, marked Not Found where no match exists.
        UpdateListView()

        Me.Cursor = Cursors.Default


    End Sub

    ''' <summary>
    ''' Reads the template's saved rows and moves each matching group from DataGridView2 into
    ''' DataGridView1. Saved rows with no match are added as Not Found placeholders. DataGridView1
    ''' is not cleared first, so each call adds rows to whatever it already holds.
    ''' </summary>
    Public Sub UpdateListView()

        Dim blnFound As Boolean = False
        Dim i As Short
        Dim strTemplate As String = Global_Variables.frmTemplateProperty_Grid.TemplatePropertyGrid1.Tag
        Dim strProvider As String
        Dim strSQL As String


        strProvider = Global_Variables.strProvider & Global_Variables.DBPATH & "UAM.mdb;User Id=admin;Password=;"
        strSQL = "SELECT * FROM Groups Where Template_GUID=?"
        Label2.Text = ""

        Using oConnection As New OleDbConnection(strProvider)
            Try
                Dim objCommand As New OleDbCommand(strSQL, oConnection)
                objCommand.Parameters.AddWithValue("@Template_GUID", If(strTemplate, ""))
                oConnection.Open()
                ' Find out if row already exists
                Dim objDataReader As OleDbDataReader = objCommand.ExecuteReader()
                While objDataReader.Read()
                    blnFound = False
                    ' The loop scans backwards and leaves it at the first match, so removing a row
                    ' never skips another and each saved row takes at most one grid row.
                    For i = DataGridView2.Rows.Count - 1 To 0 Step -1
                        If DataGridView2.Rows(i).Cells(3).Value.ToString = objDataReader.GetString(objDataReader.GetOrdinal("GUID")) Then
                            blnFound = True
                            DataGridView1.Rows.Add(DataGridView2.Rows(i).Cells(0).Value, DataGridView2.Rows(i).Cells(1).Value, DataGridView2.Rows(i).Cells(2).Value, DataGridView2.Rows(i).Cells(3).Value)
                            DataGridView2.Rows.Remove(DataGridView2.Rows(i))
                            ' Find primary group
                            If objDataReader.GetString(objDataReader.GetOrdinal("Primary_Group_Guid")) = objDataReader.GetString(objDataReader.GetOrdinal("GUID")) Then
                                Label2.Text = objDataReader.GetString(objDataReader.GetOrdinal("Name"))
                            End If
                            Exit For
                        End If

                    Next
                    ' Group guid was not found in AD, add it to listview to list it as not found in AD
                    If Not blnFound Then
                        ' The "Not Found" text in the path column is the marker that btnRemove
                        ' checks for.
                        DataGridView1.Rows.Add(objDataReader.GetString(objDataReader.GetOrdinal("Name")), "????", "Not Found", objDataReader.GetString(objDataReader.GetOrdinal("GUID")))
                    End If
                End While
                ' Done adding groups that are part of template
                objDataReader.Close()
                ' If no saved row is marked primary, including when the template has no saved
                ' rows, the label shows Domain Users.
                If Label2.Text = "" Then
                    Label2.Text = "Domain Users"
                End If

            Catch ex As Exception
                If Global_Variables.Logging = Logging_Mode.debugging Then
                    MessageBoxEx.Show(ex.Message(), "Error updating Group list view")
                Else
                    ' Do nothing
                End If

            End Try
        End Using


    End Sub


    Private Sub btnAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnAdd.Click
        Dim row As New DataGridViewRow

        Try
            For Each row In DataGridView2.SelectedRows


                ' All four cells are copied, so the GUID in column 3 goes with the row for the
                ' later save.
                DataGridView1.Rows.Add(row.Cells(0).Value, row.Cells(1).Value, row.Cells(2).Value, row.Cells(3).Value)
                DataGridView2.Rows.Remove(row)

            Next

        Catch ex As Exception

            If Global_Variables.Logging = Logging_Mode.debugging Then
                MessageBoxEx.Show(ex.Message(), "Error Adding Group to listview")
            Else
                ' Do nothing
            End If

        End Try
    End Sub


    Private Sub btnRemove_Click(sender As System.Object, e As System.EventArgs) Handles btnRemove.Click
        Dim row As New DataGridViewRow

        Try
            For Each row In DataGridView1.SelectedRows

                ' Not Found rows are dropped rather than returned to DataGridView2, because they
                ' have no matching directory entry.
                If row.Cells(2).Value <> "Not Found" Then
                    DataGridView2.Rows.Add(row.Cells(0).Value, row.Cells(1).Value, row.Cells(2).Value, row.Cells(3).Value)
                End If

                DataGridView1.Rows.Remove(row)

            Next

        Catch ex As Exception

            If Global_Variables.Logging = Logging_Mode.debugging Then
                MessageBoxEx.Show(ex.Message(), "Error removing Group from listview")
            Else
                ' Do nothing
            End If

        End Try
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Try
            ' The first selected row's name becomes the primary group that OK matches against
            ' column 0. With no row selected, the indexer throws and the error is shown only in
            ' debugging mode.
            Label2.Text = DataGridView1.SelectedRows(0).Cells(0).Value

        Catch ex As Exception

            If Global_Variables.Logging = Logging_Mode.debugging Then
                MessageBoxEx.Show(ex.Message(), "Error Setting Primary Group")
            Else
                ' Do nothing
            End If

        End Try

    End Sub


End Class
