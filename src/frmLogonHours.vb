Imports System.Data.OleDb
Imports DevComponents.DotNetBar

''' <summary>
''' Edits the logon hours of the template or account type shown in the template grid (its Tag
''' holds the GUID, its Text picks the table as in frmTemplatePropertyGrid): one toggle for each
''' hour of the week, Sunday first, in local time. The LogonHours column keeps them as 168
''' characters of 0 and 1, which LogonHoursTimeZone turns into the 21 bytes of Logon_Time.
''' </summary>
Public Class frmLogonHours

    Private Hours(167) As CheckBox

    Private Function TableName() As String
        If frmTemplateProperty_Grid.TemplatePropertyGrid1.Text = "Template" Then Return "Templates"
        Return "AccountTypes"
    End Function

    ''' <summary>
    ''' Builds the 7 x 24 grid from the saved hours; with none saved every hour is allowed, as in
    ''' the directory's default.
    ''' </summary>
    Private Sub frmLogonHours_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strHours As String = ""
        Dim TemplateGUID As String = frmTemplateProperty_Grid.TemplatePropertyGrid1.Tag
        Try
            Using cn As New OleDbConnection(strProvider & DBPATH & "UAM.mdb;User Id=admin;Password=;")
                Dim cmd As New OleDbCommand("SELECT * FROM " & TableName() & " Where GUID=?", cn)
                cmd.Parameters.AddWithValue("@GUID", If(TemplateGUID, ""))
                cn.Open()
                Dim dr As OleDbDataReader = cmd.ExecuteReader()
                While dr.Read()
                    If Not dr.IsDBNull(dr.GetOrdinal("LogonHours")) Then strHours = Trim(dr.GetString(dr.GetOrdinal("LogonHours")))
                End While
                dr.Close()
            End Using
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error reading Logon Hours")
        End Try
        If strHours.Length <> 168 Then strHours = New String("1"c, 168)

        For iHour As Integer = 0 To 23
            Dim lbl As New Label
            lbl.Text = CStr(iHour)
            lbl.Location = New Point(80 + iHour * 20, 8)
            lbl.Size = New Size(20, 16)
            Me.Controls.Add(lbl)
        Next
        For iDay As Integer = 0 To 6
            Dim lbl As New Label
            lbl.Text = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DayNames(iDay)
            lbl.Location = New Point(8, 28 + iDay * 20)
            lbl.Size = New Size(72, 16)
            Me.Controls.Add(lbl)
            For iHour As Integer = 0 To 23
                Dim chk As New CheckBox
                chk.Location = New Point(80 + iHour * 20, 26 + iDay * 20)
                chk.Size = New Size(18, 18)
                chk.Checked = strHours.Substring(iDay * 24 + iHour, 1) = "1"
                Hours(iDay * 24 + iHour) = chk
                Me.Controls.Add(chk)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Sets Logon_Time and saves the hours to the LogonHours column of the template shown.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim strHours As String = ""
        For Each chk As CheckBox In Hours
            strHours &= If(chk.Checked, "1", "0")
        Next
        Logon_Time = LogonHoursTimeZone(strHours)
        Dim TemplateGUID As String = frmTemplateProperty_Grid.TemplatePropertyGrid1.Tag
        Try
            If String.IsNullOrEmpty(TemplateGUID) Then
                frmMain.Instance.lbStatus.Text = "Select Template First"
            Else
                Using cn As New OleDbConnection(strProvider & DBPATH & "UAM.mdb;Persist Security Info=False")
                    Dim cmd As New OleDbCommand("Update " & TableName() & " SET LogonHours=? Where GUID=?", cn)
                    cmd.Parameters.AddWithValue("@Value", strHours)
                    cmd.Parameters.AddWithValue("@GUID", TemplateGUID)
                    cn.Open()
                    cmd.ExecuteNonQuery()
                End Using
            End If
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Error updating Template")
        End Try
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
