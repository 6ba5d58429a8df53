' Loads one server (site) record from the Server table of UAM.mdb into the site property form.
' Loadsite looks the row up by GUID, stores that GUID in AdvPropertyGrid1.Tag and copies the
' Exchange and file-server columns into frmSiteProperty.PGProperties. It then calls
' RefreshPropertyValues so the grid shows them. The Exchange version is stored as a number and
' turned into a display name through the XML settings file.
Imports System.Data.OleDb
Imports DevComponents.DotNetBar
Module Loadsitedb

    Public Sub Loadsite(ByRef SiteGUID As String)
        Dim cmdString As String
        Dim ExversionNO As Integer = 0
        Dim cn As OleDbConnection
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim site As String = ""
        Dim strExversion As String

        site = SiteGUID

        ' RET receives WriteLog's success flag, and the entry is written only in debugging logging
        ' mode.
        If Logging = Logging_Mode.debugging Then RET = WriteLog("Loading Site GUID:" & site)
        cmdString = "SELECT * FROM Server Where GUID=?"
        cn = New OleDbConnection(strProvider & DBPATH & "UAM.mdb;User Id=admin;Password=;")

        Try
            cmd = New OleDbCommand(cmdString, cn)
            cmd.Parameters.AddWithValue("@GUID", If(site, ""))
            cn.Open()
            dr = cmd.ExecuteReader()
            While dr.Read()
                ' Exit Sub inside the Try still runs Finally, so the connection is disposed. None
                ' of the properties are changed, though, and the grid is not refreshed.
                If Not dr.IsDBNull(dr.GetOrdinal("GUID")) Then
                    frmSiteProperty.AdvPropertyGrid1.Tag = dr.GetString(dr.GetOrdinal("GUID"))

                Else

                    MessageBoxEx.Show("Cannot find Server infor for " & SiteGUID, "Error loading Server properties")
                    Exit Sub

                End If

                If Not dr.IsDBNull(dr.GetOrdinal("EX_VERSION")) Then
                    ' EX_VERSION must be a 32-bit integer for GetInt32. For example, 2 looks up
                    ' the Name attribute at Settings/PowerShell/ExVersions/version2, with Nothing
                    ' passed as the fallback.
                    ExversionNO = dr.GetInt32(dr.GetOrdinal("EX_VERSION"))
                    strExversion = Read_XML_Value(strXMLFile, "Settings/PowerShell/ExVersions/version" & ExversionNO, "Name", Nothing)
                    frmSiteProperty.PGProperties.ExchangeVersion = strExversion
                Else : frmSiteProperty.PGProperties.ExchangeVersion = Nothing
                End If


                ' Text columns are trimmed with VB's Trim. A DBNull sets the property to Nothing,
                ' so a value from a previously loaded site is not left behind.
                If dr.IsDBNull(dr.GetOrdinal("Exchsvr")) Then
                    frmSiteProperty.PGProperties.ExchangeServer = Nothing
                Else


                    frmSiteProperty.PGProperties.ExchangeServer = Trim(dr.GetString(dr.GetOrdinal("Exchsvr")))
                End If

                If dr.IsDBNull(dr.GetOrdinal("ExchOrg")) Then
                    frmSiteProperty.PGProperties.ExchangeOrg = Nothing
                Else

                    frmSiteProperty.PGProperties.ExchangeOrg = Trim(dr.GetString(dr.GetOrdinal("ExchOrg")))
                End If

                If dr.IsDBNull(dr.GetOrdinal("Exchsite")) Then
                    frmSiteProperty.PGProperties.ExchangeGroup = Nothing
                Else


                    frmSiteProperty.PGProperties.ExchangeGroup = Trim(dr.GetString(dr.GetOrdinal("Exchsite")))
                End If


                If dr.IsDBNull(dr.GetOrdinal("ExchStore")) Then
                    frmSiteProperty.PGProperties.ExchangeStore = Nothing
                Else


                    frmSiteProperty.PGProperties.ExchangeStore = Trim(dr.GetString(dr.GetOrdinal("ExchStore")))
                End If

                If dr.IsDBNull(dr.GetOrdinal("NTSRV")) Then
                    frmSiteProperty.PGProperties.HomeServer = Nothing
                Else


                    frmSiteProperty.PGProperties.HomeServer = Trim(dr.GetString(dr.GetOrdinal("NTSRV")))
                End If

                ' The null check uses "profileServer" and the read uses "ProfileServer".
                ' GetOrdinal falls back to a case-insensitive match, so both name the same column.
                If dr.IsDBNull(dr.GetOrdinal("profileServer")) Then
                    frmSiteProperty.PGProperties.ProfileServer = Nothing
                Else


                    frmSiteProperty.PGProperties.ProfileServer = Trim(dr.GetString(dr.GetOrdinal("ProfileServer")))
                End If

            End While
            ' With no matching row the loop never runs, so neither Tag nor the properties change
            ' before the refresh.
            dr.Close()
            frmSiteProperty.AdvPropertyGrid1.RefreshPropertyValues()
        Catch ex As Exception

            ' Errors from the query, GetInt32 or the XML lookup end here, and the message box
            ' appears only in debugging mode.
            frmMain.Instance.lbStatus.Text = "Error with " & DBPATH
            Beep()
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error Loading Server properties.")
        Finally
            If Not cn Is Nothing Then cn.Dispose()
        End Try

    End Sub


End Module
