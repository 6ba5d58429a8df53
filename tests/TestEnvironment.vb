Imports System.IO
Imports System.Windows.Forms
Imports UAM

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Gives each test its own copies of the program's Settings.xml, UAM.mdb and the seed domain
''' store, and starts the main window over them the way the program's start does.
''' </summary>
Public Module TestEnvironment

    ''' <summary>
    ''' Copies the files that the build put beside UAM.exe into a new folder and points the
    ''' program (strXMLFile, and so DBPATH and LOG_Path) and the domain stand-in at the copies,
    ''' and the Exchange stand-in at a mailbox store of its own there.
    ''' </summary>
    Public Function Prepare() As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "uam-test-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        Dim Bin As String = AppDomain.CurrentDomain.BaseDirectory
        For Each Name As String In {"Settings.xml", "UAM.mdb", "domain.ldif"}
            File.Copy(Path.Combine(Bin, Name), Path.Combine(Folder, Name))
        Next
        Environment.SetEnvironmentVariable("UAM_DOMAIN_STORE", Path.Combine(Folder, "domain.ldif"))
        Environment.SetEnvironmentVariable("UAM_MAILBOX_STORE", Path.Combine(Folder, "mailboxes.txt"))
        Global_Variables.strXMLFile = Path.Combine(Folder, "Settings.xml")
        Return Folder
    End Function

    ''' <summary>
    ''' Prepares a folder, then shows the main form as My.Application's OnCreateMainForm makes it.
    ''' </summary>
    Public Function StartMain() As frmMain
        Prepare()
        Dim Main As frmMain = UAM.My.MyProject.Forms.frmMain
        Main.Show()
        Application.DoEvents()
        Return Main
    End Function

    ''' <summary>
    ''' Closes the main window and the windows it opened.
    ''' </summary>
    Public Sub CloseAll()
        For Each Open As Form In Application.OpenForms.Cast(Of Form).ToList()
            Open.Dispose()
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs the action while a timer answers the first modal window whose title holds Title:
    ''' Answer is called with it (set fields, then DialogResult closes it).
    ''' </summary>
    Public Sub WithDialog(ByVal Title As String, ByVal Answer As Action(Of Form), ByVal Act As Action)
        Dim Timer As New Timer With {.Interval = 50}
        AddHandler Timer.Tick, Sub()
                                   For Each Open As Form In Application.OpenForms
                                       If Open.Modal AndAlso Open.Text.Contains(Title) Then
                                           Timer.Stop()
                                           Answer(Open)
                                           Exit For
                                       End If
                                   Next
                               End Sub
        Timer.Start()
        Try
            Act()
        Finally
            Timer.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Clicks a DotNetBar ButtonItem as the user would: its Click handlers run.
    ''' </summary>
    Public Sub ClickItem(ByVal Item As DevComponents.DotNetBar.BaseItem)
        Dim Handlers = CType(GetType(DevComponents.DotNetBar.BaseItem).GetField("ClickEvent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Item), EventHandler)
        Handlers.Invoke(Item, EventArgs.Empty)
    End Sub

End Module
