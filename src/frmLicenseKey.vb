' Lets the user enter a licence name, key and copy count, saves them to the XML settings file and
' checks them through the main form. OK validates the name, stores the key with its copy count
' appended after a hyphen, and asks frmMain.Instance.Check_License for a result. It then sets the
' shared Licensed flag, the main window title and the License column of the System table in
' UAM.mdb. Load reads the stored values back and splits the key at its first hyphen.
Imports System.Data.OleDb
Imports DevComponents.DotNetBar
Public Class frmLicenseKey
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim KEY_UAM As String = ""
        Dim Number_of_Copies_Licensed As String = ""
        Try
            Temp_String = Trim$(UsersName.Text)
            KEY_UAM = UCase$(Trim$(KEY.Text)) & "-" & Number_of_Copies.Text

            ' A trimmed name of fewer than 6 characters is rejected, and Exit Try skips all saving
            ' and checking.
            If Temp_String.Length < 6 Then
                MessageBoxEx.Show("Name Must contain more than 6 chrs")
                Exit Try
            End If
            Write_XML_Value(strXMLFile, "Settings/Setup", "License", KEY_UAM)
            Write_XML_Value(strXMLFile, "Settings/Setup", "LicenseName", Temp_String)
            KEY_UAM = Strings.Left(KEY_UAM, KEY_UAM.Length - 4)
            Number_of_Copies_Licensed = Val(Number_of_Copies.Text)
            Temp_String = Nothing
            ' The check uses the untrimmed name and the key as typed, not the upper-cased value
            ' that was saved.
            Temp_String = frmMain.Instance.Check_License(UsersName.Text, KEY.Text, Number_of_Copies_Licensed)
            LICENSEDATE.Text = Temp_String
            Dim constring As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBPATH & "UAM.mdb;Persist Security Info=False"
            Dim sqlquery As String
            Dim License_Value As String
            Dim conDatabase As OleDbConnection
            Dim Cmd As OleDbCommand
            ' Any result other than "INVALID KEY", in any letter case, counts as licensed and
            ' clears the Timed flag.
            If Temp_String.ToUpper <> "INVALID KEY" Then
                ' The statement has no WHERE clause, so every row of System gets the value. OleDb
                ' fills the ? placeholder by position, so the parameter name is not used.
                sqlquery = "UPDATE System SET License = ?;"
                License_Value = UsersName.Text
                Licensed = True
                Timed = False
                frmMain.Instance.Text = "User Account Manager - " & UsersName.Text()
            Else
                Licensed = False
                sqlquery = "UPDATE System SET License = ?;"
                License_Value = "Unregistered Version"
                frmMain.Instance.Text = "User Account Manager - Unregistered Version."
            End If
            conDatabase = New OleDbConnection(constring)
            conDatabase.Open()
            Cmd = New OleDbCommand(sqlquery, conDatabase)
            Cmd.Parameters.AddWithValue("@License", License_Value)
            Cmd.ExecuteNonQuery()
            Cmd.Dispose()
            conDatabase.Close()

        Catch ex As Exception
            ' Outside debugging mode a failure is silent, and anything saved before it stays
            ' saved.
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message & " - " & ex.Source)

        End Try

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub
    Private Sub frmLicenseKey_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            lic_key = Read_XML_Value(strXMLFile, "Settings/Setup", "License", Nothing)
            Name_key = Read_XML_Value(strXMLFile, "Settings/Setup", "LicenseName", Nothing)

            ' This reverses the "KEY-copies" form saved by OK. For example, "ABCD-5" gives a = 5,
            ' so copies becomes "5" and the key becomes "ABCD". With no hyphen, the whole value
            ' stays as the key.
            Dim a As Int16 = InStr(1, lic_key, "-", CompareMethod.Text)
            If a <> 0 Then
                Number_of_Copies.Text = Mid(lic_key, a + 1, lic_key.Length - a)
                lic_key = Strings.Left(lic_key, a - 1)
            End If
            UsersName.Text = Name_key
            KEY.Text = lic_key
            Temp_String = Nothing
            Temp_String = frmMain.Instance.Check_License(UsersName.Text, KEY.Text, Number_of_Copies.Text)
            LICENSEDATE.Text = Temp_String

        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error Loading license form")

        End Try

    End Sub


    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' The address is handed to the shell, which opens it with the default handler.
            Process.Start("www.licensing-vendor.example")
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error launching web site")

        End Try

    End Sub
End Class
