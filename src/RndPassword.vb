Imports DevComponents.DotNetBar

Module RndPassword
    ''' <summary>
    ''' One shared cryptographic generator feeds every SecureRnd call in this module.
    ''' </summary>
    Private ReadOnly RandomSource As New System.Security.Cryptography.RNGCryptoServiceProvider()

    ''' <summary>
    ''' Builds a password of PASSWORD_LENGTH characters by picking a character class and then a
    ''' character from it, and rejects and regenerates the whole password until enough classes
    ''' appear. With Complex False only lowercase and uppercase letters are added; with Complex
    ''' True, digits and the range 33–46 (! through .) are added too. A length of 0 returns an empty
    ''' string at once.
    ''' </summary>
    Public Function GeneratePassword(ByRef PASSWORD_LENGTH As Short, ByRef Complex As Boolean) As String
        'convert numbers to ascii-values
        '---------------------------------------------------------
        Dim PASSWORD_CHARS_NUMERIC_LOW As Short = 48 ' 0
        Dim PASSWORD_CHARS_NUMERIC_HIGH As Short = 57 ' 9
        Dim PASSWORD_CHARS_ALPHA_UCASE_LOW As Short = 65 ' A
        Dim PASSWORD_CHARS_ALPHA_UCASE_HIGH As Short = 90 ' Z
        Dim PASSWORD_CHARS_ALPHA_LCASE_LOW As Short = 97 ' a
        Dim PASSWORD_CHARS_ALPHA_LCASE_HIGH As Short = 122 ' z
        Dim PASSWORD_CHARS_SPECIAL_LOW As Short = 33 ' !
        Dim PASSWORD_CHARS_SPECIAL_HIGH As Short = 46 ' .
        '---------------------------------------------------------
        Dim mycounter As Short
        Dim myrandom As Short
        GeneratePassword = ""
        mycounter = 0
        Dim OUT_COMPLEXITY_LEVEL As Short
        Dim OUT_HAS_CAPS As Short = 0
        Dim OUT_HAS_SMALL As Short = 0
        Dim OUT_HAS_NUMBERS As Short = 0
        Dim OUT_HAS_SPECIAL As Short = 0
        Try
            PASSWORD_LENGTH = PASSWORD_LENGTH 'amount of chars in password
            ' An iteration may add nothing. When a special or digit branch is picked while Complex
            ' is False, the counter stays put and the loop draws again.
            Do Until mycounter = PASSWORD_LENGTH
                ' SecureRnd returns a value in [0,1), so Int(9 * r + 2) lies in 2..10; e.g. r =
                ' 0.05 gives Int(2.45) = 2, which selects a special character. Each ElseIf draws
                ' fresh values for its own comparisons instead of reusing this one.
                If Int((9 * SecureRnd()) + 2) <= 2 Then
                    If Complex Then
                        ' Maps r onto the inclusive range LOW..HIGH. For the special range the
                        ' width is 46 - 33 + 1 = 14, so r = 0.5 gives Int(7 + 33) = 40, the
                        ' character "(".
                        myrandom = Int(((PASSWORD_CHARS_SPECIAL_HIGH - PASSWORD_CHARS_SPECIAL_LOW) + 1) * SecureRnd() + PASSWORD_CHARS_SPECIAL_LOW)
                        GeneratePassword = GeneratePassword & Chr(myrandom)
                        mycounter = mycounter + 1
                    End If
                ElseIf Int((9 * SecureRnd()) + 2) > 2 And Int((9 * SecureRnd()) + 2) <= 5 Then
                    myrandom = Int(((PASSWORD_CHARS_ALPHA_LCASE_HIGH - PASSWORD_CHARS_ALPHA_LCASE_LOW) + 1) * SecureRnd() + PASSWORD_CHARS_ALPHA_LCASE_LOW)
                    GeneratePassword = GeneratePassword & Chr(myrandom)
                    mycounter = mycounter + 1
                ElseIf Int((9 * SecureRnd()) + 2) > 5 And Int((9 * SecureRnd()) + 2) <= 7 Then
                    myrandom = Int(((PASSWORD_CHARS_ALPHA_UCASE_HIGH - PASSWORD_CHARS_ALPHA_UCASE_LOW) + 1) * SecureRnd() + PASSWORD_CHARS_ALPHA_UCASE_LOW)
                    GeneratePassword = GeneratePassword & Chr(myrandom)
                    mycounter = mycounter + 1
                Else
                    If Complex Then
                        myrandom = Int(((PASSWORD_CHARS_NUMERIC_HIGH - PASSWORD_CHARS_NUMERIC_LOW) + 1) * SecureRnd() + PASSWORD_CHARS_NUMERIC_LOW)
                        GeneratePassword = GeneratePassword & Chr(myrandom)
                        mycounter = mycounter + 1
                    End If
                End If
                'counting characters 
                If mycounter = PASSWORD_LENGTH Then
                    ' Once the password is full, each character is put into at most one of four
                    ' classes, using the same ASCII bounds as the ranges above.
                    Dim charIndex As Short
                    For charIndex = 1 To PASSWORD_LENGTH
                        If (Asc(Mid(GeneratePassword, charIndex, 1)) > 64 And Asc(Mid(GeneratePassword, charIndex, 1)) < 91) Then 'CAPS
                            OUT_HAS_CAPS = 1
                        ElseIf (Asc(Mid(GeneratePassword, charIndex, 1)) > 96 And Asc(Mid(GeneratePassword, charIndex, 1)) < 123) Then 'SMALL
                            OUT_HAS_SMALL = 1
                        ElseIf (Asc(Mid(GeneratePassword, charIndex, 1)) > 47 And Asc(Mid(GeneratePassword, charIndex, 1)) < 58) Then 'NUMBER
                            OUT_HAS_NUMBERS = 1
                        ElseIf (Asc(Mid(GeneratePassword, charIndex, 1)) > 32 And Asc(Mid(GeneratePassword, charIndex, 1)) < 47) Then 'SPECIAL
                            OUT_HAS_SPECIAL = 1
                        End If
                    Next
                    If Complex Then
                        ' Each flag is 0 or 1, so the level is the number of distinct classes
                        ' present, from 0 to 4.
                        OUT_COMPLEXITY_LEVEL = OUT_HAS_CAPS + OUT_HAS_SMALL + OUT_HAS_NUMBERS + OUT_HAS_SPECIAL 'calculate pswd's "coplexity" level
                    Else
                        ' Non-complex passwords are forced to level 4 so they are never rejected.
                        OUT_COMPLEXITY_LEVEL = 4
                    End If
                    ' The required level is capped by the length. For example, a 2-character
                    ' complex password needs only 2 classes, while an 8-character one needs 3.
                    If OUT_COMPLEXITY_LEVEL < Math.Min(3, PASSWORD_LENGTH) Then 'if fewer than 3 kinds (or than a shorter length) then do it again!
                        ' Clearing the text, all four flags and the counter restarts generation
                        ' from nothing.
                        GeneratePassword = ""
                        OUT_HAS_SPECIAL = 0
                        OUT_HAS_NUMBERS = 0
                        OUT_HAS_SMALL = 0
                        OUT_HAS_CAPS = 0
                        mycounter = 0
                    End If
                End If
            Loop
        Catch ex As Exception
            ' On an exception the partial string built so far is returned, and the message is
            ' shown only in debugging mode.
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error Generating Rnd password")
        End Try
    End Function

    Private Function SecureRnd() As Single
        Dim RandomBytes(3) As Byte
        RandomSource.GetBytes(RandomBytes)
        ' Keeps the top 24 bits of a random 32-bit value and divides by 2^24, giving a value from
        ' 0 up to but not including 1; e.g. 8388608 / 16777216 = 0.5.
        Return CSng((BitConverter.ToUInt32(RandomBytes, 0) >> 8) / 16777216.0)
    End Function
End Module
