Module LogFile
    ''' <summary>
    ''' Appends a three-line entry (separator, user, message) to LOG_Path &amp; LOG_FILE. It returns
    ''' False instead of throwing when the write fails.
    ''' </summary>
    Function WriteLog(ByVal msg As String) As Boolean
        Dim log As IO.StreamWriter = Nothing
        Try
            ' The two values are joined directly, so LOG_Path must end with a path separator.
            log = New IO.StreamWriter(LOG_Path & LOG_FILE, True)

            log.WriteLine("**************************************************************")
            log.WriteLine(Today & " " & TimeOfDay & " User:" & Environ("USERNAME"))
            log.WriteLine(Today & " " & TimeOfDay & " " & msg)
            log.Close()
            Return True
        Catch
            If Not log Is Nothing Then log.Dispose()
            Return False
        End Try

    End Function

    Function WriteErrorLog(ByVal msg As String) As Boolean
        ' The default is DBPATH. "APPPATH" in any letter case is replaced by the application
        ' folder and a separator, and the value is then joined directly to Import.err.
        Dim Log_FILE_path As String = Read_XML_Value(strXMLFile, "Settings/Preferences", "ErrorLogFilePath", DBPATH)
        Dim log As IO.StreamWriter = Nothing
        Try
            If Log_FILE_path.ToUpper = "APPPATH" Then Log_FILE_path = My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar
            log = New IO.StreamWriter(Log_FILE_path & "Import.err", True)

            log.WriteLine(msg)
            log.Close()
            Return True
        Catch
            If Not log Is Nothing Then log.Dispose()
            Return False
        End Try

    End Function

    'Description : Function to add text to the log view
    'Parameters : Icon = Color of the triangle turn over icon
    '             Text = Entry Text
    Function LOG_TAB(ByVal Icon As String, ByVal Text As String) As Boolean 'log to the report tab with the specified icon
        Try
            frmLog.LogView.Items.Add(Today & " " & TimeOfDay & ": " & Text, Icon)
            frmLog.LogView.Items.Item(frmLog.LogView.Items.Count - 1).EnsureVisible()
            'made it so the application wouldn't pop up a window every time a red error was added, 'annoys user and slows biz down. 
            If Icon = "RED" Then Beep()
            Return True

        Catch
            Return False
        End Try

    End Function


End Module
