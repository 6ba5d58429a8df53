' Stand-in for Windows PowerShell with a remote Exchange server (System.Management.Automation): a plain
' shell, no PowerShell interpreter. It runs statements (separated by ; or new lines) of commands with
' -Name value arguments, pipes (|), $variable = ..., $variable[.Member], 'text', "text", (...) and {...}.
' It keeps the sessions (New-PSSession, Get-PSSession, Import-PSSession, Remove-PSSession,
' Invoke-Command -Session), the snap-ins (Add-PSSnapin, Get-PSSnapin), the variables, -ErrorVariable
' (-EV) and the mailboxes (Enable-Mailbox, New-Mailbox, Get-Mailbox, Disable-Mailbox, Remove-Mailbox),
' these in a file across starts, and records every command line it runs. Other commands are recorded
' and write nothing.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Linq
Imports System.Reflection

Namespace System.Management.Automation

    ''' <summary>An error that a command wrote; -ErrorVariable collects these.</summary>
    Friend Class ErrorRecord
        Private ReadOnly strMessage As String

        Friend Sub New(ByVal message As String)
            strMessage = message
        End Sub

        Public Overrides Function ToString() As String
            Return strMessage
        End Function
    End Class

    ''' <summary>A script that cannot be read; Pipeline.Invoke throws it.</summary>
    Friend Class ParseException
        Inherits Exception

        Friend Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>The text of a { } block, which Invoke-Command runs.</summary>
    Friend Class ScriptBlock
        Public ReadOnly Text As String

        Friend Sub New(ByVal strText As String)
            Text = strText
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

End Namespace

