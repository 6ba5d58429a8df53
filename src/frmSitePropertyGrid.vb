' Shows a clsServers object in a property grid, sorted alphabetically, and writes each edited
' property back to its column in the Server table of the UAM.mdb database. The grid's Tag must
' hold the selected server's GUID; without it, nothing is saved. Each edit opens its own
' connection, runs one UPDATE and reports the outcome.
Imports DevComponents.DotNetBar

Friend Class frmSitePropertyGrid
    Public PGProperties As New clsServers

    Public Sub Form_Load() Handles Me.Load

        AdvPropertyGrid1.PropertySort = DevComponents.DotNetBar.ePropertySort.Alphabetical
        ' The grid edits PGProperties in place, so the change handler reads new values from it.
        AdvPropertyGrid1.SelectedObject = PGProperties
    End Sub

    Private Sub AdvPropertyGrid1_PropertyValueChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles AdvPropertyGrid1.PropertyValueChanged

        Dim ServerGUID As String = Trim(AdvPropertyGrid1.Tag)
        Dim strUpSQL As String
        Dim strField As String
        Dim strValue As String

        Dim strMessage As String = ""
        Dim iX As Integer = 0
        Dim iXI As Integer = 0
        Dim sZXML As String = ""

        If ServerGUID.Length = 0 Then
            frmMain.lbStatus.Text = "Select Server First"
            Exit Sub
        End If
        Dim strConnString As String = strProvider & DBPATH & "UAM.mdb" & ";Persist Security Info=False"
        Dim conn As New OleDb.OleDbConnection(strConnString)

        Try
            conn.Open()
            'get the value by the name e.propertyname as string 
            Select Case e.PropertyName.ToUpper
                Case "EXCHANGEVERSION"
                    strField = "EX_VERSION"
                    ' The version is stored as its index among the version0 to version20 Name
                    ' entries in the XML settings. If version3 matches, 3 is saved; if none match,
                    ' iXI stays 0.
                    For iX = 0 To 20
                        sZXML = XML.Read_XML_Value(strXMLFile, "Settings/PowerShell/ExVersions/version" & iX, "Name", Nothing)
                        If sZXML = PGProperties.ExchangeVersion Then
                            iXI = iX
                            Exit For
                        End If
                    Next
                    strValue = iXI
                Case "HOMESERVER"
                    strField = "NTSRV"
                    strValue = PGProperties.HomeServer
                Case "PROFILESERVER"
                    strField = "PROFILESERVER"
                    strValue = PGProperties.ProfileServer
                Case "EXCHANGESERVER"
                    strField = "Exchsvr"
                    strValue = PGProperties.ExchangeServer
                Case "EXCHANGEORG"
                    strField = "ExchOrg"
                    strValue = PGProperties.ExchangeOrg
                Case "EXCHANGESTORE"
                    strField = "Exchstore"
                    strValue = PGProperties.ExchangeStore
                Case "EXCHANGEGROUP"
                    strField = "Exchsite"
                    strValue = PGProperties.ExchangeGroup

            End Select

            ' Properties not handled above leave strField as Nothing, which compares equal to an
            ' empty string, so no update runs.
            If Not strField = "" Then
                ' Only the column name comes from the fixed list above. The value and the GUID are
                ' positional OleDb parameters, and they must be added in the order of the ? marks.
                strUpSQL = "Update Server SET " & strField & "=? Where GUID=?"
                Dim cmd As New OleDb.OleDbCommand(strUpSQL, conn)
                ' A Nothing value is stored as an empty string.
                cmd.Parameters.AddWithValue("@Value", If(strValue, ""))
                cmd.Parameters.AddWithValue("@GUID", ServerGUID)

                cmd.ExecuteNonQuery() : cmd.Dispose()

                conn.Close()
                frmMain.lbStatus.Text = "Changes Saved..."
            Else
                'value has no equal
                conn.Close()
                Exit Sub
            End If
        Catch ex As Exception
            ' A failure closes the connection and shows the message, and the status text is left
            ' unchanged.
            conn.Close()
            MessageBoxEx.Show(ex.Message & " - " & ex.Source)
        End Try

    End Sub

End Class
