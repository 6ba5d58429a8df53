Imports DevComponents.DotNetBar

Module PowerShell_Cmds
    ''' <summary>
    ''' Runs PSCMD inside a remote PowerShell session on EXSERVER and returns True only when the
    ''' command leaves the $UAMError error variable unset. Every failure path returns False,
    ''' including exceptions and a session or snap-in that cannot be set up.
    ''' </summary>
    Public Function Exchange_PS(ByRef EXSERVER As String, ByRef User As String, ByRef PSCMD As String, ByRef sw As System.IO.StreamWriter, _
                                ByRef PSDEBUG As Boolean, ByRef EXVersion As Short) As Boolean

        Dim swPS As System.IO.StreamWriter
        Dim strPSOutput As String = ""
        ' The connect command and snap-in name are read from the settings node for this Exchange
        ' version, e.g. EXVersion 2 reads "Settings/PowerShell/ExVersions/version2". Appending "
        ' -EV UAMError" uses PowerShell's ErrorVariable parameter so that any error lands in
        ' $UAMError.
        Dim strConnectServer As String = XML.Read_XML_Value(strXMLFile, "Settings/PowerShell/ExVersions/version" & EXVersion, "ConnectString", Nothing) & " -EV UAMError"
        ' %EXServer% in the configured connect string is the placeholder for the target server
        ' name.
        strConnectServer = Find_Replace_String.FRString(strConnectServer, "%EXServer%", EXSERVER)
        Dim strLoadSnapin As String = XML.Read_XML_Value(strXMLFile, "Settings/PowerShell/ExVersions/version" & EXVersion, "PSSnapin", Nothing) & " -EV UAMError"

        Exchange_PS = False
        Try
            If Logging = Logging_Mode.debugging Then sw.WriteLine(Today & " " & TimeOfDay & " PowerShell: " & EXSERVER & "," & User & "," & _
                                                        strLoadSnapin & "," & PSDEBUG)
            If PSDEBUG Then
                ' The debug log is opened for appending only when PSDEBUG is set, which is why
                ' every later use of swPS sits behind a PSDEBUG check.
                swPS = My.Computer.FileSystem.OpenTextFileWriter(LOG_Path & "PowerShell.log", True)
                swPS.WriteLine("**************************************************************")
                swPS.WriteLine(Today & " " & TimeOfDay & " User: " & Environ("USERNAME"))
                swPS.WriteLine("**************************************************************")
            End If

            'Create Remote PowerShell Session
            If Not objPS.Eval("Get-PSSession -ComputerName " & EXSERVER) Then
                If Logging = Logging_Mode.debugging Then sw.WriteLine(Today & " " & TimeOfDay & " Connect Server: " & strConnectServer)
                ' This is reached only when no session to this server exists yet, so repeated
                ' calls reuse an existing session instead of connecting again.
                strPSOutput = objPS.RunScript(strConnectServer)
                'confirm Session is made
                If Not objPS.Eval("Get-PSSession -ComputerName " & EXSERVER) Then
                    If Logging <> Logging_Mode.None Then sw.WriteLine(Today & " " & TimeOfDay & " Unable to init Remote Powershell session on " & EXSERVER)
                    If PSDEBUG Then
                        ' No session exists at this point, so $UAMError is read in the local
                        ' runspace rather than through $PS_Session.
                        If objPS.Eval("Invoke-Command -ScriptBlock{$UAMError}") Then swPS.Write(objPS.RunScript("Invoke-Command -ScriptBlock{$UAMError}").ToString)
                        swPS.Close()
                        swPS.Dispose()
                    End If
                    ' Leaving here keeps the False return value set before the Try.
                    Exit Function
                End If
            End If
            If Logging = Logging_Mode.debugging Then sw.WriteLine(Today & " " & TimeOfDay & " Checking snapin " & strLoadSnapin)
            'Confirm Snapin is loaded
            If Not objPS.Eval("Invoke-Command -Session $PS_Session -ScriptBlock{Get-PSSnapin -Name " & strLoadSnapin & "}") Then
                ' The snap-in is added inside the remote session and then checked again. All later
                ' commands address $PS_Session, so the configured connect string has to leave the
                ' session in that variable.
                If Logging = Logging_Mode.debugging Then sw.WriteLine(Today & " " & TimeOfDay & " Load Snapin " & strLoadSnapin)
                strPSOutput = objPS.RunScript("Invoke-Command -Session $PS_Session -ScriptBlock{Add-pssnapin -Name " & strLoadSnapin & "}")
                'confirm Snapin is loaded
                If Not objPS.Eval("Invoke-Command -Session $PS_Session -ScriptBlock{Get-PSSnapin -Name " & strLoadSnapin & "}") Then
                    If Logging <> Logging_Mode.None Then sw.WriteLine(Today & " " & TimeOfDay & " Unable to Load Snapin " & strLoadSnapin)
                    If PSDEBUG Then
                        If objPS.Eval("Invoke-Command -Session $PS_Session -ScriptBlock{$UAMError}") Then swPS.Write(objPS.RunScript("Invoke-Command -Session $PS_Session -ScriptBlock{$UAMError}").ToString)
                        swPS.Close()
                        swPS.Dispose()
                    End If
                    Exit Function
                Else
                    If Logging = Logging_Mode.debugging Then sw.WriteLine(Today & " " & TimeOfDay & " Snapin has been loaded: " & strLoadSnapin)
                End If
            Else
                If Logging = Logging_Mode.debugging Then sw.WriteLine(Today & " " & TimeOfDay & " Snapin is already loaded: " & strLoadSnapin)
            End If

            'Enable Mailbox
            If Logging = Logging_Mode.debugging Then sw.WriteLine(Today & " " & TimeOfDay & " Executing Powershell Command:" & PSCMD)
            ' PSCMD is wrapped so that -EV UAMError applies within the remote script block. The
            ' error variable therefore lives in the remote session, and the check below reads it
            ' through $PS_Session.
            strPSOutput = objPS.RunScript("Invoke-Command -Session $PS_Session -ScriptBlock{" & PSCMD & " -EV UAMError}")
            If Not objPS.Eval("Invoke-Command -Session $PS_Session -ScriptBlock{$UAMError}") Then
                ' On success the command's own output goes to the debug log; the Else branch logs
                ' the captured error text instead.
                If PSDEBUG Then swPS.Write(strPSOutput & vbCrLf)
                Exchange_PS = True
            Else
                If PSDEBUG Then swPS.Write(objPS.RunScript("Invoke-Command -Session $PS_Session -ScriptBlock{$UAMError}").ToString & vbCrLf)
            End If
            If PSDEBUG Then
                swPS.Close()
                swPS.Dispose()
            End If
        Catch ex As Exception
            ' swPS is still Nothing if opening the PowerShell log threw.
            If PSDEBUG And Not IsNothing(swPS) Then
                swPS.Close()
                swPS.Dispose()
            End If
            ' Exceptions are shown to the user rather than rethrown, and the function returns
            ' False.
            MessageBoxEx.Show("PowerShell Error:" & vbCrLf & ex.Message, "Error Runinng Powershell CMD")
        End Try
    End Function

End Module
