' Lets the user edit the settings of one template or account type in a property grid and writes
' each change to the UAM.mdb Access database as it is made. On load, the form fills the shared
' PGTemplateProperties collection with fixed properties and adds Add and Delete toolbar buttons.
' Those buttons add and remove free-form rows in the "Variables" category, both in the grid and in
' the TemplateVariables table. The value-changing handler saves each edit: variables go to
' TemplateVariables, and fixed properties go to a column of Templates or AccountTypes. Every
' database step is keyed by the GUID string held in the grid's Tag.
Imports UAM.CustomCls
Imports DevComponents.DotNetBar
Friend Class frmTemplatePropertyGrid

    Sub Form_Load() Handles MyBase.Load
        ' Categorized sorting groups the properties by the last CustomProperty argument, so
        ' "Variables" and the fixed groups such as "Home Directory" each appear as a separate
        ' branch.
        TemplatePropertyGrid1.PropertySort = ePropertySort.Categorized
        TemplatePropertyGrid1.SelectedObject = PGTemplateProperties
        ' The collection survives between loads, so it is only built once. On a first load it is
        ' empty, and the buttons plus 13 properties are added. On a later load its count is at
        ' least 13, so this exit skips the whole setup and nothing is added twice.
        If PGTemplateProperties.ItemCount > 1 Then Exit Sub
        Dim btnAdd = New ButtonItem("Add", "Add")
        btnAdd.Tooltip = "Add New variable"
        btnAdd.ButtonStyle = eButtonStyle.ImageAndText
        AddHandler btnAdd.Click, AddressOf button_Click
        TemplatePropertyGrid1.Toolbar.Items.Add(btnAdd)
        Dim btnDel = New ButtonItem("Delete", "Delete")
        btnDel.Tooltip = "Delete selected variable"
        btnDel.ButtonStyle = eButtonStyle.ImageAndText
        AddHandler btnDel.Click, AddressOf button2_Click
        TemplatePropertyGrid1.Toolbar.Items.Add(btnDel)
        PGTemplateProperties.Add(New CustomProperty("ADUC - Home Folder", String.Empty, GetType(String), False, True, "Home Folder as seen in AD Users & Computers", "ADUC - Home Drive"))
        PGTemplateProperties.Add(New CustomProperty("Drive Letter", String.Empty, GetType(String), False, True, "Drive Letter to map", "ADUC - Home Drive"))
        PGTemplateProperties.Add(New CustomProperty("ADUC - Profile Path", String.Empty, GetType(String), False, True, "Profile Path as seen in AD Users & Computers", "ADUC - User Profile"))
        PGTemplateProperties.Add(New CustomProperty("Logon Script", String.Empty, GetType(String), False, True, "Logon Script", "Logon Script"))
        PGTemplateProperties.Add(New CustomProperty("Home Path", String.Empty, GetType(String), False, True, "Home Path as seen in Explorer on local server eg: E:\Users\%Username%", "Home Directory"))
        PGTemplateProperties.Add(New CustomProperty("Home Share", String.Empty, GetType(String), False, True, "Home Share name", "Home Directory"))
        PGTemplateProperties.Add(New CustomProperty("Profile Path", String.Empty, GetType(String), False, True, "Profile Path as seen in Explorer on local server", "Profile Directory"))
        PGTemplateProperties.Add(New CustomProperty("Profile Path .VX", String.Empty, GetType(String), False, True, "Used to create a .v2 or .v3 profile folder if needed", "Profile Directory"))
        PGTemplateProperties.Add(New CustomProperty("Profile Share", String.Empty, GetType(String), False, True, "Profile Share name", "Profile Directory"))
        ' Group and Logon Hours are typed as clsPGButton and have no case in the value-changing
        ' handler, so edits to them are never written by this form.
        PGTemplateProperties.Add(New CustomProperty("Group", "Add Groups", GetType(clsPGButton), False, True, "Press the button to add/remove AD groups to the template", "Groups"))
        PGTemplateProperties.Add(New CustomProperty("Logon Hours", "Logon Hours", GetType(clsPGButton), False, True, "Press the button to set user logon hours", "Logon Hours"))
        PGTemplateProperties.Add(New CustomProperty("Home Share Point", String.Empty, GetType(String), False, True, "Only use these when not using Admin shares (d$,e$ etc) See help file for more info", "Share Points"))
        PGTemplateProperties.Add(New CustomProperty("Profile Share Point", String.Empty, GetType(String), False, True, "Only use these when not using Admin shares (d$,e$ etc) See help file for more info", "Share Points"))
        TemplatePropertyGrid1.RefreshProperties()
    End Sub

    ''' <summary>
    ''' Adds a new variable after checking that a template GUID is present and that the user gave a
    ''' name.
    ''' </summary>
    Private Sub button_Click(sender As Object, e As EventArgs)
        Dim TemplateGUID As String = ""
        Dim Template_Attribute = ""
        TemplateGUID = TemplatePropertyGrid1.Tag
        If String.IsNullOrEmpty(TemplateGUID) Then
            frmMain.Instance.lbStatus.Text = "No Template selected..."
            Exit Sub
        End If
        ' InputBox returns an empty string when the user cancels, so the next check also covers a
        ' cancel.
        Template_Attribute = InputBox("Enter Name for new Variable", "Add Variable")
        If String.IsNullOrEmpty(Template_Attribute) Then Exit Sub
        ' The property is added to the grid before the insert runs, so if the insert fails the
        ' variable still shows until the form is reloaded.
        PGTemplateProperties.Add(New CustomProperty(Template_Attribute, String.Empty, GetType(String), False, True, Template_Attribute, "Variables"))
        TemplatePropertyGrid1.RefreshProperties()
        Dim tConnection = strProvider & DBPATH & "UAM.mdb;Persist Security Info=False"
        Dim tDatabaseConnection As New OleDb.OleDbConnection(tConnection)
        Try
            tDatabaseConnection.Open()
            ' OleDb binds "?" placeholders by position, not by name, so the two AddWithValue calls
            ' must stay in GUID, attribute order. The third column starts as an empty value.
            Dim sql As String = "INSERT INTO TemplateVariables Values(?,?,'');"
            Dim cmd As New OleDb.OleDbCommand(sql, tDatabaseConnection)
            cmd.Parameters.AddWithValue("@GUID", TemplateGUID)
            cmd.Parameters.AddWithValue("@Attribute", Template_Attribute)
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            tDatabaseConnection.Close()
            tDatabaseConnection.Dispose()
            frmMain.Instance.lbStatus.Text = "Template Variable Added."
        Catch ex As Exception
            tDatabaseConnection.Close()
            MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Adding Template Variable")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected variable from the grid and from TemplateVariables, using the same GUID
    ''' check as the Add button.
    ''' </summary>
    Private Sub button2_Click(sender As Object, e As EventArgs)
        Dim TemplateGUID As String = ""
        Dim Template_Attribute As String
        Try
            TemplateGUID = TemplatePropertyGrid1.Tag
            If String.IsNullOrEmpty(TemplateGUID) Then
                frmMain.Instance.lbStatus.Text = "No Template selected..."
                Exit Sub
            End If
            If TemplatePropertyGrid1.PropertyTree.SelectedIndex = -1 Then Exit Sub
            ' Only children of the "Variables" category node can be deleted, which keeps the fixed
            ' properties added at load.
            If TemplatePropertyGrid1.PropertyTree.SelectedNode.Parent.Text <> "Variables" Then Exit Sub
            Template_Attribute = TemplatePropertyGrid1.PropertyTree.SelectedNode.Text
            If String.IsNullOrEmpty(Template_Attribute) Then Exit Sub
            ' The property is removed by its display name, which is also the attribute stored in
            ' the database, so the grid and the table stay in step.
            PGTemplateProperties.Remove(Template_Attribute)
            Dim tConnection = strProvider & DBPATH & "UAM.mdb;Persist Security Info=False"
            Using tDatabaseConnection As New OleDb.OleDbConnection(tConnection)
                tDatabaseConnection.Open()
                ' Deletes the row matching both the template GUID and the attribute name, so
                ' variables with the same name in other templates are left alone.
                Dim sql As String = "Delete From TemplateVariables Where GUID=? AND Template_Variables_Attribute=?"
                Dim cmd As New OleDb.OleDbCommand(sql, tDatabaseConnection)
                cmd.Parameters.AddWithValue("@GUID", TemplateGUID)
                cmd.Parameters.AddWithValue("@Attribute", Template_Attribute)
                cmd.ExecuteNonQuery()
                cmd.Dispose()
                tDatabaseConnection.Close()
                tDatabaseConnection.Dispose()
            End Using
            TemplatePropertyGrid1.RefreshProperties()
            frmMain.Instance.lbStatus.Text = "Template Changes Saved..."
        Catch ex As Exception
            MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Updating Template Variables")
        End Try
    End Sub

    ''' <summary>
    ''' Saves each edit before it is applied. Variables update their own TemplateVariables row, and
    ''' fixed properties are mapped to a column of the template's own row.
    ''' </summary>
    Private Sub TemplatePropertyGrid1_PropertyValueChanging(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.PropertyValueChangingEventArgs) Handles TemplatePropertyGrid1.PropertyValueChanging
        Dim TemplateGUID As String = TemplatePropertyGrid1.Tag
        Dim tConnection As String
        Dim tDatabaseConnection As OleDb.OleDbConnection
        Try
            If String.IsNullOrEmpty(TemplateGUID) Then
                frmMain.Instance.lbStatus.Text = "Select Template First"
                Exit Sub
            End If
            ' The descriptor's category tells a user-added variable, which Add filed under
            ' "Variables", apart from a fixed property.
            If e.PropertyDescriptor.Category = "Variables" Then
                tConnection = strProvider & DBPATH & "UAM.mdb;Persist Security Info=False"
                tDatabaseConnection = New OleDb.OleDbConnection(tConnection)
                tDatabaseConnection.Open()
                ' Both the new and the old attribute come from e.PropertyName, so the name stays
                ' the same and only the value changes. The parameters are positional and must stay
                ' in this order: name, value, GUID, old name.
                Dim SQLString As String = "Update TemplateVariables SET " & "Template_Variables_Attribute=?,Template_Variables_Value=? Where GUID=? AND Template_Variables_Attribute=?"
                Dim tCommand As New OleDb.OleDbCommand(SQLString, tDatabaseConnection)
                tCommand.Parameters.AddWithValue("@NewAttribute", e.PropertyName)
                ' A Nothing value becomes an empty string, so the stored value is never null.
                tCommand.Parameters.AddWithValue("@Value", If(CStr(e.NewValue), String.Empty))
                tCommand.Parameters.AddWithValue("@GUID", TemplateGUID)
                tCommand.Parameters.AddWithValue("@Attribute", e.PropertyName)
                tCommand.ExecuteNonQuery()
                tCommand.Dispose()
                tDatabaseConnection.Close()
                tDatabaseConnection.Dispose()
            Else
                tConnection = strProvider & DBPATH & "UAM.mdb;Persist Security Info=False"
                tDatabaseConnection = New OleDb.OleDbConnection(tConnection)
                tDatabaseConnection.Open()
                Dim tmpAttrib As String
                Dim tmpValue As String
                ' Maps each grid display name to its database column. Only these fixed strings are
                ' placed into the SQL text below, and the value itself is passed as a parameter.
                Select Case e.PropertyName
                    Case "Profile Share"
                        tmpAttrib = "ShareProfile"
                        tmpValue = e.NewValue
                    Case "Profile Path"
                        tmpAttrib = "ProfilePath"
                        tmpValue = e.NewValue
                    Case "ADUC - Profile Path"
                        tmpAttrib = "ADUC_Profile"
                        tmpValue = e.NewValue
                    Case "Profile Path .VX"
                        tmpAttrib = "ProfilePathV2"
                        tmpValue = e.NewValue
                    Case "Home Share Point"
                        tmpAttrib = "HomeSharePoint"
                        tmpValue = e.NewValue
                    Case "Profile Share Point"
                        tmpAttrib = "ProfileSharePoint"
                        tmpValue = e.NewValue
                    Case "Home Path"
                        tmpAttrib = "HomePath"
                        tmpValue = e.NewValue
                    Case "Home Share"
                        tmpAttrib = "ShareHome"
                        tmpValue = e.NewValue
                    Case "ADUC - Home Folder"
                        tmpAttrib = "ADUC_Home"
                        tmpValue = e.NewValue
                    Case "Drive Letter"
                        ' Accepts exactly two characters: a letter followed by a colon. For
                        ' example, "H:" passes, "H" fails the length test, "HH" fails the colon
                        ' test, and "1:" fails the letter test.
                        Dim Isok As Boolean = True
                        If e.NewValue.ToString.Length <> 2 Then Isok = False
                        If Isok Then
                            If Not e.NewValue.ToString.EndsWith(":") Then Isok = False
                            If Not Char.IsLetter(e.NewValue.ToString.Substring(0, 1)) Then Isok = False
                        End If
                        ' On a bad drive letter the handler leaves without running any update, so
                        ' the database keeps its previous value.
                        If Not Isok Then
                            MessageBoxEx.Show("Driver letter format is incorrect" & vbNewLine & "Format must be:[A-Z]:  eg: H:", "Drive Letter format incorrect", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        tmpAttrib = "HomeDirDrive"
                        tmpValue = e.NewValue
                    Case "Logon Script"
                        tmpAttrib = "LoginScript"
                        tmpValue = e.NewValue
                End Select
                ' Properties with no case here, such as Group and Logon Hours, leave tmpAttrib as
                ' Nothing. VB compares Nothing as equal to "", so no update runs for them.
                If tmpAttrib <> "" Then
                    Dim SQLString As String
                    ' The grid's Text picks the target table: "Template" updates Templates, and
                    ' any other text updates AccountTypes. Both tables are keyed by GUID.
                    If TemplatePropertyGrid1.Text = "Template" Then
                        SQLString = "Update Templates SET " & tmpAttrib & "=? Where GUID=?"
                    Else
                        SQLString = "Update AccountTypes SET " & tmpAttrib & "=? Where GUID=?"
                    End If
                    Dim cmdAED As New OleDb.OleDbCommand(SQLString, tDatabaseConnection)
                    ' A Nothing value is written as an empty string rather than as a null.
                    cmdAED.Parameters.AddWithValue("@Value", If(tmpValue, String.Empty))
                    cmdAED.Parameters.AddWithValue("@GUID", TemplateGUID)
                    cmdAED.ExecuteNonQuery()
                    cmdAED.Dispose()
                    tDatabaseConnection.Close()
                    tDatabaseConnection.Dispose()
                End If
            End If
        Catch ex As Exception
            MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error updating Template")
        Finally
            ' The connection is also closed on the early exits and when no column is updated.
            If tDatabaseConnection IsNot Nothing Then tDatabaseConnection.Close()
        End Try
    End Sub

End Class
