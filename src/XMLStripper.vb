''' <summary>
''' strips markup of xml text
''' </summary>
Friend Module XMLStripper
    ''' <summary>
    ''' Keeps text between tags and the values of "content" and "text" attributes, with whitespace
    ''' collapsed.
    ''' </summary>
    Public Function StripMarkup(ByVal p_MarkupText As String) As String
        Dim lInMarkup As Boolean
        Dim lStatement As String = ""
        Dim lContent As String = ""
        Dim lAttribute As String = ""
        Dim lValue As String = ""
        Dim lLen As Integer
        Dim lResult As String = ""
        Dim lValueTerm As String = ""
        Dim i, iLast As Integer
        Dim lIndex As Integer
        Dim lTemp As String

        lResult = ""
        lTemp = ""

        'strip out double spaces, tabs and CrLfs
        p_MarkupText = Replace(p_MarkupText, vbTab, " ")
        p_MarkupText = Replace(p_MarkupText, vbCrLf, " ")
        ' Repeats until the length stops changing, because one pass only halves a run of spaces:
        ' four spaces become two, then one.
        Do
            lLen = p_MarkupText.Length
            p_MarkupText = Replace(p_MarkupText, "  ", " ")
        Loop While p_MarkupText.Length <> lLen

        For i = 1 To p_MarkupText.Length
            lStatement = Mid(p_MarkupText, i, 1)
            Select Case lStatement
                Case "<" 'start of markup
                    lTemp &= lStatement
                    lInMarkup = True
                Case ">" 'end of markup
                    lTemp &= lStatement
                    lInMarkup = False
                    lContent = Trim(lContent)
                    ' Text reaches the result only when a ">" is met, each piece followed by one
                    ' space.
                    If lContent.Length > 0 Then
                        lResult &= lContent & " "
                        lContent = ""
                    End If
                Case "/" 'ending attribute maybe
                    ' Inside a tag the slash stays in the tag text, so "<linebreak/>" is recognised.
                    If lInMarkup Then lTemp &= lStatement Else lContent &= lStatement
                Case "=" 'attribute = value start
                    If lInMarkup Then
                        'find attribute name
                        iLast = i
                        ' Walks back over the space before "=", so "size = 'x'" still yields the
                        ' name "size".
                        Do
                            iLast -= 1
                            lIndex = InStrRev(p_MarkupText, " ", iLast)
                        Loop While lIndex = iLast
                        If lIndex > 0 Then lAttribute = RTrim(Mid(p_MarkupText, lIndex + 1, i - lIndex - 1))
                    Else
                        lContent &= lStatement
                    End If
                Case "'", """" 'attribute value
                    If lInMarkup Then
                        lIndex = InStr(i + 1, p_MarkupText, lStatement)
                        lValueTerm = LCase(lAttribute)
                        If lValueTerm = "content" OrElse lValueTerm = "text" Then
                            If lIndex > 0 Then
                                lContent &= Mid(p_MarkupText, i + 1, lIndex - i - 1)
                                lAttribute = ""
                            End If
                        End If
                        ' Jumps to the closing quote so the characters of the quoted value are not
                        ' scanned as markup. Without a closing quote the scan goes on after this one.
                        If lIndex > 0 Then i = lIndex
                    Else
                        lContent &= lStatement
                    End If
                Case Else
                    If Not lInMarkup Then
                        If lTemp.Length <> 0 Then
                            lTemp = LCase(Replace(lTemp, " ", ""))
                            If lTemp = "<linebreak/>" Then
                                lContent &= vbCrLf
                            End If
                            lTemp = ""
                        End If
                        lContent &= lStatement
                    Else
                        lTemp &= lStatement
                    End If
            End Select
        Next i

        Return ReverseEntities(RTrim(lResult))
    End Function

    Private Function ReverseEntities(ByVal p_Text As String) As String
        Dim lPosStart As Integer
        Dim lPosEnd As Integer
        Dim lValue As String = ""
        Dim lHex As Boolean
        Dim lLen As Integer
        Dim i As Integer
        Dim lChar As String
        Dim lNotHex As Boolean
        Dim lCode As Integer

        Do
            lPosStart = InStr(lPosStart + 1, p_Text, "&#")
            If lPosStart > 0 Then
                lPosEnd = InStr(lPosStart, p_Text, ";")
                If lPosEnd > 0 Then
                    'found an entity
                    lValue = Mid(p_Text, lPosStart + 2, lPosEnd - lPosStart - 2)
                    ' Only a lowercase "x" marks a hex entity.
                    If Left(lValue, 1) = "x" Then
                        lHex = True
                        lValue = Mid(lValue, 2)
                    Else
                        lHex = False
                    End If

                    'verify value is a hex or decimal value
                    lValue = Trim(lValue)
                    lLen = lValue.Length
                    lNotHex = False
                    For i = 1 To lLen
                        lChar = LCase(Mid(lValue, i, 1))
                        Select Case lChar
                            Case "0" To "9" 'ok
                            Case "a" To "f"
                                If Not lHex Then
                                    lNotHex = True
                                End If
                            Case Else
                                'found unknown value
                                lNotHex = True
                        End Select
                        If lNotHex Then Exit For
                    Next i

                    If Not lNotHex Then
                        ' Replaces every copy of this entity, as written in the text, at once, e.g.
                        ' "&#x41;" or "&#65;" becomes "A", since CInt("&H41") is 65. A character
                        ' above U+FFFF becomes its surrogate pair.
                        lCode = CInt(IIf(lHex, "&H", "") & lValue)
                        p_Text = Replace(p_Text, _
                                         Mid(p_Text, lPosStart, lPosEnd - lPosStart + 1), _
                                         If(lCode > &HFFFF, Char.ConvertFromUtf32(lCode), ChrW(lCode)), _
                                         , -1)

                        ' Replacing shortens the text, so the search restarts from the start of
                        ' the text.
                        lPosStart = 0
                    End If
                End If
            Else
                Exit Do
            End If
        Loop While lPosStart >= 0
        p_Text = Replace(p_Text, "&gt;", ">")
        p_Text = Replace(p_Text, "&lt;", "<")
        p_Text = Replace(p_Text, "&apos;", "'")
        p_Text = Replace(p_Text, "&quot;", """")
        ' &amp; is decoded last so that "&amp;lt;" ends as the literal text "&lt;" and is not
        ' decoded a second time into "<".
        Return Replace(p_Text, "&amp;", "&")
    End Function
End Module
