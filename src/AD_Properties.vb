' Applies one Active Directory attribute change to a single user entry and reports the outcome to
' an optional log file and to the tab log. The form supplies the property name, its syntax and the
' new value. Change_AD opens the log and the entry, then passes both to SET_USER_PROPERTY, which
' builds the value and commits it. READ_AD_PROPERTY handles the "#AD" copy case. The module-level
' AnyErrors flag is reset and set by SET_USER_PROPERTY and read by Change_AD afterwards, so that
' call must come before the flag is checked.
Imports DevComponents.DotNetBar
Imports System.IO

Module AD_Properties
    Private ADCount As Int16
    ''' <summary>
    ''' Cleared at the start of each SET_USER_PROPERTY call and set only in its catch, so it
    ''' reflects the latest call alone.
    ''' </summary>
    Private AnyErrors As Boolean
    ''' <summary>
    ''' Returns False when the change fails; the outcome also goes to the tab log. The wait cursor
    ''' is restored on both paths.
    ''' </summary>
    Public Function Change_AD(ByVal USR As String) As Boolean
        frmMultiUser.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim Copy_AD As Boolean = False
        Dim userEntry As DirectoryServices.DirectoryEntry = Nothing
        Dim PropCount As Integer
        Dim FileWriter As StreamWriter = Nothing

        Try

            ' Opened in append mode, so each run adds to the same file; it stays Nothing when
            ' logging is off, and every later write checks the same logging setting.
            If Global_Variables.Logging <> Logging_Mode.None Then FileWriter = New StreamWriter(LOG_Path & LOG_FILE, True)

            If Global_Variables.Import_AD_Property = False Then
                If Global_Variables.Logging <> Logging_Mode.None Then FileWriter.WriteLine("**************************************************************")
                If Global_Variables.Logging <> Logging_Mode.None Then FileWriter.WriteLine(Today & " " & TimeOfDay & " User:" & Environ("USERNAME"))
                If Not String.IsNullOrEmpty(frmMultiUser.AD_Change.Text) Then
                    ' The length check stops Substring from throwing on text shorter than three
                    ' characters; ToUpper makes "#ad" match too.
                    If frmMultiUser.AD_Change.Text.Length >= 3 AndAlso frmMultiUser.AD_Change.Text.Substring(0, 3).ToUpper = "#AD" Then
                        Copy_AD = True
                        If Global_Variables.Logging <> Logging_Mode.None Then FileWriter.WriteLine(Today & " " & TimeOfDay & " Copying AD Properties")
                    End If
                End If
            End If

            userEntry = New DirectoryServices.DirectoryEntry(USR)

            ' The Boolean result goes to the global RET, while the outcome reported below comes
            ' from AnyErrors.
            Global_Variables.RET = SET_USER_PROPERTY(userEntry, FileWriter, PropCount)

            If Global_Variables.Logging <> Logging_Mode.None Then FileWriter.Close()

            ' In import mode no tab-log line is written here, but the return value below still
            ' reflects AnyErrors.
            If Global_Variables.Import_AD_Property = False Then
                If AnyErrors = False Then
                    ' Substring(3) drops the first three characters of the entry's relative name,
                    ' so "CN=jsmith" is shown as "jsmith".
                    LogFile.LOG_TAB("GREEN", " AD Property changed for " & userEntry.Name.Substring(3))
                    Change_AD = True
                Else
                    LogFile.LOG_TAB("YELLOW", " AD Property changed for " & userEntry.Name.Substring(3) & " - had errors")
                    Change_AD = False
                End If
            End If

            userEntry.Dispose()
            frmMultiUser.Cursor = System.Windows.Forms.Cursors.Default
            ' Returned in both modes; when not importing it matches the Change_AD value set above.
            Return Not AnyErrors

        Catch ex As Exception
            If Global_Variables.Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message() & " - " & ex.Source, "Error with Attributes")
            frmMultiUser.Cursor = System.Windows.Forms.Cursors.Default
            Beep()
            ' userEntry is still Nothing if the constructor threw.
            If Not IsNothing(userEntry) Then userEntry.Dispose()
            ' FileWriter is still Nothing if opening the log threw.
            If Not IsNothing(FileWriter) Then FileWriter.Close()
            Return False
        End Try

    End Function

    Private Function READ_AD_PROPERTY(ByVal strProperty As String, ByRef objUser As DirectoryServices.DirectoryEntry, ByVal sw As StreamWriter) As String
        Dim strProp As String = ""
        Dim i As Int16
        Dim j As Int16

        ' i and j are the positions of the first and second double quotes; for #AD "mail" the text
        ' between them, mail, is the property that is read.
        i = InStr(1, strProperty, Chr(34), CompareMethod.Text)
        j = InStr(i + 1, strProperty, Chr(34), CompareMethod.Text)

        Try
            ' With no quotes or only one, the computed length is negative, so Mid throws and the
            ' catch returns Nothing.
            strProperty = Mid(strProperty, i + 1, (j - i) - 1)

            ' A property with no value gives a Nothing Value, so ToString throws and the "not
            ' found" branch logs it.
            strProp = objUser.Properties(strProperty).Value.ToString
            READ_AD_PROPERTY = strProp

            If Global_Variables.Logging <> Logging_Mode.None Then sw.WriteLine(Today & " " & TimeOfDay & " Reading property: '" & strProperty & "' for " & objUser.Name.Substring(3) & " :" & strProp)
        Catch ex As Exception
            READ_AD_PROPERTY = Nothing
            If Global_Variables.Logging <> Logging_Mode.None Then sw.WriteLine(Today & " " & TimeOfDay & " Reading property: '" & strProperty & "' for " & objUser.Name.Substring(3) & " - Property not found")
        End Try

        Return READ_AD_PROPERTY

    End Function
    Private Function SET_USER_PROPERTY(ByRef oUser As System.DirectoryServices.DirectoryEntry, ByVal sw As StreamWriter, ByRef i As Integer) As Boolean
        Dim FoundAnEntry As Boolean
        Dim arrByte() As Byte
        Dim Val As String
        Dim j As Int16
        Dim Values As Object = Nothing

        Val = ""
        AnyErrors = False
        SET_USER_PROPERTY = True

        Try
            ' In import mode the global AD_Property becomes the box text, so the rest of the
            ' method handles it like typed input.
            If Global_Variables.Import_AD_Property Then frmMultiUser.AD_Change.Text = AD_Property

            If Global_Variables.Logging = Logging_Mode.debugging Then sw.WriteLine(Today & " " & TimeOfDay & " AD_property = " & frmMultiUser.AD_Change.Text)

            ' Placeholders are filled first. A "#AD" entry then replaces Val entirely with the
            ' copied value. The box's text goes in parentheses, as a copy: FRString changes its
            ' first argument, which would write this user's value back into the box.
            Val = FRString((frmMultiUser.AD_Change.Text), "%UserName%", oUser.Name.Substring(3))

            'Check if any other variables being used which can be replaced by AD variables
            Val = FRString(Val, "%SamAccountName%", oUser.Properties("SAMAccountName").Value)

            ' A "#AD" entry discards the placeholder result: the quoted property name is read from
            ' the box text, and a failed read leaves Val as Nothing.
            If Not String.IsNullOrEmpty(frmMultiUser.AD_Change.Text) Then
                If frmMultiUser.AD_Change.Text.Length >= 3 AndAlso frmMultiUser.AD_Change.Text.Substring(0, 3).ToUpper = "#AD" Then
                    Val = READ_AD_PROPERTY(frmMultiUser.AD_Change.Text, oUser, sw)
                    FoundAnEntry = True
                Else
                    FoundAnEntry = False
                End If
            Else
                FoundAnEntry = False
            End If

            If Global_Variables.Logging = Logging_Mode.debugging Then sw.WriteLine(Today & " " & TimeOfDay & " Change Text = " & Val)

            ' An empty box clears every value of the named property rather than writing an empty
            ' string.
            If frmMultiUser.AD_Change.Text.Length = 0 Then
                oUser.Properties(frmMultiUser.AD_Properties.Text).Clear()
                oUser.CommitChanges()
                If Global_Variables.Logging <> Logging_Mode.None Then sw.WriteLine(Today & " " & TimeOfDay & " Change property:'" & frmMultiUser.AD_Properties.Text & "' to '<not set>' for " & oUser.Name.Substring(3))
            Else
                ' Nothing and "" compare equal here, so a failed #AD read or an empty result
                ' writes nothing and is not counted as an error.
                If Val <> vbNullString Then
                    ' Append adds Val as one more value of a multi-valued property, but only while
                    ' the Replace control is enabled; otherwise the property's value is replaced.
                    If frmMultiUser.AD_Append.Checked = True And frmMultiUser.AD_Replace.Enabled = True Then
                        oUser.Properties(frmMultiUser.AD_Properties.Text).Add(Val)
                    Else
                        If frmMultiUser.Syntax.Text = "OctetString" Then
                            arrByte = Nothing
                            ' For OctetString, Val is a comma list of byte numbers, e.g. "1,2,255"
                            ' gives the three bytes 1, 2 and 255; a piece that is not a number
                            ' from 0 to 255 throws and is caught below.
                            Values = Val.Split(",")
                            ReDim arrByte(UBound(Values))

                            For j = 0 To UBound(Values)
                                arrByte(j) = Values(j)
                            Next
                            oUser.Properties(frmMultiUser.AD_Properties.Text).Value = arrByte
                        Else
                            If frmMultiUser.Syntax.Text = "Boolean" Then
                                ' CBool accepts "True" or "False" in any case, or a number, where
                                ' non-zero is True; any other text throws.
                                oUser.Properties(frmMultiUser.AD_Properties.Text).Value = CBool(Val)
                            Else
                                oUser.Properties(frmMultiUser.AD_Properties.Text).Value = Val
                            End If
                        End If
                    End If
                    ' Nothing reaches the directory until this commit; the Add and Value
                    ' assignments above only stage the change.
                    oUser.CommitChanges()
                    If Global_Variables.Logging <> Logging_Mode.None Then sw.WriteLine(Today & " " & TimeOfDay & " Change property:'" & frmMultiUser.AD_Properties.Text & "' to '" & Val & "' for " & oUser.Name.Substring(3))
                End If
            End If
            Return True
        Catch ex As Exception
            ' Any failure, from reading SAMAccountName to the commit, lands here and marks the run
            ' as having errors for Change_AD.
            AnyErrors = True
            If Global_Variables.Logging <> Logging_Mode.None Then sw.WriteLine(Today & " " & TimeOfDay & " Error changing property:'" & frmMultiUser.AD_Properties.Text & "' to '" & Val & "' for " & oUser.Name.Substring(3))
            If Global_Variables.Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message() & " - " & ex.Source, "Error Changing Attributes")
            Return False
        End Try

    End Function

End Module
