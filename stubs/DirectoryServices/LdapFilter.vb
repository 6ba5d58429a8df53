' Stands in for the domain controller's evaluation of LDAP search filters (RFC 4515): &, |, !,
' =, >=, <=, ~=, presence (=*) and substrings (*), with \XX escapes.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq
Imports System.Text

Friend Class LdapFilter
    Private mOp As String          ' "&", "|", "!", "=", ">=", "<=", "~=", "*" (present) or "sub"
    Private mAttr As String
    Private mParts As List(Of String)
    Private ReadOnly mChildren As New List(Of LdapFilter)

    Friend Shared Function Parse(ByVal text As String) As LdapFilter
        If String.IsNullOrEmpty(text) Then text = "(objectClass=*)"
        text = text.Trim()
        If Not text.StartsWith("(") Then text = "(" & text & ")"
        Dim pos As Integer = 0
        Dim f As LdapFilter = ParseOne(text, pos)
        If pos <> text.Length Then Throw Bad(text)
        Return f
    End Function

    Private Shared Function Bad(ByVal text As String) As ArgumentException
        Return New ArgumentException("The (" & text & ") search filter is invalid.")
    End Function

    Private Shared Function ParseOne(ByVal text As String, ByRef pos As Integer) As LdapFilter
        If pos >= text.Length OrElse text(pos) <> "("c Then Throw Bad(text)
        pos += 1
        Dim f As New LdapFilter
        Select Case If(pos < text.Length, text(pos), " "c)
            Case "&"c, "|"c, "!"c
                f.mOp = text(pos)
                pos += 1
                While pos < text.Length AndAlso text(pos) = "("c
                    f.mChildren.Add(ParseOne(text, pos))
                End While
                If f.mChildren.Count = 0 OrElse (f.mOp = "!" AndAlso f.mChildren.Count <> 1) Then Throw Bad(text)
            Case Else
                Dim close As Integer = text.IndexOf(")"c, pos)
                If close < 0 Then Throw Bad(text)
                Dim item As String = text.Substring(pos, close - pos)
                Dim eq As Integer = item.IndexOf("="c)
                If eq < 1 Then Throw Bad(text)
                f.mAttr = item.Substring(0, eq)
                Dim value As String = item.Substring(eq + 1)
                f.mOp = "="
                If "<>~".IndexOf(f.mAttr(f.mAttr.Length - 1)) >= 0 Then
                    f.mOp = f.mAttr(f.mAttr.Length - 1) & "="
                    f.mAttr = f.mAttr.Substring(0, f.mAttr.Length - 1)
                End If
                ' Extensible matches (attr:rule:=value) are refused here as an invalid filter. A
                ' domain controller evaluates them, for example its bitwise-AND rule on flag
                ' attributes, so a filter that works against a real directory can throw here.
                If f.mAttr.IndexOf(":"c) >= 0 Then Throw Bad(text)
                f.mParts = value.Split("*"c).Select(Function(p) Unescape(p)).ToList()
                If f.mOp = "=" AndAlso value = "*" Then
                    f.mOp = "*"
                ElseIf f.mOp = "=" AndAlso f.mParts.Count > 1 Then
                    f.mOp = "sub"
                End If
                pos = close
        End Select
        If pos >= text.Length OrElse text(pos) <> ")"c Then Throw Bad(text)
        pos += 1
        Return f
    End Function

    ''' <summary>Turns the \XX escapes of an assertion value back into characters (UTF-8).</summary>
    Private Shared Function Unescape(ByVal s As String) As String
        If s.IndexOf("\"c) < 0 Then Return s
        Dim bytes As New List(Of Byte)
        Dim i As Integer = 0
        While i < s.Length
            If s(i) = "\"c AndAlso i + 2 < s.Length Then
                bytes.Add(Byte.Parse(s.Substring(i + 1, 2), NumberStyles.HexNumber))
                i += 3
            Else
                bytes.AddRange(Encoding.UTF8.GetBytes(s(i).ToString()))
                i += 1
            End If
        End While
        Return Encoding.UTF8.GetString(bytes.ToArray())
    End Function

    Friend Function Matches(ByVal attrs As Dictionary(Of String, List(Of Object))) As Boolean
        Select Case mOp
            Case "&" : Return mChildren.All(Function(c) c.Matches(attrs))
            Case "|" : Return mChildren.Any(Function(c) c.Matches(attrs))
            Case "!" : Return Not mChildren(0).Matches(attrs)
        End Select
        Dim values As List(Of Object) = Nothing
        If Not attrs.TryGetValue(mAttr, values) OrElse values.Count = 0 Then Return False
        If mOp = "*" Then Return True
        Return values.Select(Function(v) AsText(v)).Any(Function(v) v IsNot Nothing AndAlso MatchValue(v))
    End Function

    ''' <summary>
    ''' Byte arrays yield no text, so an equality or substring filter on objectGUID or objectSid
    ''' never matches in this stub. A domain controller does compare such values byte by byte when
    ''' they are written as \XX escapes.
    ''' </summary>
    Private Function AsText(ByVal v As Object) As String
        ' Binary values (GUIDs, SIDs) answer presence tests only.
        If TypeOf v Is Byte() Then Return Nothing
        If TypeOf v Is Boolean Then Return If(CBool(v), "TRUE", "FALSE")
        Dim s As String = Convert.ToString(v, CultureInfo.InvariantCulture)
        ' objectCategory=person means the category whose name is Person, as the server maps it.
        If String.Equals(mAttr, "objectCategory", StringComparison.OrdinalIgnoreCase) AndAlso mParts(0).IndexOf("="c) < 0 Then s = DirectoryStore.RdnValue(s)
        Return s
    End Function

    Private Function MatchValue(ByVal v As String) As Boolean
        Dim c As StringComparison = StringComparison.OrdinalIgnoreCase
        Select Case mOp
            Case "=", "~="
                Return String.Equals(v, mParts(0), c)
            Case ">=", "<="
                Dim a, b As Long
                Dim order As Integer
                If Long.TryParse(v, a) AndAlso Long.TryParse(mParts(0), b) Then order = a.CompareTo(b) Else order = String.Compare(v, mParts(0), c)
                Return If(mOp = ">=", order >= 0, order <= 0)
            Case Else
                ' Substrings: initial*any*...*final, in order, without overlap.
                If Not v.StartsWith(mParts(0), c) Then Return False
                Dim at As Integer = mParts(0).Length
                For i As Integer = 1 To mParts.Count - 2
                    Dim found As Integer = v.IndexOf(mParts(i), at, c)
                    If found < 0 Then Return False
                    at = found + mParts(i).Length
                Next
                Dim last As String = mParts(mParts.Count - 1)
                Return v.Length - at >= last.Length AndAlso v.EndsWith(last, c)
        End Select
    End Function
End Class
