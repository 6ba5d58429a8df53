' Holds the program's shared state as module-level fields and constants, visible to every file
' that imports the module. The constants supply registry subkey suffixes, account and group flag
' values, status words, and the category and property names that grids display. The fields carry
' settings, counters, single form instances and collections filled at run time. GetDomainNames
' fills DOMAINNAMES, and frmW2KPropertyGrid loads and saves PGADProperties. Connection strings
' built from strProvider and DBPATH reach the database file.
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports System.Data.OleDb
Imports DevComponents.DotNetBar
Imports System.Xml
Imports System.Drawing
Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.Reflection
Imports DevComponents.DotNetBar.Controls
Imports System.Windows.Forms
Imports System.Management.Automation
Imports UAM.CustomCls

Module Global_Variables


    'register string
    Public Const RegKey As String = "Software\LantaNix\UAM"
    ''' <summary>
    ''' Each suffix is appended to RegKey to form a subkey path, so RegKey &amp; MAILKEY ends in
    ''' "\Mail".
    ''' </summary>
    Public Const MAILKEY As String = "\Mail"
    Public Const SETUPKEY As String = "\Setup"
    Public Const PREFERENCEKEY As String = "\Preferences"
    Public Const VERSIONKEY As String = "\Version"
    Public Const CUSTOMKEY As String = "\Custom"
    Public Const UMKEY As String = "\UM"
    Public Const DUKEY As String = "\DU"
    Public Const ADOKEY As String = "\ADO"

    Public Const COMPLETED As String = "Completed"
    ''' <summary>
    ''' Matches the "Error" text that Get_Primary_DCName returns on failure.
    ''' </summary>
    Public Const ERRORS As String = "Error"

    ''' <summary>
    ''' These are bit flags that combine with Or: &amp;H40 is 64, &amp;H10000 is 65536, and 64 Or
    ''' 65536 gives 65600. The lockout value 16 is &amp;H10.
    ''' </summary>
    Public Const UF_PASSWORD_CANT_CHANGE As Short = &H40S
    Public Const UF_DONT_EXPIRE_PASSWD As Integer = &H10000 ' never expires - Domain Only
    Public Const UF_LOCKOUT As Short = 16
    Public Const Ready As String = "Ready."
    Public Const AlreadyExist As String = " Already Exist "

    Public Const CONFIRM_DELETE As String = "ConfirmDeletes"
    Public Const CONFIRM_RESET As String = "ConfirmResets"
    Public Const CHECK_ADMIN As String = "CheckAdminRights"

    Public Const SPACER As String = "**************************************************************"
    Public Const Import_Err_File As String = "Import.err"
    Public Const MDB_FILE As String = "UAM.mdb"

    Public Const GREEN As String = "GREEN"
    Public Const RED As String = "RED"
    Public Const YELLOW As String = "YELLOW"
    Public Const LDAP As String = "LDAP://"
    Public Const Check1 As String = "KOQ3"
    Public Const FileMove As Short = 1
    Public Const FileCopy As Short = 2
    Public Const FileDelete As Short = 3

    ''' <summary>
    ''' Chr(34) appends a double quote, which a VB string literal can't hold without doubling it, so
    ''' the set has 16 characters.
    ''' </summary>
    Public Const CheckArray As String = ",<>?=+/\*[]{};:" & Chr(34)
    Public Const Warning As String = "This Over rides the preferences setting. Be careful using" & vbCrLf & _
     "this option as UAM will not prompt when deleting user directories." & vbCrLf & vbCrLf & _
     "Only use this setting if you are sure the Usermanger settings are correct for all users." & vbCrLf & _
    "Make sure you have a current backup."
    Public USR As ActiveDs.IADsUser
    Public Domain

    Public objPS As PowerShell

    Public Const OUTPUT_BUFFER As Short = 2
    Public Maildeletion As Boolean
    Public Timed As Boolean
    Public Licensed As Boolean
    Public Mail_Attribute_Error As Boolean
    Public ImportUser As Boolean
    Public pos1 As Short
    Public Use_ALTID As Boolean ' for exports to include AD altId 

    Public Const LICENCE_TEXT As String = "To enable this function you must Purchase a License Key" & vbCrLf & "See the Help Register Box for Info"
    Public Const TITLE_TEXT As String = "User Account Manager"
    Public Number_of_Imported_Users As Short
    Public Current_Import_Record As Short
    Public Const EXPIRE_YEAR As Short = 2004
    Public Const EXPIRE_MONTH As Short = 5
    Public STOP_ON_ERROR As Boolean
    Public STOP_ON_WARNING As Boolean
    Public ImportGroupNum As Short
    Public Hide_cmd As Short
    Public Wait As Boolean
    Public SharePerm As Boolean
    ' ADS_GROUP_TYPE_ENUM values (for Windows NT/Windows 2000 domains only)
    Public Const ADS_GROUP_TYPE_GLOBAL_GROUP As Short = &H2
    Public Const ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP As Short = &H4
    Public Const ADS_GROUP_TYPE_UNIVERSAL_GROUP As Short = &H8
    ''' <summary>
    ''' Typed Integer because &amp;H80000000 is the sign bit, -2147483648, which a Short can't hold.
    ''' A security-enabled global group is &amp;H2 Or &amp;H80000000 = -2147483646.
    ''' </summary>
    Public Const ADS_GROUP_TYPE_SECURITY_ENABLED As Integer = &H80000000
    ''' <summary>
    ''' GetDomainNames shows its error box only when this equals Logging_Mode.debugging.
    ''' </summary>
    Public Logging As Logging_Mode
    Public Domain_Mode As Domain_Type
    Public nodX As Windows.Forms.TreeNode
    Public Group_Count As Short
    Public User_Count As Integer
    Public Inc_number As Boolean
    Public inc As Short

    'Forms
    Public frmTemplateProperty_Grid As frmTemplatePropertyGrid
    Public frmSitePropertyGrid As frmSitePropertyGrid
    Public frmTreeView As frmTreeView_AD
    Public frmLog As frmLogs
    Public frmSites As frmServers
    Public frmTemplates As frmTemplate
    Public frmCreateUser As frmCreateNewUser
    Public frmW2K As frmW2KPropertyGrid
    Public frmShowGroups As frmAddGroups
    ''' <summary>
    ''' frmCSVImport and frmImportUsers share the frmImport type, just as frmSitePropertyGrid and
    ''' frmSiteProperty share frmSitePropertyGrid. Each is still a separate field holding its own
    ''' reference.
    ''' </summary>
    Public frmCSVImport As frmImport
    Public frmImportUsers As frmImport
    Public frmPS As frmPowershell
    Public frmSiteProperty As frmSitePropertyGrid
    Public frmSecurity As frmSecurityPermissions
    Public frmLogon As frmLogonHours
    Public frmAccountType As frmAccountTypes
    Public frmMultiUser As frmMulti_User
    Public SHOW_SUB_OU As Boolean
    Public Users_Loaded As Boolean

    Public USERNAMESET As Short ' set when user names are selected in tree view
    Public GroupsForm As Boolean ' used to set the UI state
    Public ColumnFirstName As Short
    Public ColumnMiddleName As Short
    Public ColumnLastName As Short
    Public ColumnPwdName As Short
    Public ColumnUserIDName As Short
    Public ColumnUserCNName As Short
    Public SaveOnExit As Boolean
    Public SearchPaneMenu As Boolean

    Public Summary_Log As Short
    Public ImportErr_Log As Short
    Public Creation_date As Date
    Public SubTask As Short
    Public SET_TASK As SETTASK
    Public arrstrDCs() As String ' Array of DCs
    Public PS_VERSION As Boolean
    Public [Async] As Boolean
    Public xmlString As String
    Public USER_ERROR As ErrorLevel

    Public SL As StreamWriter

    'Property grid names
    Public Const PGHOMESERVER As String = "Home Server"
    Public Const PGPROFILESERVER As String = "Profile Server"
    Public Const PGEXCHANGEVERSION As String = "Exchange Version"
    Public Const PGEXCHANGESERVER As String = "Exchange Server"
    Public Const PGEXCHANGEORG As String = "Mailbox Organization"
    Public Const PGEXCHANGEGROUP As String = "Mailbox Group"
    Public Const PGEXCHANGESTORE As String = "Mailbox Store/Database"
    Public Const PGHOMEFOLDER As String = "ADUC - Home Folder"
    Public Const PGDRIVELETTER As String = "Drive Letter"
    Public Const PGPROFILEFOLDER As String = "ADUC - Profile Path"
    Public Const PGLOGONSCRIPT As String = "Logon Script"
    Public Const PGHOMEPATH As String = "Home Path"
    Public Const PGHOMESHARE As String = "Home Share"
    Public Const PGPROFILEPATH As String = "Profile Path"
    Public Const PGPROFILEV2PATH As String = "Profile Path .VX"
    Public Const PGPROFILESHARE As String = "Profile Share"
    Public Const PGSHAREPOINTHOME As String = "Home Share Point"
    Public Const PGSHAREPOINTPROFILE As String = "Profile Share Point"
    Public Const PGVARIABLES As String = "Variables"
    ''' <summary>
    ''' These three category names match the literal text frmW2KPropertyGrid passes when it builds
    ''' properties, so any change must be made in both places.
    ''' </summary>
    Public Const ADString As String = "AD String Attributes"
    Public Const ADBoolean As String = "AD Boolean Attributes"
    Public Const ADOther As String = "AD Other Attributes"
    Public Const LayoutFile As String = "Layout.xml"
    Public Const RemoveChrsSAMAccountname As String = "ChrsToRemoveSAMAccountName"
    Public Const RemoveChrsCNName As String = "ChrsToRemoveCNName"
    Public Const RemoveChrsUPN As String = "ChrsToRemoveUPN"

    Public bt As New clsPGButton

    Public LOG_Path As String = ""
    Public LOG_FILE As String = ""
    Public strDomain As String = ""
    Public DNName As String = ""
    Public retval As String = ""
    Public RET As String = ""
    Public lic_key As String = ""
    Public Name_key As String = ""
    Public Err_Log As String = ""
    Public Err_Text As String = ""
    Public Temp_String As String = ""
    Public Temp1_String As String = ""
    Public WinNTDomainName As String = ""
    Public COPY_TEMPLATE_GUID As String = ""
    Public COPY_SERVER_GUID As String = ""
    Public txtExchOrganization As String = ""
    Public strRecipContainer As String = ""
    Public recp As String = ""
    Public NextLine As String = ""


    ''' <summary>
    ''' Upper bound 100, so there are 101 slots, indexes 0 to 100.
    ''' </summary>
    Public IMPORTV(100) As String
    Public Executethis As New clsShell
    ''' <summary>
    ''' 21 bytes (indexes 0 to 20) give 168 bits, one per hour of a 7-day week, which is the size of
    ''' the Active Directory logonHours value.
    ''' </summary>
    Public Logon_Time(20) As Byte

    Public DNSServer As String = ""
    Public OU_MANAGE As String = ""
    Public HomeShare_T As String = ""
    Public ProfileShare_T As String = ""
    ''' <summary>
    ''' GetDomainNames only appends to this list, each AD domain adding its DNS name and then its
    ''' NetBIOS name, so a second call lists every name twice.
    ''' </summary>
    Public DOMAINNAMES As New List(Of String)
    ''' <summary>
    ''' Concatenated directly before "UAM.mdb" by frmW2KPropertyGrid, so it must be empty or end
    ''' with a path separator; "C:\Data\" gives "C:\Data\UAM.mdb".
    ''' </summary>
    Public DBPATH As String = ""
    Public PSWD As String = ""
    Public strPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.CodeBase)
    ''' <summary>
    ''' CodeBase is a URI, so its local path names the program's folder on Windows and under Mono;
    ''' for example "file:///C:/Apps/UAM/UAM.exe" gives "C:\Apps\UAM\Settings.xml".
    ''' </summary>
    Public strXMLFile As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(New Uri(System.Reflection.Assembly.GetExecutingAssembly.CodeBase).LocalPath), "Settings.xml")
    Public Delete_UserProfile As String = ""
    Public Import_AD_Property As Boolean = False
    Public AD_Property As String = ""
    Public PDC As String = ""
    Public StrConnect_Server As String = "Any DC" ' nothing sets it: "Any DC" binds to the domain, as CreateUser reads it
    Public Search As String = ""
    Public USERERROR As Int32 = 0
    Public USERWARNING As Int32 = 0

    ''' <summary>
    ''' frmW2KPropertyGrid's Form_Load appends DBPATH and "UAM.mdb;..." to this value, so it must
    ''' end where the data source path begins. Until it is set it is Nothing, which concatenation
    ''' treats as empty.
    ''' </summary>
    Public strProvider As String
    Public PGTemplateProperties As New CustomClass
    ''' <summary>
    ''' Loaded from the W2K table by frmW2KPropertyGrid, bound to its grid, and read back from there
    ''' on every save; the load adds entries to it without clearing it first.
    ''' </summary>
    Public PGADProperties As New CustomClass




End Module
