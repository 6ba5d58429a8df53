Imports System.Data.OleDb
Imports System.IO
Imports DevComponents.DotNetBar
Imports DevComponents.AdvTree

''' <summary>
''' The main window. The modules reach it as frmMain.Instance; the docked panes are the forms of
''' Global_Variables' Forms list, each created once by Form_Load.
''' </summary>
Partial Public Class frmMain

    Public Shared Instance As frmMain

    Public Sub New()
        InitializeComponent()
        Instance = Me
    End Sub

    ''' <summary>
    ''' Answers the Register box and the start. Every key is refused here: the callers treat
    ''' "INVALID KEY" as not licensed.
    ''' </summary>
    Public Function Check_License(ByVal UserName As String, ByVal Key As String, ByVal Copies As String) As String
        Return "INVALID KEY"
    End Function

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Callers append DBPATH & "UAM.mdb;..." to strProvider, and join DBPATH and LOG_Path to
        ' file names directly, so both folders end with a separator. The database and the log
        ' are kept in the program's folder, beside Settings.xml.
        strProvider = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="
        DBPATH = Path.GetDirectoryName(strXMLFile) & Path.DirectorySeparatorChar
        LOG_Path = DBPATH
        LOG_FILE = "UAM.log"
        Logging = Val(Read_XML_Value(strXMLFile, "Settings/Preferences", "Logging", "1"))

        ' The stored licence is "KEY-copies", as the Register box saves it.
        lic_key = Read_XML_Value(strXMLFile, "Settings/Setup", "License", "")
        Name_key = Read_XML_Value(strXMLFile, "Settings/Setup", "LicenseName", "")
        Dim a As Integer = InStr(1, lic_key, "-", CompareMethod.Text)
        Dim Copies As String = ""
        If a <> 0 Then
            Copies = Mid(lic_key, a + 1)
            lic_key = Strings.Left(lic_key, a - 1)
        End If
        Licensed = Check_License(Name_key, lic_key, Copies).ToUpper <> "INVALID KEY"
        If Licensed Then
            Me.Text = TITLE_TEXT & " - " & Name_key
        Else
            Me.Text = TITLE_TEXT & " - Unregistered Version."
        End If

        ' The Exchange steps run through one PowerShell runspace, kept for the whole run.
        Try
            objPS = New PowerShell
            PS_VERSION = True
        Catch ex As Exception
            PS_VERSION = False
        End Try

        GetDomainNames()

        ' One instance for each window; two names that stand for one window share it.
        frmLog = New frmLogs
        frmTreeView = New frmTreeView_AD
        frmTemplates = New frmTemplate
        frmAccountType = New frmAccountTypes
        frmSites = New frmServers
        frmTemplateProperty_Grid = New frmTemplatePropertyGrid
        Global_Variables.frmSitePropertyGrid = New frmSitePropertyGrid
        frmSiteProperty = Global_Variables.frmSitePropertyGrid
        frmW2K = New frmW2KPropertyGrid
        ' Template code reads the Create User pane's ImageList through the form's default instance.
        frmCreateUser = frmCreateNewUser
        frmImportUsers = New frmImport
        frmCSVImport = frmImportUsers
        frmShowGroups = New frmAddGroups
        frmPS = New frmPowershell
        frmSecurity = New frmSecurityPermissions
        frmLogon = New frmLogonHours
        frmMultiUser = New frmMulti_User

        DockPane(BarBottom, frmLog, "Log")
        DockPane(BarBottom, frmImportUsers, "Import")
        DockPane(BarLeft, frmTreeView, "Active Directory")
        DockPane(BarLeft, frmTemplates, "Templates")
        DockPane(BarLeft, frmAccountType, "Account Types")
        DockPane(BarLeft, frmSites, "Sites")
        DockContainerTemplateProp.Control = frmTemplateProperty_Grid
        frmTemplateProperty_Grid.Show()
        DockPane(BarRight, frmSiteProperty, "Site Properties")
        DockPane(BarRight, frmW2K, "AD Properties")
        DockPane(BarFill, frmCreateUser, "Create User")
        BarLeft.SelectedDockContainerItem = BarLeft.Items(0)
        BarRight.SelectedDockContainerItem = DockContainerTemplateProp
        BarBottom.SelectedDockContainerItem = BarBottom.Items(0)

        Load_Templates()
        frmSites.LoadServers()
        frmCreateUser.LoadLists()
        lbStatus.Text = Ready
    End Sub

    ''' <summary>
    ''' Shows a pane form borderless inside a new tab of the bar; a pane taller or wider than
    ''' its tab scrolls.
    ''' </summary>
    Private Sub DockPane(ByVal HDBar As Bar, ByVal Pane As Form, ByVal Title As String)
        Dim Item As New DockContainerItem
        Item.Name = Pane.Name
        Item.Text = Title
        Item.Control = Pane
        Pane.AutoScroll = True
        HDBar.Items.Add(Item)
        Pane.Show()
    End Sub

    ''' <summary>
    ''' Fills the template list and the account types tree from the database, keyed by the
    ''' template GUID as the frmTemplate header comment says; account types hang under their
    ''' ParentGuid.
    ''' </summary>
    Private Sub Load_Templates()
        Try
            Using Connection As New OleDbConnection(strProvider & DBPATH & MDB_FILE & ";Persist Security Info=False")
                Connection.Open()
                Dim dr As OleDbDataReader = New OleDbCommand("SELECT GUID, Name FROM Templates ORDER BY Name", Connection).ExecuteReader
                While dr.Read()
                    frmTemplates.TemplateList.Items.Add(dr.GetString(0), dr.GetString(1), "COG")
                    Dim TemplateNode As New Node
                    TemplateNode.Text = dr.GetString(1)
                    TemplateNode.Tag = dr.GetString(0)
                    TemplateNode.Image = frmAccountType.ImageList1.Images("COG")
                    TemplateNode.ExpandVisibility = eNodeExpandVisibility.Auto
                    frmAccountType.AdvTree1.Nodes.Add(TemplateNode)
                End While
                dr.Close()
                dr = New OleDbCommand("SELECT GUID, Name, ParentGuid FROM AccountTypes ORDER BY Name", Connection).ExecuteReader
                While dr.Read()
                    For Each TemplateNode As Node In frmAccountType.AdvTree1.Nodes
                        If TemplateNode.Tag = dr.GetString(2) Then
                            Dim TypeNode As New Node
                            TypeNode.Text = dr.GetString(1)
                            TypeNode.Tag = dr.GetString(0)
                            TypeNode.Image = frmAccountType.ImageList1.Images("USER")
                            TemplateNode.Nodes.Add(TypeNode)
                        End If
                    Next
                End While
                dr.Close()
            End Using
        Catch ex As Exception
            LOG_TAB(RED, "Error loading templates: " & ex.Message)
        End Try
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub MultiUserToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MultiUserToolStripMenuItem.Click
        If frmMultiUser.IsDisposed Then frmMultiUser = New frmMulti_User
        frmMultiUser.Show()
        frmMultiUser.Activate()
    End Sub

    Private Sub RegisterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterToolStripMenuItem.Click
        Using Register As New frmLicenseKey
            Register.ShowDialog(Me)
        End Using
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        Try
            HTMLHelpContents(1, "")
        Catch ex As Exception
            lbStatus.Text = "Error opening Help."
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error opening Help")
        End Try
    End Sub
End Class
