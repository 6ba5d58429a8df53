Imports DevComponents.DotNetBar
Imports System
Imports System.Data
Imports UAM.Global_Variables
Imports System.Data.OleDb
Imports System.ComponentModel
Imports UAM.CustomCls
Imports System.Collections.Generic

Partial Friend Class frmW2KPropertyGrid

    Public Sub Form_Load() Handles MyBase.Load
        ' Reading uses the configured provider prefix, while the save handlers build their own Jet
        ' 4.0 string, so both must reach the same UAM.mdb under DBPATH.
        Dim strProvider As String = Global_Variables.strProvider & DBPATH & "UAM.mdb;User Id=admin;Password=;"
        Dim newboolean As Boolean = False
        Dim Add As New DevComponents.DotNetBar.ButtonItem("Add", "Add")
        Add.Tooltip = "Add New Attribute"
        Add.ButtonStyle = eButtonStyle.TextOnlyAlways
        AddHandler Add.Click, AddressOf Me.button_Click
        AdvPropertyGrid1.Toolbar.Items.Add(Add)

        Dim Delete As New DevComponents.DotNetBar.ButtonItem("Delete", "Delete")
        Delete.Tooltip = "Delete selected Attribute"
        Delete.ButtonStyle = eButtonStyle.TextOnlyAlways
        AddHandler Delete.Click, AddressOf Me.button2_Click
        AdvPropertyGrid1.Toolbar.Items.Add(Delete)


        Dim strSQL As String = "SELECT * FROM W2K"
        'Establish a connection to the Access database
        Using conn As New OleDbConnection(strProvider)
            'Create a command object
            Dim comm As OleDbCommand = New OleDbCommand(strSQL, conn)
            Try
                conn.Open()


                'Create a DataReader object from the command object and 
                'retrieve the data into it
                Dim dr As OleDbDataReader = comm.ExecuteReader()

                While dr.Read()
                    ' A TYPE containing "String" but not "Oct" goes to string attributes, so
                    ' "Octet String" falls through to other attributes. A TYPE containing
                    ' "Boolean" becomes a Boolean property, and anything else is other. In every
                    ' branch a null Value becomes an empty string.
                    If dr.GetString(dr.GetOrdinal("TYPE")).Contains("String") = True And dr.GetString(dr.GetOrdinal("TYPE")).Contains("Oct") = False Then
                        If dr.IsDBNull(dr.GetOrdinal("Value")) Then
                            PGADProperties.Add(New CustomProperty(dr.GetString(dr.GetOrdinal("Attribute")), "", GetType(String), False, True, dr.GetString(dr.GetOrdinal("TYPE")), "AD String Attributes"))
                        Else
                            PGADProperties.Add(New CustomProperty(dr.GetString(dr.GetOrdinal("Attribute")), dr.GetString(dr.GetOrdinal("Value")), GetType(String), False, True, dr.GetString(dr.GetOrdinal("TYPE")), "AD String Attributes"))
                        End If

                    ElseIf dr.GetString(dr.GetOrdinal("TYPE")).Contains("Boolean") = True Then
                        If dr.IsDBNull(dr.GetOrdinal("Value")) Then
                            PGADProperties.Add(New CustomProperty(dr.GetString(dr.GetOrdinal("Attribute")), "", GetType(Boolean), False, True, dr.GetString(dr.GetOrdinal("TYPE")), "AD Boolean Attributes"))
                        Else
                            ' Only a case-insensitive "TRUE" gives True, so "true" counts while
                            ' "yes" or "1" give False. Saving writes True back as "True", which
                            ' this test reads as True again.
                            If dr.GetString(dr.GetOrdinal("Value")).ToUpper <> "TRUE" Then
                                newboolean = False
                            Else
                                newboolean = True
                            End If
                            PGADProperties.Add(New CustomProperty(dr.GetString(dr.GetOrdinal("Attribute")), newboolean, GetType(Boolean), False, True, dr.GetString(dr.GetOrdinal("TYPE")), "AD Boolean Attributes"))
                        End If
                    Else
                        If dr.IsDBNull(dr.GetOrdinal("Value")) Then
                            PGADProperties.Add(New CustomProperty(dr.GetString(dr.GetOrdinal("Attribute")), "", GetType(String), False, True, dr.GetString(dr.GetOrdinal("TYPE")), "AD Other Attributes"))
                        Else
                            PGADProperties.Add(New CustomProperty(dr.GetString(dr.GetOrdinal("Attribute")), dr.GetString(dr.GetOrdinal("Value")), GetType(String), False, True, dr.GetString(dr.GetOrdinal("TYPE")), "AD Other Attributes"))
                        End If
                    End If
                End While
                ' The reader is closed only on success, but the Using block closes the connection
                ' either way.
                dr.Close()
            Catch ex As Exception
                ' The grid still binds to the rows added before the failure, so the user is told.
                MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Loading Active Directory Properties")
            End Try
        End Using


        ' The save handlers read names and values back from this same collection, not from the
        ' grid.
        AdvPropertyGrid1.SelectedObject = UAM.Global_Variables.PGADProperties
    End Sub

    Private Sub button_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' ShowDialog blocks until frmAddADProperties closes.
        Dim AP As New frmAddADProperties()
        Me.AdvPropertyGrid1.RefreshProperties()
        AP.ShowDialog()

    End Sub

    Private Sub button2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Removal goes by the selected node's text, taken as the property name. With no node
            ' selected, the exception reaches the outer empty Catch and nothing is saved.
            If (Me.AdvPropertyGrid1.PropertyTree.SelectedNode.Text.Length <> 0) Then
                PGADProperties.Remove(Me.AdvPropertyGrid1.PropertyTree.SelectedNode.Text)
                Me.AdvPropertyGrid1.RefreshProperties()
            End If


            ' The save below runs even when nothing was removed, rewriting the table unchanged.
            Dim conn As OleDbConnection
            Try
                Dim strProvider As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBPATH & "UAM.mdb" & ";Persist Security Info=False"
                conn = New OleDbConnection(strProvider)
                conn.Open()
                ' The table is rewritten in full: all rows are deleted, then every property is
                ' inserted again, in one transaction. If an insert fails, it is never committed, so
                ' closing the connection rolls it back and the table keeps its rows.
                Dim tr As OleDbTransaction = conn.BeginTransaction()
                Dim strSQL As String = ("Delete From W2K")
                Dim comm_ As OleDbCommand = New OleDbCommand(strSQL, conn, tr)
                comm_.ExecuteNonQuery()
                comm_.Dispose()

                ' With zero properties the loop body never runs, and the commit leaves the table
                ' empty.
                For i As Short = 0 To UAM.Global_Variables.PGADProperties.ItemCount - 1
                    ' OleDb binds ? placeholders by position, so the three parameters must stay in
                    ' the table's column order. Concatenating with "" turns a Nothing field into
                    ' an empty string.
                    Dim com_ As OleDbCommand = New OleDbCommand("INSERT INTO W2K Values (?, ?, ?);", conn, tr)
                    com_.Parameters.AddWithValue("?", UAM.Global_Variables.PGADProperties(i).TAG & "")
                    com_.Parameters.AddWithValue("?", UAM.Global_Variables.PGADProperties(i).Name & "")
                    com_.Parameters.AddWithValue("?", UAM.Global_Variables.PGADProperties(i).Value & "")
                    com_.ExecuteNonQuery()
                    com_.Dispose()
                Next
                tr.Commit()
                UAM.frmMain.Instance.lbStatus.Text = "Changes Saved..."
            Catch ex As Exception
                MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Updating Active Directory Properties")
            End Try
            conn.Close()

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Every single edit rewrites the whole W2K table, using the same delete-then-insert
    ''' transaction as the Delete button.
    ''' </summary>
    Private Sub AdvPropertyGrid1_PropertyValueChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Handles AdvPropertyGrid1.PropertyValueChanged
        Dim conn As OleDbConnection
        Try
            Dim strProvider As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBPATH & "UAM.mdb" & ";Persist Security Info=False"
            conn = New OleDbConnection(strProvider)
            conn.Open()
            Dim tr As OleDbTransaction = conn.BeginTransaction()
            Dim strSQL As String = ("Delete From W2K")
            Dim comm_ As OleDbCommand = New OleDbCommand(strSQL, conn, tr)
            comm_.ExecuteNonQuery()
            comm_.Dispose()

            ' A Boolean value of True is stored here as the text "True", which Form_Load later
            ' reads back as True.
            For i As Short = 0 To UAM.Global_Variables.PGADProperties.ItemCount - 1
                Dim com_ As OleDbCommand = New OleDbCommand("INSERT INTO W2K Values (?, ?, ?);", conn, tr)
                com_.Parameters.AddWithValue("?", UAM.Global_Variables.PGADProperties(i).TAG & "")
                com_.Parameters.AddWithValue("?", UAM.Global_Variables.PGADProperties(i).Name & "")
                com_.Parameters.AddWithValue("?", UAM.Global_Variables.PGADProperties(i).Value & "")
                com_.ExecuteNonQuery()
                com_.Dispose()
            Next
            tr.Commit()
            ' The main form's status text changes only after Commit has succeeded.
            UAM.frmMain.Instance.lbStatus.Text = "Changes Saved..."
        Catch ex As Exception
            MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Updating Active Directory Properties")
        End Try
        conn.Close()
    End Sub


End Class
