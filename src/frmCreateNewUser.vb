Imports System.Data.OleDb
Imports System.IO
Imports DevComponents.DotNetBar

''' <summary>
''' The Create User pane (Global_Variables.frmCreateUser). CreateUser.AddUser reads the names, the
''' OU, the template, account type and server and the ticked steps from it, and reports each step
''' in the label beside its box, in Progress and in ProgressBar1.
''' </summary>
Public Class frmCreateNewUser

    ''' <summary>
    ''' Fills the lists from UAM.mdb, each keyed as the frmTemplate header comment says: templates
    ''' and servers as ComboBoxItems valued by their GUID, and in CUTemplates a node for each
    ''' template (tagged with its GUID, not selectable) holding its account types (tagged with
    ''' theirs). An empty user ID box gets the SetupID name format, so that names typed alone make
    ''' the CN. The main window's start calls this once.
    ''' </summary>
    Public Sub LoadLists()
        Dim TemplateNode As DevComponents.AdvTree.Node
        Dim TypeNode As DevComponents.AdvTree.Node
        Try
            Using cn As New OleDbConnection(strProvider & DBPATH & "UAM.mdb;User Id=admin;Password=;")
                cn.Open()
                Dim dr As OleDbDataReader = New OleDbCommand("SELECT * FROM Templates ORDER BY Name", cn).ExecuteReader()
                While dr.Read()
                    NUTemplate.Items.Add(New ComboBoxItem(dr.GetString(dr.GetOrdinal("Name")), dr.GetString(dr.GetOrdinal("GUID"))))
                    TemplateNode = New DevComponents.AdvTree.Node
                    TemplateNode.Text = dr.GetString(dr.GetOrdinal("Name"))
                    TemplateNode.Tag = dr.GetString(dr.GetOrdinal("GUID"))
                    TemplateNode.Image = ImageList1.Images("TEMPLATE")
                    CUTemplates.AdvTree.Nodes.Add(TemplateNode)
                    TemplateNode.Selectable = False
                    TemplateNode.ExpandVisibility = DevComponents.AdvTree.eNodeExpandVisibility.Auto
                End While
                dr.Close()
                dr = New OleDbCommand("SELECT * FROM AccountTypes ORDER BY Name", cn).ExecuteReader()
                While dr.Read()
                    For i As Integer = 0 To CUTemplates.AdvTree.Nodes.Count - 1
                        If CUTemplates.AdvTree.Nodes(i).Tag = dr.GetString(dr.GetOrdinal("ParentGuid")) Then
                            TypeNode = New DevComponents.AdvTree.Node
                            TypeNode.Text = dr.GetString(dr.GetOrdinal("Name"))
                            TypeNode.Tag = dr.GetString(dr.GetOrdinal("GUID"))
                            CUTemplates.AdvTree.Nodes(i).Nodes.Add(TypeNode)
                            Exit For
                        End If
                    Next
                End While
                dr.Close()
                dr = New OleDbCommand("SELECT * FROM Server ORDER BY Name", cn).ExecuteReader()
                While dr.Read()
                    NUSiteName.Items.Add(New ComboBoxItem(dr.GetString(dr.GetOrdinal("Name")), dr.GetString(dr.GetOrdinal("GUID"))))
                End While
                dr.Close()
            End Using
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error loading the Create User lists")
        End Try
        If UserID_Box.Text.Length = 0 Then UserID_Box.Text = XML.Read_XML_Value(strXMLFile, "Settings/NameFormat", "SetupID", "")
    End Sub

    ''' <summary>
    ''' Creates one user from what the pane holds. AddUser writes the name it made into the user ID
    ''' box for its log lines; the box then gets back what was typed, so that the next user is made
    ''' from the same text.
    ''' </summary>
    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        Dim strUserID As String = UserID_Box.Text
        ImportUser = False
        CreateUser.AddUser()
        UserID_Box.Text = strUserID
    End Sub

    ''' <summary>
    ''' Runs AddUser for each ticked row of the Import pane, with ImportUser set and
    ''' Current_Import_Record at that row (also the grid's current row, which AddUsertoGroups
    ''' reads). The name boxes take the row's %FIRSTNAME%, %MIDDLENAME% and %LASTNAME% columns;
    ''' AddUser reads the other marked columns itself, and a row it refuses goes to Import.err as
    ''' NextLine. After a row that raised STOP_ON_ERROR or STOP_ON_WARNING the run stops when the
    ''' Import pane's matching option is on. With logging on, AddUser adds each user's row to the
    ''' import log (Global_Variables.SL, Import.log beside the log file), which ends with the counts.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim strTyped() As String = {strFirst.Text, strMiddle.Text, strLast.Text, UserID_Box.Text}
        Dim bStopOnError As Boolean = (XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "StopOnError", "No") = "Yes")
        Dim bStopOnWarning As Boolean = (XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "StopOnWarning", "No") = "Yes")
        Dim row As DataGridViewRow
        Dim strResult As String
        Number_of_Imported_Users = 0
        USERERROR = 0
        USERWARNING = 0
        ImportUser = True
        Try
            If Logging <> Logging_Mode.None Then
                Global_Variables.SL = New StreamWriter(LOG_Path & "Import.log", True)
                Global_Variables.SL.WriteLine(SPACER)
                Global_Variables.SL.WriteLine(Today & " " & TimeOfDay & " Import: " & frmImportUsers.strImportfile.Text)
                Global_Variables.SL.WriteLine("DisplayName" & vbTab & "SamAccountName" & vbTab & "UPN" & vbTab & "Password" & vbTab & "Errors")
            End If
            For iRow As Integer = 0 To frmImportUsers.DataGridView1.Rows.Count - 1
                row = frmImportUsers.DataGridView1.Rows(iRow)
                If row.Cells(0).Value IsNot Nothing AndAlso CBool(row.Cells(0).Value) Then
                    Current_Import_Record = iRow
                    frmImportUsers.DataGridView1.CurrentCell = row.Cells(1)
                    NextLine = ""
                    For i As Integer = 1 To row.Cells.Count - 1
                        NextLine = NextLine & If(i > 1, ",", "") & CStr(row.Cells(i).Value)
                    Next
                    ' Column 0 is the tick box, so 0 means no column was marked for that name.
                    strFirst.Text = If(ColumnFirstName > 0, CStr(row.Cells(ColumnFirstName).Value), strTyped(0))
                    strMiddle.Text = If(ColumnMiddleName > 0, CStr(row.Cells(ColumnMiddleName).Value), strTyped(1))
                    strLast.Text = If(ColumnLastName > 0, CStr(row.Cells(ColumnLastName).Value), strTyped(2))
                    UserID_Box.Text = strTyped(3)
                    CreateUser.AddUser()
                    If (STOP_ON_ERROR And bStopOnError) Or (STOP_ON_WARNING And bStopOnWarning) Then Exit For
                End If
            Next
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error importing users")
        End Try
        ImportUser = False
        strFirst.Text = strTyped(0)
        strMiddle.Text = strTyped(1)
        strLast.Text = strTyped(2)
        UserID_Box.Text = strTyped(3)
        strResult = Number_of_Imported_Users & " users imported, " & USERERROR & " errors, " & USERWARNING & " warnings"
        If Global_Variables.SL IsNot Nothing Then
            Global_Variables.SL.WriteLine(Today & " " & TimeOfDay & " " & strResult)
            Global_Variables.SL.Close()
            Global_Variables.SL = Nothing
        End If
        LogFile.LOG_TAB(If(USERERROR > 0, RED, If(USERWARNING > 0, YELLOW, GREEN)), strResult)
        If frmMain.Instance IsNot Nothing Then frmMain.Instance.lbStatus.Text = strResult
    End Sub

End Class
