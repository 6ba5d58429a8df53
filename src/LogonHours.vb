Imports DevComponents.DotNetBar
Module LogonHours

    ''' <summary>
    ''' Converts a 168-character weekly hour string into 21 bytes. A wrong length, a null string or
    ''' a character other than 0 or 1 gives all 21 bytes set to 255.
    ''' </summary>
    Public Function LogonHoursTimeZone(ByVal Logon_Time As String) As Byte()
        Dim aByteArray As Byte()
        Dim ByteValue As Byte
        Dim iCount, t As Integer
        Dim BYTESVaule As Byte()
        Dim strTrimmed As String
        Dim Binarystr, TempStr As String
        Dim charsToStrip(2) As Char
        'need opposite adjustment from the timezone difference.
        Dim currentTimeZone As TimeZoneInfo
        Dim offset As TimeSpan
        Dim hour As Integer

        currentTimeZone = TimeZoneInfo.Local
        ' BaseUtcOffset leaves out daylight saving, so the shift is the same all year.
        offset = currentTimeZone.BaseUtcOffset

        charsToStrip(0) = ","
        charsToStrip(1) = "."
        charsToStrip(2) = " "
        aByteArray = New Byte(0 To 20) {}
        BYTESVaule = New Byte(0 To 20) {}
        Binarystr = ""
        TempStr = ""
        ' Minutes are dropped, so an offset of +5:30 shifts by 5 hours.
        hour = offset.Hours
        For t = 0 To 20
            BYTESVaule(t) = 255
        Next
        ' The sign is inverted here. An offset of +2 rotates the string left by 2 characters, and
        ' -5 rotates it right by 5.
        If hour > 0 Then
            hour = hour * -1
        Else : hour = Math.Abs(hour)
        End If


        Try
            strTrimmed = Logon_Time.Trim(charsToStrip)
            If strTrimmed.Length <> 168 Then

                Return BYTESVaule
            End If
            ' adjust for timezone coversion
            'causeing problem in Iceland need to know the direction of the offset 
            If hour > 0 Then 'if server is east of UTC need to move the logonhours back in the string array
                TempStr = strTrimmed.Substring(0, strTrimmed.Length - hour)
                Dim tempstr2 As String = strTrimmed.Substring(strTrimmed.Length - hour)
                strTrimmed = tempstr2 + TempStr
            End If

            If hour < 0 Then 'if server is west of UTC Move the Logon Hours forward in the string array
                TempStr = strTrimmed.Substring(0, 0 - hour)
                Dim tempstr2 As String = strTrimmed.Substring(0 - hour)
                strTrimmed = tempstr2 + TempStr

            End If

            For iCount = 0 To 20
                ' Each 8-character chunk is reversed before parsing as base 2, so its first
                ' character becomes the lowest bit: "10000000" gives 1.
                Binarystr = strTrimmed.Substring(8 * iCount, 8)
                TempStr = ""
                For t = 0 To 7
                    TempStr = Binarystr.Substring(t, 1) & TempStr
                Next

                ByteValue = System.Convert.ToByte(TempStr, 2)
                BYTESVaule(iCount) = ByteValue
            Next
            Return BYTESVaule


        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error Converting Logon hours")
            For iCount = 0 To 20
                BYTESVaule(iCount) = 255
            Next
            Return BYTESVaule
        End Try

    End Function

End Module
