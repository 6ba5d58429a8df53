' Deletes every child account type under one parent template, along with its groups and template
' variables, then drops the matching nodes from two on-screen trees. DeleteAccountTypes reads all
' child GUIDs first and releases that connection. It then passes each delete to SQLQuery, which
' opens a fresh connection for every statement. A failure in SQLQuery comes back as a rethrown
' exception, which DeleteAccountTypes turns into a False result.
Imports DevComponents.DotNetBar

Module DeleteAccountType
    ''' <summary>
    ''' Deletes Account Types by template guid
    ''' </summary>
    Public Function DeleteAccountTypes(ByVal TEMPLATEGUID As String) As Boolean
        Dim LOGFILE As IO.StreamWriter = Nothing
        Try
            LOGFILE = New IO.StreamWriter(LOG_Path & LOG_FILE, True)
            Dim SQL As String = ""
            ' Only direct children are matched on ParentGuid, and the parent row itself is not
            ' deleted here.
            Dim SQLCmd As String = "SELECT * FROM AccountTypes WHERE ParentGuid=?"
            Dim _accountTypes As New List(Of String)
            Dim guid As String = ""
            Dim sConnectionString As String = strProvider & DBPATH & "UAM.mdb;User Id=admin;Password=;"
            Using SQLCon As New OleDb.OleDbConnection(sConnectionString)
                Dim SQLComm As New OleDb.OleDbCommand(SQLCmd, SQLCon)
                ' A Nothing guid is sent as an empty string, and OleDb binds by position, so the
                ' name only labels the single placeholder.
                SQLComm.Parameters.AddWithValue("@ParentGuid", If(TEMPLATEGUID, ""))
                SQLCon.Open()
                Dim DR As OleDb.OleDbDataReader = SQLComm.ExecuteReader
                While DR.Read
                    _accountTypes.Add(DR.GetString(DR.GetOrdinal("GUID")))
                End While
            End Using
            ' The child list is complete before any delete runs, so the reader's connection is
            ' already closed when SQLQuery opens its own.
            If _accountTypes.Count > 0 Then
                For Each at As String In _accountTypes
                    guid = at
                    ' Dependent rows go before the AccountTypes row. Each statement commits alone,
                    ' so with children A and B, a failure on B's TemplateVariables delete leaves A
                    ' gone, B's groups gone and B's row kept, and the function returns False.
                    SQL = "Delete from Groups Where Template_GUID=?"
                    SQLQuery(SQL, guid)
                    SQL = "Delete from TemplateVariables Where GUID=?"
                    SQLQuery(SQL, guid)
                    SQL = "Delete from AccountTypes Where GUID=?"
                    SQLQuery(SQL, guid)

                    '/Remove Template From Create User Template Select
                    For i As Integer = 0 To frmCreateUser.CUTemplates.AdvTree.Nodes.Count - 1
                        ' Tag is compared late-bound as a string, and only children of a parent
                        ' tagged TEMPLATEGUID are searched.
                        If frmCreateUser.CUTemplates.AdvTree.Nodes(i).Tag = TEMPLATEGUID Then
                            For y As Integer = 0 To frmCreateUser.CUTemplates.AdvTree.Nodes(i).Nodes.Count - 1
                                If frmCreateUser.CUTemplates.AdvTree.Nodes(i).Nodes(y).Tag = guid Then
                                    '/Remove Template GUI
                                    frmCreateUser.CUTemplates.AdvTree.Nodes(i).Nodes(y).Remove()
                                    ' Exit For is required because the bound was fixed before
                                    ' Remove shifted the nodes, so going on would index past the
                                    ' end.
                                    Exit For
                                End If
                            Next
                        End If
                    Next

                    For i As Integer = 0 To frmAccountType.AdvTree1.Nodes.Count - 1
                        If frmAccountType.AdvTree1.Nodes(i).Tag = TEMPLATEGUID Then
                            For y As Integer = 0 To frmAccountType.AdvTree1.Nodes(i).Nodes.Count - 1
                                If frmAccountType.AdvTree1.Nodes(i).Nodes(y).Tag = guid Then
                                    '/Remove Template From Search Box
                                    frmAccountType.AdvTree1.Nodes(i).Nodes(y).Remove()
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                Next
            End If
            LOGFILE.Close()
            Return True
        Catch ex As Exception
            ' Callers learn of a failure only through the False return.
            MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error deleting AccountType")
            If LOGFILE IsNot Nothing Then LOGFILE.Close()
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Runs one parameterised statement on its own connection. On failure it shows a message and
    ''' rethrows, so the caller deletes nothing more and returns False.
    ''' </summary>
    Private Sub SQLQuery(ByVal SQL As String, ByVal GUID As String)
        Try
            Dim sConnectionString As String = strProvider & DBPATH & "UAM.mdb;User Id=admin;Password=;"
            Using SQLCon As New OleDb.OleDbConnection(sConnectionString)
                SQLCon.Open()
                Dim SQLComm As New OleDb.OleDbCommand(SQL, SQLCon)
                SQLComm.Parameters.AddWithValue("@GUID", If(GUID, ""))
                SQLComm.ExecuteNonQuery()
                SQLComm.Dispose()
                SQLCon.Close()
            End Using
        Catch ex As Exception
            MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error Running SQL cmd")
            Throw
        End Try
    End Sub
End Module
