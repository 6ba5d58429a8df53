''' <summary>
''' Replaces every case-insensitive occurrence of one string with another, and returns the input
''' unchanged when the search string is empty.
''' </summary>
Module Find_Replace_String
    Public Function FRString(ByRef Org As String, ByRef frme As String, ByRef Replace As String) As String
        Dim ndx, pos As Short
        Try
            ndx = 1
            If frme = "" Then
                Return Org
            Else
                Do
                    pos = InStr(ndx, Org, frme, CompareMethod.Text)
                    If pos <> 0 Then
                        ' Resuming after the inserted text avoids matching inside Replace. "aXbx"
                        ' with x replaced by "yy" becomes "ayybx", then "ayybyy", then stops.
                        ndx = pos + Replace.Length
                        FRString = Org.Substring(0, pos - 1) & Replace & Mid(Org, pos + frme.Length, (Org.Length + Replace.Length - frme.Length))

                    Else
                        FRString = Org
                    End If
                    Org = FRString
                Loop While pos <> 0
                Return Org
            End If
        Catch
            Return Org
        End Try
    End Function
End Module
