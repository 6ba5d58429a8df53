' Fills the template property grid from the UAM.mdb Access database for one template or
' account-type GUID. LoadTemplate reads the matching record and pushes each path, share, drive and
' script column into the shared PGTemplateProperties collection through SetPGValue. It then
' replaces every property in the "Variables" category with the rows from TemplateVariables for the
' same GUID. The grid's Tag keeps the GUID on show, and RefreshProperties is called last so the
' grid redraws from the updated collection.
Imports DevComponents.DotNetBar
Imports System.Data.OleDb
Module LoadTemplates

    ''' <summary>
    ''' Master chooses the Templates table, otherwise AccountTypes. The same column names are read
    ''' from either table, so a column missing from the chosen table makes GetOrdinal throw and the
    ''' outer Catch reports it.
    ''' </summary>
    Public Sub LoadTemplate(ByRef TemplateGUID As String, ByVal Master As Boolean)
        Dim strVariableValue As String = ""
        Dim iCount As Integer = 0
        Dim cmdString As String
        Dim cn As OleDbConnection
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        If Master = True Then
            frmTemplateProperty_Grid.TemplatePropertyGrid1.Text = "Template"
            cmdString = "SELECT * FROM Templates Where GUID=?;"

        Else
            frmTemplateProperty_Grid.TemplatePropertyGrid1.Text = "AccountType"
            cmdString = "SELECT * FROM AccountTypes Where GUID=?;"
        End If
        cn = New OleDbConnection(strProvider & DBPATH & "UAM.mdb;User Id=admin;Password=;")

        Try
            cmd = New OleDbCommand(cmdString, cn)
            ' OleDb binds '?' markers by position, not by the @GUID name. A Nothing GUID is sent
            ' as an empty string instead.
            cmd.Parameters.AddWithValue("@GUID", If(TemplateGUID, ""))
            cn.Open()
            dr = cmd.ExecuteReader()

            ' If no row matches, this body never runs. The fixed values and variables already in
            ' the grid are then left as they were, while Tag below still switches to the new GUID.
            While dr.Read()

                ' Each column below follows the same pattern: a DBNull sets the grid property to
                ' Nothing, otherwise the text is trimmed. GetString throws if a column is not
                ' text, which ends the whole load in the outer Catch.
                If Not dr.IsDBNull(dr.GetOrdinal("Profilepath")) Then
                    SetPGValue("Profile Path", dr.GetString(dr.GetOrdinal("Profilepath")).Trim)
                Else : SetPGValue("Profile Path", Nothing)
                End If
                If Not dr.IsDBNull(dr.GetOrdinal("Shareprofile")) Then
                    SetPGValue("Profile Share", dr.GetString(dr.GetOrdinal("Shareprofile")).Trim)
                Else : SetPGValue("Profile Share", Nothing)
                End If


                If Not dr.IsDBNull(dr.GetOrdinal("ADUC_Profile")) Then
                    SetPGValue("ADUC - Profile Path", dr.GetString(dr.GetOrdinal("ADUC_Profile")).Trim)
                Else : SetPGValue("ADUC - Profile Path", Nothing)
                End If


                If Not dr.IsDBNull(dr.GetOrdinal("ProfilepathV2")) Then
                    SetPGValue("Profile Path .VX", dr.GetString(dr.GetOrdinal("ProfilepathV2")).Trim)
                Else : SetPGValue("Profile Path .VX", Nothing)
                End If
                If Not dr.IsDBNull(dr.GetOrdinal("HomePath")) Then
                    SetPGValue("Home Path", dr.GetString(dr.GetOrdinal("HomePath")).Trim)
                Else : SetPGValue("Home Path", Nothing)
                End If
                If Not dr.IsDBNull(dr.GetOrdinal("ADUC_HOME")) Then
                    SetPGValue("ADUC - Home Folder", dr.GetString(dr.GetOrdinal("ADUC_HOME")).Trim)
                Else : SetPGValue("ADUC - Home Folder", Nothing)
                End If

                If Not dr.IsDBNull(dr.GetOrdinal("ShareHome")) Then
                    SetPGValue("Home Share", dr.GetString(dr.GetOrdinal("ShareHome")).Trim)
                Else : SetPGValue("Home Share", Nothing)
                End If
                If Not dr.IsDBNull(dr.GetOrdinal("HomeDirDrive")) Then
                    SetPGValue("Drive Letter", dr.GetString(dr.GetOrdinal("HomeDirDrive")).Trim)
                Else : SetPGValue("Drive Letter", Nothing)
                End If

                If Not dr.IsDBNull(dr.GetOrdinal("HomeSharePoint")) Then
                    SetPGValue("Home Share Point", dr.GetString(dr.GetOrdinal("HomeSharePoint")).Trim)
                Else : SetPGValue("Home Share Point", Nothing)
                End If

                If Not dr.IsDBNull(dr.GetOrdinal("ProfileSharePoint")) Then
                    SetPGValue("Profile Share Point", dr.GetString(dr.GetOrdinal("ProfileSharePoint")).Trim)
                Else : SetPGValue("Profile Share Point", Nothing)
                End If
                If Not dr.IsDBNull(dr.GetOrdinal("LoginScript")) Then
                    SetPGValue("Logon Script", dr.GetString(dr.GetOrdinal("LoginScript")).Trim)
                Else : SetPGValue("Logon Script", Nothing)
                End If


                ' Clear all template variables
                Try
                    Dim iIndex As Integer = 0
                    ' Walks from the last index down so that removing an item does not shift the
                    ' indices still to be visited. Going forward would skip the item that follows
                    ' each removed one.
                    For iIndex = PGTemplateProperties.ItemCount - 1 To 0 Step -1
                        If PGTemplateProperties.Item(iIndex).Category = "Variables" Then

                            PGTemplateProperties.Remove(PGTemplateProperties.Item(iIndex).Name)
                        End If
                    Next

                Catch ex As Exception
                    If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error clearing Template variables")
                End Try

                cmdString = "SELECT * FROM TemplateVariables Where GUID=?;"
                ' Runs on the same open connection while dr is still open, with its own positional
                ' GUID parameter. A failure here is caught locally, so the fixed values already
                ' set are kept.
                Dim cmd2 = New OleDbCommand(cmdString, cn)
                cmd2.Parameters.AddWithValue("@GUID", If(TemplateGUID, ""))
                Dim dr2 As OleDbDataReader
                Try
                    dr2 = cmd2.ExecuteReader()
                    While dr2.Read()
                        ' A null value becomes an empty string so each variable still appears in
                        ' the grid. The attribute column is read without a null check and becomes
                        ' the property name.
                        If dr2.IsDBNull(dr2.GetOrdinal("Template_Variables_Value")) Then
                            strVariableValue = ""
                        Else
                            strVariableValue = dr2.GetString(dr2.GetOrdinal("Template_Variables_Value"))

                        End If
                        ' The last argument puts the property in the "Variables" category, which
                        ' is what the clearing loop above matches on when the next template is
                        ' loaded.
                        PGTemplateProperties.Add(New CustomCls.CustomProperty(dr2.GetString(dr2.GetOrdinal("Template_Variables_Attribute")), strVariableValue, GetType(System.String), False, True, "Template Variable", "Variables"))

                    End While
                    dr2.Close()

                Catch ex As Exception
                    If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error reading template variables")
                End Try

            End While
            dr.Close()
            frmTemplateProperty_Grid.TemplatePropertyGrid1.Tag = TemplateGUID ' store the guid for the template currently displayed in the Property Grid
            frmTemplateProperty_Grid.TemplatePropertyGrid1.RefreshProperties()

        Catch ex As Exception
            ' Any failure in the main query or in reading the fixed columns lands here. The status
            ' bar names the database folder, and the exception text is shown only in debugging
            ' logging mode.
            frmMain.Instance.lbStatus.Text = "Error with " & DBPATH
            Beep()
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error loading Templates")
        Finally
            ' cn is created before the Try, so it is always set here, and disposing it also
            ' releases the connection if an exception left it open.
            If Not cn Is Nothing Then cn.Dispose()
        End Try

    End Sub



    ''' <summary>
    ''' Set the valueof a given property in the PG
    ''' </summary>
    ''' <param name="PGName">Property Name to set</param>
    ''' <param name="strvalue">Value to assign</param>
    ''' <remarks></remarks>
    Private Sub SetPGValue(ByVal PGName As String, ByVal strvalue As String)

        Try
            Dim icount As Integer = 0
            ' Linear search by display name. Only the first property named PGName is set, and if
            ' none has that name the call does nothing, so a renamed grid property silently stops
            ' receiving its column.
            For icount = 0 To PGTemplateProperties.ItemCount - 1
                If PGTemplateProperties.Item(icount).Name = PGName Then
                    PGTemplateProperties.Item(icount).Value = strvalue
                    Exit For
                End If
            Next
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error Settings Template Value")
        End Try

    End Sub

End Module
