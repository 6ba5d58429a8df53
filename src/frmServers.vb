Imports System.Data.OleDb
Imports DevComponents.DotNetBar

''' <summary>
''' The Sites pane: one item for each Server row, keyed by its GUID (the item's Name). Choosing
''' one loads it into the site property grid (Loadsitedb.Loadsite).
''' </summary>
Public Class frmServers

    ''' <summary>
    ''' Fills the list from the Server table; the start calls it once DBPATH is set.
    ''' </summary>
    Public Sub LoadServers()
        ServerList.Items.Clear()
        Try
            Using cn As New OleDbConnection(strProvider & DBPATH & "UAM.mdb;User Id=admin;Password=;")
                Dim cmd As New OleDbCommand("SELECT * FROM Server", cn)
                cn.Open()
                Dim dr As OleDbDataReader = cmd.ExecuteReader()
                While dr.Read()
                    ServerList.Items.Add(dr.GetString(dr.GetOrdinal("GUID")), dr.GetString(dr.GetOrdinal("Name")), -1)
                End While
                dr.Close()
            End Using
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error loading Servers")
        End Try
    End Sub

    Private Sub ServerList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ServerList.SelectedIndexChanged
        ' The list also raises this when the old item is deselected, with nothing selected.
        If ServerList.SelectedItems.Count = 0 Then Exit Sub
        Loadsitedb.Loadsite(ServerList.SelectedItems(0).Name)
    End Sub

End Class
