-- UAM.mdb, the program's database, as plain SQL. The build makes it into an SQLite file beside
-- UAM.exe, which the System.Data.OleDb stand-in opens in place of the Jet (Access) file.
-- Column order follows the program's INSERT ... VALUES statements; Yes/No columns hold 0 or 1.

-- The licence holder's name, or "Unregistered Version" (frmLicenseKey).
CREATE TABLE System (License TEXT);
INSERT INTO System VALUES ('Unregistered Version');

CREATE TABLE Templates (GUID TEXT PRIMARY KEY, Name TEXT, ProfilePath TEXT, HomePath TEXT,
   ADUC_Profile TEXT, ADUC_Home TEXT, ShareProfile TEXT, ShareHome TEXT, HomeSharePoint TEXT,
   ProfileSharePoint TEXT, LoginScript TEXT, HomeDirDrive TEXT, LogonHours TEXT, ProfilePathV2 TEXT);

-- An account type has a template's columns and the GUID of the template it belongs to.
CREATE TABLE AccountTypes (GUID TEXT PRIMARY KEY, Name TEXT, ProfilePath TEXT, HomePath TEXT,
   ADUC_Profile TEXT, ADUC_Home TEXT, ShareProfile TEXT, ShareHome TEXT, HomeSharePoint TEXT,
   ProfileSharePoint TEXT, LoginScript TEXT, HomeDirDrive TEXT, LogonHours TEXT, ProfilePathV2 TEXT,
   ParentGuid TEXT);

-- A template's groups; the primary group's row has GUID = Primary_Group_Guid.
CREATE TABLE Groups (Template_GUID TEXT, GUID TEXT, Primary_Group_Guid TEXT, Name TEXT);

-- GUID is the template's or the account type's.
CREATE TABLE TemplateVariables (GUID TEXT, Template_Variables_Attribute TEXT, Template_Variables_Value TEXT);

-- Directory attributes set on every new user (frmW2KPropertyGrid, SetADAttributes).
CREATE TABLE W2K (TYPE TEXT, Attribute TEXT, Value TEXT);

-- Sites: the home, profile and mail servers. EX_VERSION is N of Settings/PowerShell/ExVersions/versionN.
CREATE TABLE Server (GUID TEXT PRIMARY KEY, Name TEXT, NTSRV TEXT, ProfileServer TEXT,
   Exchsvr TEXT, ExchOrg TEXT, Exchsite TEXT, ExchStore TEXT, EX_VERSION INTEGER);
INSERT INTO Server VALUES ('5D1E7A40S', 'Main Site', 'FS01', '', 'EX01', 'First Organization',
   'First Storage Group', 'Mailbox Database', 1);

-- The mailbox commands run in the Exchange session (CreateUser, Delete_User). %Username% is the
-- account name (SamAccountName) both when creating and when deleting.
CREATE TABLE PowerShell (CMD_add TEXT, CMD_DELETE TEXT, DC TEXT, PowerShellServer TEXT, Debug BOOLEAN);
INSERT INTO PowerShell VALUES ('Enable-Mailbox -Identity ''%Domain%\%Username%'' -Database ''%Database_Name%''',
   'Disable-Mailbox -Identity ''%Username%'' -Confirm:$false', '', 'EX01', 0);

-- NTFS rights set on a new user's folders, and permissions on its shares.
CREATE TABLE Dir_Security (Name TEXT, Access TEXT, Owner TEXT, "Replace" BOOLEAN);
CREATE TABLE SharePermissions (Name TEXT, Access TEXT);
