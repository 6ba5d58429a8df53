' Handles the log window's buttons: clearing the on-screen list, deleting the log file after a
' Yes/No prompt, and opening that file in Notepad.
Imports DevComponents.DotNetBar

Public Class frmLogs
    
    Private Sub btnClearlog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearlog.Click
        LogView.Items.Clear()
    End Sub

    Private Sub btnDeleteLogFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteLogFile.Click
        Try
            RET = MessageBoxEx.Show("Are you sure you want to delete the log file ?", "Delete Log File", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If RET = DialogResult.Yes Then
                ' LOG_Path and LOG_FILE are joined directly, so LOG_Path must end with a
                ' separator; a missing file makes Kill throw, which leads to the error status
                ' below.
                Kill(LOG_Path & LOG_FILE)
                frmMain.Instance.lbStatus.Text = "Log file deleted."
                
            End If

        Catch ex As Exception
            frmMain.Instance.lbStatus.Text = "Error deleting Log file."
            If Logging = Logging_Mode.debugging Then
                MessageBoxEx.Show(ex.Message, "Error deleting log file")
            End If
        End Try

        
    End Sub

    Private Sub btnViewlog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewlog.Click
        Try
            ' The doubled quotes wrap the path in quotes, so a path containing spaces reaches
            ' Notepad as one argument.
            retval = Shell("notepad.exe """ & LOG_Path & LOG_FILE & """", AppWinStyle.NormalFocus)
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then
                MessageBoxEx.Show(ex.Message, "Error opening log file")
            End If
        End Try
    End Sub
End Class
