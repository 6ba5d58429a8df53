''' <summary>
''' Builds a user name by expanding tokens in a format string. %first%, %middle% and %last% are
''' replaced with the given names, each with an optional one-digit length and an optional #U or #L
''' case marker, and any '#' left over is then stripped. While an import runs, column header texts
''' from the import grid act as further tokens filled from the current import row, and %n%, %nn% and
''' %nnn% take the shared increment number. The three name loops must run before the '#' removal,
''' since that pass would otherwise erase the case markers. Any exception is swallowed, and the
''' function then returns Nothing.
''' </summary>
Module UserNameFormat
Public Function UserName(ByVal Formatstring As String, ByRef FirstName As String, ByRef MiddleName As String, ByRef LastName As String) As String
    ' Result holds InStr positions as a Short, so a position past 32767 overflows and lands in the
    ' Catch. The two case flags are reused by the middle and last loops too.
    Dim NumberofLetters, Middlenamelength, Lastnamelength, Result, Firstnameuppercase, FirstNameLowerCase As Short
    Dim Incnumber As String = ""
    Dim itemvalue As String = ""
    Dim items As System.Windows.Forms.DataGridViewColumn
    Dim value As String
    Dim cell As System.Windows.Forms.DataGridViewCell
    
    Try
    NumberofLetters = 0
    Middlenamelength = 0
    Lastnamelength = 0
        ' The space on each side keeps Result at 2 or more, so Mid(Formatstring, Result - 1, 1)
        ' never starts at 0. It also lets a marker at the very start pass the Result > 3 test:
        ' "#U%first%" becomes " #U%first% " with Result 4. Trim removes the padding at the end.
        Formatstring = Space(1) & Formatstring & Space(1)
        Do
            Firstnameuppercase = 0
            FirstNameLowerCase = 0
            ' vbTextCompare matches the token in any letter case, so "%FIRST%" works too. Each
            ' pass replaces the first occurrence, and the loop ends once none is left.
            Result = InStr(1, Formatstring, "%first%", vbTextCompare)

            If Result <> 0 Then
                If Result > 3 Then
                    ' The marker is searched in the three characters before the token, so it may
                    ' sit directly before it or be separated by one length digit, as in
                    ' "#U%first%" or "#U3%first%". The window is upper-cased first, so "#u" counts
                    ' as well.
                    Firstnameuppercase = InStr(1, Mid(Formatstring.ToUpper, Result - 3, 3), "#U", vbTextCompare)
                    FirstNameLowerCase = InStr(1, Mid(Formatstring.ToUpper, Result - 3, 3), "#L", vbTextCompare)
                End If

                ' Val of one character gives 0 for anything but a digit, so the prefix length is 1
                ' to 9. Any digit right before the token counts, as in "ab2%first%".
                NumberofLetters = Val(Mid(Formatstring, Result - 1, 1))
                If FirstNameLowerCase <> 0 Or Firstnameuppercase <> 0 Then
                    If NumberofLetters <> 0 Then
                        ' Only the case letter is cut here. The "#" and the digit are dropped by
                        ' the Left(..., Result - 3) splice below, or otherwise by the "#" removal
                        ' loop. Example: " #U3%first% " becomes " #3%first% ", and with FirstName
                        ' "John" it ends as " JOH ".
                        Formatstring = Left(Formatstring, Result - 3) & Right(Formatstring, Formatstring.Length - Result + 2)
                    Else
                        ' With no digit, the case letter sits right before the token: " #U%first%
                        ' " (Result 4) becomes " #%first% ".
                        Formatstring = Left(Formatstring, Result - 2) & Right(Formatstring, Formatstring.Length - Result + 1)
                    End If
                    ' The splice moved the token one place left, so its position is found again
                    ' before the later Left/Mid cuts use it.
                    Result = InStr(1, Formatstring, "%first%", vbTextCompare)
                End If

                If NumberofLetters <> 0 Then
                    If Firstnameuppercase <> 0 Then
                        ' Left(Result - 3) drops the "#" and the digit, and Left(FirstName, n)
                        ' keeps the first n letters, or the whole name when it is shorter.
                        ' Mid(Result + 7) then resumes after the seven-character token.
                        Formatstring = Left(Formatstring, Result - 3) & UCase(Left(FirstName, NumberofLetters)) & Mid(Formatstring, Result + 7, Formatstring.Length)
                    End If
                    If FirstNameLowerCase <> 0 Then
                        Formatstring = Left(Formatstring, Result - 3) & LCase(Left(FirstName, NumberofLetters)) & Mid(Formatstring, Result + 7, Formatstring.Length)
                    End If
                    If Firstnameuppercase = 0 And FirstNameLowerCase = 0 Then
                        ' Without a case marker only the digit precedes the token, so Left(Result
                        ' - 2) drops just that digit: " 2%first% " with "John" gives " Jo ".
                        Formatstring = Left(Formatstring, Result - 2) & Left(FirstName, NumberofLetters) & Mid(Formatstring, Result + 7, Formatstring.Length)
                    End If
                Else
                    ' With no prefix digit, a digit right after the token takes the last letters
                    ' instead. When both digits are present the prefix wins, and the suffix digit
                    ' stays in the text.
                    NumberofLetters = Val(Mid(Formatstring, Result + 7, 1))
                    If NumberofLetters <> 0 Then
                        If Firstnameuppercase <> 0 Then
                            ' Here the "#" sits just before the token, so Left(Result - 2) drops
                            ' it and Mid(Result + 8) skips the suffix digit: " #%first%2 " with
                            ' "John" gives " HN ".
                            Formatstring = Left(Formatstring, Result - 2) & UCase(Right(FirstName, NumberofLetters)) & Mid(Formatstring, Result + 8, Formatstring.Length)
                        End If
                        If FirstNameLowerCase <> 0 Then
                            Formatstring = Left(Formatstring, Result - 2) & LCase(Right(FirstName, NumberofLetters)) & Mid(Formatstring, Result + 8, Formatstring.Length)
                        End If
                        If Firstnameuppercase = 0 And FirstNameLowerCase = 0 Then
                            ' Left(Result - 1) keeps everything before the token: " %first%3 "
                            ' with "John" gives " ohn ".
                            Formatstring = Left(Formatstring, Result - 1) & Right(FirstName, NumberofLetters) & Mid(Formatstring, Result + 8, Formatstring.Length)
                        End If

                    Else
                        If Firstnameuppercase <> 0 Then
                            ' With a marker but no digit, Left(Result - 1) keeps the "#" and the
                            ' removal loop erases it later: " #%first% " becomes " #JOHN ", then "
                            ' JOHN ".
                            Formatstring = Left(Formatstring, Result - 1) & UCase(FirstName) & Mid(Formatstring, Result + 7, Formatstring.Length)
                        End If
                        If FirstNameLowerCase <> 0 Then
                            Formatstring = Left(Formatstring, Result - 1) & LCase(FirstName) & Mid(Formatstring, Result + 7, Formatstring.Length)
                        End If
                        If Firstnameuppercase = 0 And FirstNameLowerCase = 0 Then
                            Formatstring = Left(Formatstring, Result - 1) & FirstName & Mid(Formatstring, Result + 7, Formatstring.Length)
                        End If
                    End If
                End If
            End If

        Loop Until (Result = 0)
        ' This follows the same scheme as the %first% loop but with an eight-character token, so
        ' every offset after the token is one larger. The case flags keep their first-name names
        ' but refer to the middle-name marker here.
        Do
            Firstnameuppercase = 0
            FirstNameLowerCase = 0
            Result = InStr(1, Formatstring, "%middle%", vbTextCompare)

            If Result <> 0 Then
                If Result > 3 Then
                    Firstnameuppercase = InStr(1, Mid(Formatstring.ToUpper, Result - 3, 3), "#U", vbTextCompare)
                    FirstNameLowerCase = InStr(1, Mid(Formatstring.ToUpper, Result - 3, 3), "#L", vbTextCompare)
                End If

                Middlenamelength = Val(Mid(Formatstring, Result - 1, 1))
                If FirstNameLowerCase <> 0 Or Firstnameuppercase <> 0 Then
                    If Middlenamelength <> 0 Then
                        Formatstring = Left(Formatstring, Result - 3) & Right(Formatstring, Formatstring.Length - Result + 2)
                    Else
                        Formatstring = Left(Formatstring, Result - 2) & Right(Formatstring, Formatstring.Length - Result + 1)
                    End If
                    Result = InStr(1, Formatstring, "%middle%", vbTextCompare)

                End If

                If Middlenamelength <> 0 Then
                    If Firstnameuppercase <> 0 Then
                        Formatstring = Left(Formatstring, Result - 3) & UCase(Left(MiddleName, Middlenamelength)) & Mid(Formatstring, Result + 8, Formatstring.Length)
                    End If
                    If FirstNameLowerCase <> 0 Then
                        Formatstring = Left(Formatstring, Result - 3) & LCase(Left(MiddleName, Middlenamelength)) & Mid(Formatstring, Result + 8, Formatstring.Length)
                    End If
                    If FirstNameLowerCase = 0 And Firstnameuppercase = 0 Then
                        Formatstring = Left(Formatstring, Result - 2) & Left(MiddleName, Middlenamelength) & Mid(Formatstring, Result + 8, Formatstring.Length)
                    End If

                Else
                    ' Result + 8 is the character after "%middle%": " %middle%1 " with middle name
                    ' "Ann" gives " n ".
                    Middlenamelength = Val(Mid(Formatstring, Result + 8, 1))
                    If Middlenamelength <> 0 Then
                        If Firstnameuppercase <> 0 Then
                            Formatstring = Left(Formatstring, Result - 2) & UCase(Right(MiddleName, Middlenamelength)) & Mid(Formatstring, Result + 9, Formatstring.Length)
                        End If
                        If FirstNameLowerCase <> 0 Then
                            Formatstring = Left(Formatstring, Result - 2) & LCase(Right(MiddleName, Middlenamelength)) & Mid(Formatstring, Result + 9, Formatstring.Length)
                        End If
                        If FirstNameLowerCase = 0 And Firstnameuppercase = 0 Then
                            Formatstring = Left(Formatstring, Result - 1) & Right(MiddleName, Middlenamelength) & Mid(Formatstring, Result + 9, Formatstring.Length)
                        End If
                    Else
                        If Firstnameuppercase <> 0 Then
                            Formatstring = Left(Formatstring, Result - 1) & UCase(MiddleName) & Mid(Formatstring, Result + 8, Formatstring.Length)
                        End If
                        If FirstNameLowerCase <> 0 Then
                            Formatstring = Left(Formatstring, Result - 1) & LCase(MiddleName) & Mid(Formatstring, Result + 8, Formatstring.Length)
                        End If
                        If FirstNameLowerCase = 0 And Firstnameuppercase = 0 Then
                            Formatstring = Left(Formatstring, Result - 1) & MiddleName & Mid(Formatstring, Result + 8, Formatstring.Length)
                        End If
                    End If
                End If
            End If


        Loop Until (Result = 0)


        ' This follows the same scheme for the six-character "%last%" token, so offsets after the
        ' token are one smaller than in the %first% loop.
        Do
            Firstnameuppercase = 0
            FirstNameLowerCase = 0
            Result = InStr(1, Formatstring, "%last%", vbTextCompare)

            If Result <> 0 Then
                If Result > 3 Then
                    Firstnameuppercase = InStr(1, Mid(Formatstring.ToUpper, Result - 3, 3), "#U", vbTextCompare)
                    FirstNameLowerCase = InStr(1, Mid(Formatstring.ToUpper, Result - 3, 3), "#L", vbTextCompare)
                End If

                ' Traced example: " #L2%last% " with "Smith" sets the lower-case flag and length
                ' 2. The splice gives " #2%last% ", and the prefix branch then yields " sm ".
                Lastnamelength = Val(Mid(Formatstring, Result - 1, 1))
                If FirstNameLowerCase <> 0 Or Firstnameuppercase <> 0 Then
                    If Lastnamelength <> 0 Then
                        Formatstring = Left(Formatstring, Result - 3) & Right(Formatstring, Formatstring.Length - Result + 2)
                    Else
                        Formatstring = Left(Formatstring, Result - 2) & Right(Formatstring, Formatstring.Length - Result + 1)
                    End If
                    Result = InStr(1, Formatstring, "%last%", vbTextCompare)
                End If
                If Lastnamelength <> 0 Then
                    If Firstnameuppercase <> 0 Then
                        Formatstring = Left(Formatstring, Result - 3) & UCase(Left(LastName, Lastnamelength)) & Mid(Formatstring, Result + 6, Formatstring.Length)
                    End If
                    If FirstNameLowerCase <> 0 Then
                        Formatstring = Left(Formatstring, Result - 3) & LCase(Left(LastName, Lastnamelength)) & Mid(Formatstring, Result + 6, Formatstring.Length)
                    End If
                    If FirstNameLowerCase = 0 And Firstnameuppercase = 0 Then
                        Formatstring = Left(Formatstring, Result - 2) & Left(LastName, Lastnamelength) & Mid(Formatstring, Result + 6, Formatstring.Length)
                    End If

                Else
                    Lastnamelength = Val(Mid(Formatstring, Result + 6, 1))
                    If Lastnamelength <> 0 Then
                        If Firstnameuppercase <> 0 Then
                            Formatstring = Left(Formatstring, Result - 2) & UCase(Right(LastName, Lastnamelength)) & Mid(Formatstring, Result + 7, Formatstring.Length)
                        End If
                        If FirstNameLowerCase <> 0 Then
                            Formatstring = Left(Formatstring, Result - 2) & LCase(Right(LastName, Lastnamelength)) & Mid(Formatstring, Result + 7, Formatstring.Length)
                        End If
                        If FirstNameLowerCase = 0 And Firstnameuppercase = 0 Then
                            Formatstring = Left(Formatstring, Result - 1) & Right(LastName, Lastnamelength) & Mid(Formatstring, Result + 7, Formatstring.Length)
                        End If
                    Else
                        If Firstnameuppercase <> 0 Then
                            Formatstring = Left(Formatstring, Result - 1) & UCase(LastName) & Mid(Formatstring, Result + 6, Formatstring.Length)
                        End If
                        If FirstNameLowerCase <> 0 Then
                            Formatstring = Left(Formatstring, Result - 1) & LCase(LastName) & Mid(Formatstring, Result + 6, Formatstring.Length)
                        End If
                        If Firstnameuppercase = 0 And FirstNameLowerCase = 0 Then
                            Formatstring = Left(Formatstring, Result - 1) & LastName & Mid(Formatstring, Result + 6, Formatstring.Length)
                        End If
                    End If
                End If
            End If

        Loop Until (Result = 0)

        '''''''''''''''''''''  Remove '#' symbol  '''''''''''''''''''''''''''''''''''
        Do
            ' Every "#" is removed here, including one typed as a literal or one that came in with
            ' a name, since the names are already inserted at this point.
            Result = InStr(1, Formatstring, "#", vbTextCompare)
            If Result <> 0 Then
                Formatstring = Left(Formatstring, Result - 1) & Mid(Formatstring, Result + 1, Formatstring.Length)
            End If
        Loop Until (Result = 0)


        ' Column headers act as free-form tokens. The loop starts at index 1, so column 0 is never
        ' matched, and a header is found in any letter case.
        If Global_Variables.ImportUser = True Then
            For cnt As Integer = 1 To Global_Variables.frmImportUsers.DataGridView1.Columns.Count - 1

                ' Headers are searched in the text after name expansion, so a header that also
                ' appears inside an inserted name matches there as well.
                Result = InStr(1, Formatstring, Global_Variables.frmImportUsers.DataGridView1.Columns(cnt).HeaderText, vbTextCompare)
                If Result <> 0 Then
                    items = Global_Variables.frmImportUsers.DataGridView1.Columns.Item(cnt)

                    value = items.HeaderText
                    ' Current_Import_Record selects the grid row whose values feed this name. An
                    ' index outside the rows throws, and the Catch then makes the function return
                    ' Nothing.
                    cell = Global_Variables.frmImportUsers.DataGridView1.Rows(Current_Import_Record).Cells(cnt)
                    ' A cell the user emptied holds DBNull, which does not convert to a string; it
                    ' is taken as a cell never filled.
                    itemvalue = If(IsDBNull(cell.Value), Nothing, cell.Value)
                    Formatstring = FRString(Formatstring, value, itemvalue)
                    ' itemvalue and value are written back to the cell and header after FRString,
                    ' so whatever they hold after that call ends up in the grid. An emptied cell
                    ' therefore comes back as Nothing rather than DBNull.
                    cell.Value = itemvalue
                    items.HeaderText = value
                End If
            Next
        End If
        '############# Find Incremental number ##########################
        If Global_Variables.Inc_number = False Then
            ' The increment is loaded from the XML settings only while Global_Variables.Inc_number
            ' is False; otherwise the value already in Global_Variables.inc is used. Val turns the
            ' text into a number, giving 0 for text that does not start with digits. The counter
            ' is not advanced anywhere in this function.
            Incnumber = XML.Read_XML_Value(Global_Variables.strXMLFile, "Settings/Setup", "IncNumber", "0")
            Global_Variables.inc = Val(Incnumber)
        End If
        
        ''''''''''''''''''''''''''''''''''''''''''''''' Add inc number to username''''''''''

            Result = InStr(1, Formatstring, "%n%", vbTextCompare)
        If Result <> 0 Then
            ' The three tokens differ only in zero padding: with inc 7, %n% gives "7", %nn% "07"
            ' and %nnn% "007". A wider value is never cut, so 123 stays "123" for each. No token
            ' contains another, so the order of these checks does not matter.
            itemvalue = Global_Variables.inc.ToString("0")
            value = "%n%"
            Formatstring = FRString(Formatstring, value, itemvalue)
            ' Inc_number is set only when one of the counter tokens was actually found in the
            ' name.
            Inc_number = True
        End If
        Result = InStr(1, Formatstring, "%nn%", vbTextCompare)
        If Result <> 0 Then
            itemvalue = Global_Variables.inc.ToString("00")
            value = "%nn%"
            Formatstring = FRString(Formatstring, value, itemvalue)
            Inc_number = True
        End If
        Result = InStr(1, Formatstring, "%nnn%", vbTextCompare)
        If Result <> 0 Then
            itemvalue = Global_Variables.inc.ToString("000")
            value = "%nnn%"
            Formatstring = FRString(Formatstring, value, itemvalue)
            Inc_number = True
        End If

        ' Trim drops the padding spaces added at the start, along with any other leading or
        ' trailing spaces.
        UserName = Trim(Formatstring)

    Catch ex As Exception
        ' The message appears only in debugging mode; otherwise the error is silent. Since
        ' UserName was never assigned, the caller then gets Nothing.
        If Global_Variables.Logging = Logging_Mode.debugging Then DevComponents.DotNetBar.MessageBoxEx.Show(ex.Message, "Error In Name format")

    End Try

End Function

    
End Module
