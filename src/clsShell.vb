''' <summary>
''' Runs the commands that Settings.xml names under RunCommands (BatchFileCreate,
''' BatchFileDelete).
''' </summary>
Public Class clsShell

    ''' <summary>
    ''' Starts Command, a program followed by its arguments (the program in double quotes when its
    ''' path holds spaces), and waits for it to end when Wait is True. WindowStyle 0 hides its window,
    ''' as Hide_cmd says. Gives back the process ID, or 0 when the command could not be started.
    ''' </summary>
    Public Function Spawn(ByVal Command As String, ByVal Wait As Boolean, ByVal WindowStyle As Short) As Integer
        Dim strProgram As String = Trim(Command)
        Dim strArgs As String = ""
        Dim iSplit As Integer
        Try
            If strProgram.StartsWith(Chr(34)) Then
                iSplit = strProgram.IndexOf(Chr(34), 1)
                strArgs = strProgram.Substring(iSplit + 1).Trim
                strProgram = strProgram.Substring(1, iSplit - 1)
            ElseIf strProgram.Contains(" ") Then
                iSplit = strProgram.IndexOf(" ")
                strArgs = strProgram.Substring(iSplit + 1)
                strProgram = strProgram.Substring(0, iSplit)
            End If
            Dim psi As New ProcessStartInfo(strProgram, strArgs)
            psi.UseShellExecute = False
            psi.CreateNoWindow = (WindowStyle = 0)
            Using p As Process = Process.Start(psi)
                If Wait Then p.WaitForExit()
                Return p.Id
            End Using
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error running " & Command)
            Return 0
        End Try
    End Function

End Class