Namespace System.Management.Automation.Runspaces

    ''' <summary>Where a script runs: its variables and snap-ins.</summary>
    Friend Class Scope
        Public ReadOnly Variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Snapins As New List(Of String)
        ''' <summary>The endpoint of a session's scope; Nothing for the runspace's own.</summary>
        Public ConfigurationName As String
        ''' <summary>The session that Import-PSSession brought in.</summary>
        Public Imported As PSSession

        ''' <summary>
        ''' Whether the Exchange commands are here: an Exchange snap-in is added, the session's
        ''' endpoint is Exchange's, or such a session is imported and still open.
        ''' </summary>
        Public Function HasExchange() As Boolean
            Return Snapins.Exists(AddressOf IsExchange) OrElse IsExchange(ConfigurationName) OrElse
                (Imported IsNot Nothing AndAlso Imported.State = "Opened" AndAlso Imported.Scope.HasExchange())
        End Function

        Private Shared Function IsExchange(ByVal strName As String) As Boolean
            Return strName IsNot Nothing AndAlso strName.StartsWith("Microsoft.Exchange", StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    ''' <summary>A session that New-PSSession opened, with a scope of its own.</summary>
    Friend Class PSSession
        Public ReadOnly Id As Integer
        Public ReadOnly Name As String
        Public ReadOnly ComputerName As String
        Public ReadOnly ConfigurationName As String
        Public State As String = "Opened"
        Public ReadOnly Scope As New Scope

        Friend Sub New(ByVal nId As Integer, ByVal strName As String, ByVal strComputer As String, ByVal strConfiguration As String)
            Id = nId
            Name = strName
            ComputerName = strComputer
            ConfigurationName = strConfiguration
            Scope.ConfigurationName = strConfiguration
        End Sub

        Public Overrides Function ToString() As String
            Return "[PSSession]" & Name
        End Function
    End Class

    ''' <summary>A mailbox of the Exchange organisation.</summary>
    Friend Class Mailbox
        Public ReadOnly Identity As String
        Public ReadOnly Name As String
        Public ReadOnly [Alias] As String
        Public ReadOnly Database As String

        Friend Sub New(ByVal strIdentity As String, ByVal strAlias As String, ByVal strDatabase As String)
            Identity = strIdentity
            Name = ShortName(strIdentity)
            [Alias] = If(strAlias, Name.Replace(" ", ""))
            Database = strDatabase
        End Sub

        ''' <summary>"DOMAIN\name" and "name@domain" give name.</summary>
        Friend Shared Function ShortName(ByVal strIdentity As String) As String
            If strIdentity Is Nothing Then Return Nothing
            strIdentity = strIdentity.Substring(strIdentity.LastIndexOf("\"c) + 1)
            Return If(strIdentity.Contains("@"), strIdentity.Substring(0, strIdentity.IndexOf("@"c)), strIdentity)
        End Function

        ''' <summary>Whether an -Identity names this mailbox: by identity, name or alias.</summary>
        Friend Function Matches(ByVal strIdentity As String) As Boolean
            Return String.Equals(strIdentity, Identity, StringComparison.OrdinalIgnoreCase) OrElse
                String.Equals(strIdentity, Name, StringComparison.OrdinalIgnoreCase) OrElse
                String.Equals(ShortName(strIdentity), [Alias], StringComparison.OrdinalIgnoreCase)
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>The shell of one runspace.</summary>
    Friend Class Shell
        Private Shared ReadOnly lstLog As New List(Of String)
        Friend Shared ReadOnly Log As New ReadOnlyCollection(Of String)(lstLog)
        ''' <summary>The organisation's mailboxes, one set for the whole process, kept in the store file.</summary>
        Private Shared ReadOnly lstMailboxes As New List(Of Mailbox)
        Private Shared strStorePath As String
        Private Shared strStoreText As String
        Private Shared ReadOnly Switches As String() = {"Confirm", "Force", "WhatIf", "AllowClobber"}

        Friend ReadOnly Local As New Scope
        Private ReadOnly lstSessions As New List(Of PSSession)
        Private nLastId As Integer

        Private Enum Kind
            Word
            Text
            Var
            Param
            Block
            Paren
            Assign
            Pipe
            Separator
        End Enum

        Private Class Token
            Public Kind As Kind
            Public Value As String
            Public Start As Integer
            Public Finish As Integer
            ''' <summary>-Name:value, the value being the next token.</summary>
            Public HasColon As Boolean
        End Class

        Private Shared Function Tokenize(ByVal strScript As String) As List(Of Token)
            Dim lstTokens As New List(Of Token)
            Dim i As Integer = 0
            Do While i < strScript.Length
                Dim c As Char = strScript(i)
                If c <> ControlChars.Lf AndAlso Char.IsWhiteSpace(c) Then
                    i += 1
                    Continue Do
                End If
                Dim tok As New Token With {.Start = i, .Value = CStr(c)}
                Select Case c
                    Case ";"c, ControlChars.Lf
                        tok.Kind = Kind.Separator
                        i += 1
                    Case "|"c
                        tok.Kind = Kind.Pipe
                        i += 1
                    Case "="c
                        tok.Kind = Kind.Assign
                        i += 1
                    Case "{"c, "("c
                        i = Closing(strScript, i)
                        tok.Kind = If(c = "{"c, Kind.Block, Kind.Paren)
                        tok.Value = strScript.Substring(tok.Start + 1, i - tok.Start - 2)
                    Case "}"c, ")"c
                        Throw New ParseException("Unexpected token '" & c & "' in expression or statement.")
                    Case "'"c, """"c
                        Dim j As Integer = strScript.IndexOf(c, i + 1)
                        If j < 0 Then Throw New ParseException("The string is missing the terminator: " & c & ".")
                        tok.Kind = Kind.Text
                        ' Quoted text is taken as it stands. Unlike PowerShell, a double-quoted
                        ' string here expands no $variable or $(...) and knows no backtick
                        ' escapes. A doubled quote inside the text ends it and starts a second
                        ' Text token: 'it''s' gives "it" and "s", where PowerShell gives it's.
                        tok.Value = strScript.Substring(i + 1, j - i - 1)
                        i = j + 1
                    Case Else
                        ' A # starts no comment here and a trailing backtick joins no lines: both
                        ' are read as part of the word. PowerShell would skip the comment and
                        ' continue the statement on the next line.
                        Do While i < strScript.Length AndAlso ";|={}()'""".IndexOf(strScript(i)) < 0 AndAlso Not Char.IsWhiteSpace(strScript(i))
                            i += 1
                        Loop
                        tok.Value = strScript.Substring(tok.Start, i - tok.Start)
                        If tok.Value.StartsWith("$") Then
                            tok.Kind = Kind.Var
                            tok.Value = tok.Value.Substring(1)
                        ElseIf tok.Value.Length > 1 AndAlso tok.Value(0) = "-"c AndAlso Char.IsLetter(tok.Value(1)) Then
                            tok.Kind = Kind.Param
                            Dim iColon As Integer = tok.Value.IndexOf(":"c)
                            tok.HasColon = iColon > 0
                            If tok.HasColon Then i = tok.Start + iColon + 1 ' the value is read as the next token
                            tok.Value = tok.Value.Substring(1, If(tok.HasColon, iColon, tok.Value.Length) - 1)
                        Else
                            tok.Kind = Kind.Word
                        End If
                End Select
                tok.Finish = i
                lstTokens.Add(tok)
            Loop
            Return lstTokens
        End Function

        ''' <summary>The position after the bracket that closes the one at iOpen.</summary>
        Private Shared Function Closing(ByVal strScript As String, ByVal iOpen As Integer) As Integer
            Dim nDepth As Integer = 0
            Dim i As Integer = iOpen
            Do While i < strScript.Length
                Select Case strScript(i)
                    Case "{"c, "("c
                        nDepth += 1
                    Case "}"c, ")"c
                        nDepth -= 1
                        If nDepth = 0 Then Return i + 1
                    Case "'"c, """"c
                        i = strScript.IndexOf(strScript(i), i + 1)
                        If i < 0 Then Exit Do
                End Select
                i += 1
            Loop
            Throw New ParseException("Missing closing '" & If(strScript(iOpen) = "{"c, "}", ")") & "'.")
        End Function

        ''' <summary>
        ''' Runs a script in a scope and gives what its statements wrote; the errors that its
        ''' commands wrote are added to colErrors.
        ''' </summary>
        Friend Function Run(ByVal strScript As String, ByVal oScope As Scope, ByVal colErrors As List(Of Object)) As List(Of Object)
            Dim colOutput As New List(Of Object)
            Dim lstStatement As New List(Of Token)
            Dim lstTokens As List(Of Token) = Tokenize(strScript)
            lstTokens.Add(New Token With {.Kind = Kind.Separator})
            For Each tok As Token In lstTokens
                If tok.Kind <> Kind.Separator Then
                    lstStatement.Add(tok)
                ElseIf lstStatement.Count > 0 Then
                    colOutput.AddRange(RunStatement(strScript, lstStatement, oScope, colErrors))
                    lstStatement = New List(Of Token)
                End If
            Next
            Return colOutput
        End Function

        ''' <summary>A pipeline of commands or a value, with $variable = in front or not.</summary>
        Private Function RunStatement(ByVal strScript As String, ByVal lstTokens As List(Of Token), ByVal oScope As Scope, ByVal colErrors As List(Of Object)) As List(Of Object)
            Dim strTarget As String = Nothing
            If lstTokens.Count > 2 AndAlso lstTokens(0).Kind = Kind.Var AndAlso lstTokens(1).Kind = Kind.Assign Then
                strTarget = lstTokens(0).Value
                lstTokens = lstTokens.GetRange(2, lstTokens.Count - 2)
            End If
            Dim colOutput As List(Of Object) = Nothing
            Dim iFirst As Integer = 0
            For i As Integer = 0 To lstTokens.Count
                If i = lstTokens.Count OrElse lstTokens(i).Kind = Kind.Pipe Then
                    If i = iFirst Then Throw New ParseException("An empty pipe element is not allowed.")
                    colOutput = RunElement(strScript, lstTokens.GetRange(iFirst, i - iFirst), oScope, colErrors, colOutput)
                    iFirst = i + 1
                End If
            Next
            If strTarget Is Nothing Then Return colOutput
            oScope.Variables(strTarget) = Unroll(colOutput)
            Return New List(Of Object)
        End Function

        ''' <summary>
        ''' One element of a pipeline: a value, which is written out, or a command, which is
        ''' recorded, bound and run with the objects piped in (Nothing when first).
        ''' </summary>
        Private Function RunElement(ByVal strScript As String, ByVal lstTokens As List(Of Token), ByVal oScope As Scope, ByVal colErrors As List(Of Object), ByVal colInput As List(Of Object)) As List(Of Object)
            If lstTokens(0).Kind <> Kind.Word Then
                If lstTokens.Count > 1 Then Throw New ParseException("Unexpected token '" & lstTokens(1).Value & "' in expression or statement.")
                Return Written(Value(lstTokens(0), oScope, colErrors))
            End If
            Dim strLine As String = strScript.Substring(lstTokens(0).Start, lstTokens(lstTokens.Count - 1).Finish - lstTokens(0).Start)
            SyncLock lstLog
                lstLog.Add(strLine)
            End SyncLock

            Dim dicArgs As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            Dim lstPositional As New List(Of Object)
            Dim i As Integer = 1
            Do While i < lstTokens.Count
                Dim tok As Token = lstTokens(i)
                If tok.Kind <> Kind.Param Then
                    lstPositional.Add(Value(tok, oScope, colErrors))
                ElseIf i + 1 < lstTokens.Count AndAlso (tok.HasColon OrElse
                        (lstTokens(i + 1).Kind <> Kind.Param AndAlso Not Switches.Contains(tok.Value, StringComparer.OrdinalIgnoreCase))) Then
                    i += 1
                    ' Parameter names must be given in full, case aside. PowerShell would also
                    ' take an unambiguous prefix such as -Ident; here that stays a key of its own,
                    ' which no command reads.
                    dicArgs(tok.Value) = Value(lstTokens(i), oScope, colErrors)
                Else
                    dicArgs(tok.Value) = True
                End If
                i += 1
            Loop

            Dim colCommandErrors As New List(Of Object)
            Dim colOutput As List(Of Object) = RunCommand(lstTokens(0).Value, dicArgs, lstPositional, colInput, oScope, colCommandErrors)
            ' -ErrorVariable name (-EV): the command's errors, in the scope it ran in; +name adds to them.
            Dim strVariable As String = CStr(If(Arg(dicArgs, "ErrorVariable"), Arg(dicArgs, "EV")))
            If strVariable IsNot Nothing Then
                Dim lstErrors As ArrayList = Nothing
                If strVariable.StartsWith("+") Then
                    strVariable = strVariable.Substring(1)
                    lstErrors = TryCast(Arg(oScope.Variables, strVariable), ArrayList)
                End If
                If lstErrors Is Nothing Then lstErrors = New ArrayList()
                lstErrors.AddRange(colCommandErrors)
                oScope.Variables(strVariable) = lstErrors
            End If
            colErrors.AddRange(colCommandErrors)
            Return colOutput
        End Function

        Private Function Value(ByVal tok As Token, ByVal oScope As Scope, ByVal colErrors As List(Of Object)) As Object
            Select Case tok.Kind
                Case Kind.Var
                    Dim strParts As String() = tok.Value.Split("."c)
                    Dim oValue As Object
                    Select Case strParts(0).ToLowerInvariant()
                        Case "true" : oValue = True
                        Case "false" : oValue = False
                        Case "null" : oValue = Nothing
                        Case Else : oValue = Arg(oScope.Variables, strParts(0))
                    End Select
                    For Each strMember As String In strParts.Skip(1)
                        oValue = Member(oValue, strMember)
                    Next
                    Return oValue
                Case Kind.Block
                    Return New ScriptBlock(tok.Value)
                Case Kind.Paren
                    Return Unroll(Run(tok.Value, oScope, colErrors))
                Case Else
                    ' Words, numbers included, stay strings: 5 is the text "5", where PowerShell
                    ' would give an integer.
                    Return tok.Value
            End Select
        End Function

        ''' <summary>$value.Name: a public property or field of the object ($UAMError.Count).</summary>
        Private Shared Function Member(ByVal oValue As Object, ByVal strName As String) As Object
            If oValue Is Nothing Then Return Nothing
            Const FLAGS As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase
            Dim piProperty As PropertyInfo = oValue.GetType().GetProperty(strName, FLAGS)
            If piProperty IsNot Nothing Then Return piProperty.GetValue(oValue, Nothing)
            Dim fiField As FieldInfo = oValue.GetType().GetField(strName, FLAGS)
            Return If(fiField Is Nothing, Nothing, fiField.GetValue(oValue))
        End Function

        Private Shared Function Arg(ByVal dicValues As Dictionary(Of String, Object), ByVal strName As String) As Object
            Dim oValue As Object = Nothing
            dicValues.TryGetValue(strName, oValue)
            Return oValue
        End Function

        ''' <summary>What writing a value out gives: a collection's items, a string whole, nothing for $null.</summary>
        Private Shared Function Written(ByVal oValue As Object) As List(Of Object)
            Dim colOutput As New List(Of Object)
            If TypeOf oValue Is IEnumerable AndAlso Not TypeOf oValue Is String Then
                colOutput.AddRange(DirectCast(oValue, IEnumerable).Cast(Of Object)())
            ElseIf oValue IsNot Nothing Then
                colOutput.Add(oValue)
            End If
            Return colOutput
        End Function

        ''' <summary>What a variable or (...) takes from output: $null, the one object, or an array.</summary>
        Private Shared Function Unroll(ByVal colOutput As List(Of Object)) As Object
            Select Case colOutput.Count
                Case 0 : Return Nothing
                Case 1 : Return colOutput(0)
                Case Else : Return colOutput.ToArray()
            End Select
        End Function

        ''' <summary>The open session of this runspace that a -Session argument names, else an error.</summary>
        Private Function OpenSession(ByVal oValue As Object, ByVal colErrors As List(Of Object)) As PSSession
            Dim oSession As PSSession = TryCast(oValue, PSSession)
            If oSession IsNot Nothing AndAlso lstSessions.Contains(oSession) Then Return oSession
            colErrors.Add(New ErrorRecord("Cannot validate argument on parameter 'Session'. The argument is null, empty or not an open session."))
            Return Nothing
        End Function

        Private Function RunCommand(ByVal strCommand As String, ByVal dicArgs As Dictionary(Of String, Object), ByVal lstPositional As List(Of Object),
                                    ByVal colInput As List(Of Object), ByVal oScope As Scope, ByVal colErrors As List(Of Object)) As List(Of Object)
            Dim colOutput As New List(Of Object)
            Dim oFirst As Object = If(lstPositional.Count > 0, lstPositional(0), Nothing)
            ' A command not listed below writes neither output nor an error. PowerShell would
            ' report that the term is not recognized.
            Select Case strCommand.ToLowerInvariant()
                Case "invoke-command"
                    Dim oTarget As Scope = oScope
                    If dicArgs.ContainsKey("Session") Then
                        Dim oSession As PSSession = OpenSession(dicArgs("Session"), colErrors)
                        If oSession Is Nothing Then Return colOutput
                        oTarget = oSession.Scope
                    End If
                    Dim oBlock As ScriptBlock = TryCast(If(Arg(dicArgs, "ScriptBlock"), oFirst), ScriptBlock)
                    If oBlock Is Nothing Then
                        colErrors.Add(New ErrorRecord("Invoke-Command: no -ScriptBlock was given."))
                    Else
                        colOutput = Run(oBlock.Text, oTarget, colErrors)
                    End If

                Case "new-pssession"
                    Dim strComputer As String = CStr(If(Arg(dicArgs, "ComputerName"), oFirst))
                    Dim uriConnection As Uri = Nothing
                    If strComputer Is Nothing AndAlso Uri.TryCreate(CStr(Arg(dicArgs, "ConnectionUri")), UriKind.Absolute, uriConnection) Then
                        strComputer = uriConnection.Host
                    End If
                    If String.IsNullOrEmpty(strComputer) Then
                        colErrors.Add(New ErrorRecord("New-PSSession: no -ComputerName or -ConnectionUri was given."))
                    Else
                        ' Any non-empty computer name opens a session at once. PowerShell would
                        ' try to connect to that computer and write an error when it cannot be
                        ' reached.
                        nLastId += 1
                        Dim oSession As New PSSession(nLastId, CStr(If(Arg(dicArgs, "Name"), "Session" & nLastId)), strComputer,
                                                      CStr(If(Arg(dicArgs, "ConfigurationName"), "Microsoft.PowerShell")))
                        lstSessions.Add(oSession)
                        colOutput.Add(oSession)
                    End If

                Case "get-pssession"
                    Dim strComputer As String = CStr(If(Arg(dicArgs, "ComputerName"), oFirst))
                    colOutput.AddRange(lstSessions.Where(Function(s) strComputer Is Nothing OrElse
                                                             String.Equals(s.ComputerName, strComputer, StringComparison.OrdinalIgnoreCase)))

                Case "remove-pssession"
                    Dim strComputer As String = CStr(Arg(dicArgs, "ComputerName"))
                    Dim colSessions As List(Of Object) = If(strComputer Is Nothing, Written(If(Arg(dicArgs, "Session"), If(oFirst, colInput))),
                        lstSessions.Where(Function(s) String.Equals(s.ComputerName, strComputer, StringComparison.OrdinalIgnoreCase)).Cast(Of Object)().ToList())
                    For Each oValue As Object In colSessions
                        Dim oSession As PSSession = OpenSession(oValue, colErrors)
                        If oSession IsNot Nothing Then
                            lstSessions.Remove(oSession)
                            oSession.State = "Closed"
                        End If
                    Next

                Case "import-pssession"
                    Dim oSession As PSSession = OpenSession(If(Arg(dicArgs, "Session"), oFirst), colErrors)
                    If oSession IsNot Nothing Then oScope.Imported = oSession

                Case "get-pssnapin"
                    Dim strSnapin As String = CStr(If(Arg(dicArgs, "Name"), oFirst))
                    ' Only snap-ins added in this scope are listed, and -Name matches exactly.
                    ' PowerShell's Get-PSSnapin also lists its own core snap-ins and takes
                    ' wildcards in -Name.
                    colOutput.AddRange(oScope.Snapins.Where(Function(s) strSnapin Is Nothing OrElse String.Equals(s, strSnapin, StringComparison.OrdinalIgnoreCase)))
                    If strSnapin IsNot Nothing AndAlso colOutput.Count = 0 Then
                        colErrors.Add(New ErrorRecord("No Windows PowerShell snap-ins matching the pattern '" & strSnapin & "' were found."))
                    End If

                Case "add-pssnapin"
                    Dim strSnapin As String = CStr(If(Arg(dicArgs, "Name"), oFirst))
                    If String.IsNullOrEmpty(strSnapin) Then
                        colErrors.Add(New ErrorRecord("Add-PSSnapin: no -Name was given."))
                    ElseIf oScope.Snapins.Contains(strSnapin, StringComparer.OrdinalIgnoreCase) Then
                        colErrors.Add(New ErrorRecord("Cannot add Windows PowerShell snap-in " & strSnapin & " because it is already added."))
                    Else
                        ' Any name is accepted. PowerShell refuses a snap-in that is not
                        ' registered on the machine.
                        oScope.Snapins.Add(strSnapin)
                    End If

                Case "get-mailbox", "enable-mailbox", "new-mailbox", "disable-mailbox", "remove-mailbox"
                    If Not oScope.HasExchange() Then
                        colErrors.Add(New ErrorRecord("The term '" & strCommand & "' is not recognized as the name of a cmdlet, function, script file, or operable program."))
                    Else
                        SyncLock lstMailboxes
                            LoadMailboxes()
                            colOutput = RunMailbox(strCommand.ToLowerInvariant(), dicArgs, oFirst, colInput, colErrors)
                            If Not String.Equals(strCommand, "get-mailbox", StringComparison.OrdinalIgnoreCase) Then SaveMailboxes()
                        End SyncLock
                    End If
            End Select
            Return colOutput
        End Function

        ''' <summary>
        ''' The file that keeps the mailboxes across starts, as an Exchange server keeps them:
        ''' UAM_MAILBOX_STORE, else mailboxes.txt beside this assembly. A line a mailbox: its
        ''' identity, alias and database, separated by tabs.
        ''' </summary>
        Private Shared Function StorePath() As String
            Dim p As String = Environment.GetEnvironmentVariable("UAM_MAILBOX_STORE")
            If String.IsNullOrEmpty(p) Then p = IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(Shell).Assembly.CodeBase).LocalPath), "mailboxes.txt")
            Return p
        End Function

        ''' <summary>Reads the mailboxes again whenever the file is another one or was changed by someone else.</summary>
        Private Shared Sub LoadMailboxes()
            Dim p As String = StorePath()
            Dim text As String = If(IO.File.Exists(p), IO.File.ReadAllText(p), "")
            If p = strStorePath AndAlso text = strStoreText Then Exit Sub
            lstMailboxes.Clear()
            For Each strLine As String In text.Split(ChrW(10))
                Dim strFields As String() = strLine.Split(ChrW(9))
                If strFields.Length = 3 Then lstMailboxes.Add(New Mailbox(strFields(0), strFields(1), If(strFields(2) = "", Nothing, strFields(2))))
            Next
            strStorePath = p
            strStoreText = text
        End Sub

        Private Shared Sub SaveMailboxes()
            strStoreText = String.Concat(lstMailboxes.Select(Function(m) m.Identity & vbTab & m.Alias & vbTab & m.Database & vbLf))
            IO.File.WriteAllText(strStorePath, strStoreText)
        End Sub

        ''' <summary>
        ''' The Exchange commands, over the organisation's mailboxes. The mailboxes are named by
        ''' -Identity, the first argument or the objects piped in; Get-Mailbox alone lists them all.
        ''' </summary>
        Private Function RunMailbox(ByVal strCommand As String, ByVal dicArgs As Dictionary(Of String, Object), ByVal oFirst As Object,
                                    ByVal colInput As List(Of Object), ByVal colErrors As List(Of Object)) As List(Of Object)
            Dim colOutput As New List(Of Object)
            Dim mbx As Mailbox
            If strCommand = "new-mailbox" Then
                Dim strName As String = CStr(If(Arg(dicArgs, "Name"), oFirst))
                If String.IsNullOrEmpty(strName) Then
                    colErrors.Add(New ErrorRecord("New-Mailbox: no -Name was given."))
                    Return colOutput
                End If
                mbx = New Mailbox(strName, CStr(If(Arg(dicArgs, "Alias"), Mailbox.ShortName(CStr(Arg(dicArgs, "UserPrincipalName"))))), CStr(Arg(dicArgs, "Database")))
                If lstMailboxes.Exists(Function(m) m.Matches(mbx.Name) OrElse m.Matches(mbx.Alias)) Then
                    colErrors.Add(New ErrorRecord("The name '" & strName & "' is already being used."))
                Else
                    lstMailboxes.Add(mbx)
                    colOutput.Add(mbx)
                End If
                Return colOutput
            End If

            Dim colIdentities As List(Of Object) = Written(If(Arg(dicArgs, "Identity"), oFirst))
            If colIdentities.Count = 0 AndAlso colInput IsNot Nothing Then colIdentities = colInput
            If colIdentities.Count = 0 AndAlso colInput Is Nothing Then
                If strCommand = "get-mailbox" Then
                    colOutput.AddRange(lstMailboxes)
                Else
                    colErrors.Add(New ErrorRecord("Cannot process command because of one or more missing mandatory parameters: Identity."))
                End If
            End If
            For Each oIdentity As Object In colIdentities
                mbx = TryCast(oIdentity, Mailbox)
                ' Identities match exactly, case aside, by identity, name or alias (see
                ' Mailbox.Matches). Exchange's Get-Mailbox also takes wildcards in -Identity.
                If mbx Is Nothing Then mbx = lstMailboxes.Find(Function(m) m.Matches(CStr(oIdentity)))
                If strCommand = "enable-mailbox" Then
                    If mbx IsNot Nothing Then
                        colErrors.Add(New ErrorRecord("The user '" & CStr(oIdentity) & "' is already mailbox-enabled."))
                    Else
                        ' A mailbox is created for any identity, and Database stays Nothing when
                        ' -Database is missing. Exchange would require an existing directory user
                        ' and choose a database itself.
                        mbx = New Mailbox(CStr(oIdentity), CStr(Arg(dicArgs, "Alias")), CStr(Arg(dicArgs, "Database")))
                        lstMailboxes.Add(mbx)
                        colOutput.Add(mbx)
                    End If
                ElseIf mbx Is Nothing OrElse Not lstMailboxes.Contains(mbx) Then
                    colErrors.Add(New ErrorRecord("The operation couldn't be performed because object '" & oIdentity.ToString() & "' couldn't be found."))
                ElseIf strCommand = "get-mailbox" Then
                    colOutput.Add(mbx)
                Else
                    ' Disable-Mailbox and Remove-Mailbox both just drop the entry and never ask
                    ' for confirmation. In Exchange both prompt unless -Confirm:$false is given,
                    ' and Remove-Mailbox also deletes the user account.
                    lstMailboxes.Remove(mbx)
                End If
            Next
            Return colOutput
        End Function
    End Class

End Namespace
