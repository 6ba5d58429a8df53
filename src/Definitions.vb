' Collects the numeric command identifiers for the program's menus, toolbars, panes, ribbon, task
' pad and import panel, along with Windows key and accelerator constants and the interop
' declarations for the directory container-browse dialog. The identifiers are plain Short
' constants grouped under banners. Some are defined in terms of others, such as the pane IDs that
' reuse view IDs. Some groups reuse numbers that also appear in other groups, so one number can
' stand for different commands. To browse, a caller fills a DsBrowseInfo, passes it ByRef to
' LibWrap.DsBrowseForContainerW, compares the Integer result with LibWrap.BrowseStatus and reads
' the selection back from the structure.
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' Members of a VB Module are shared and can be used without the module name, so every constant
''' here is reachable from the rest of the project as a bare identifier, and renaming one affects
''' every file that uses it.
''' </summary>
Module Definitions

    '****************************************************************************
    '*                              MENU                                        *
    '****************************************************************************
    Public Const ID_FILE_NEW_FILE As Short = 100
    ''' <summary>
    ''' The File entries and the toolbar entries 102, 103 and 106 interleave, so together with
    ''' ID_VIEW_LOG they fill 100 through 113 once each; a new ID in that range has to avoid all of
    ''' them.
    ''' </summary>
    Public Const ID_FILE_PRINT As Short = 101
    Public Const ID_FILE_OPEN_SOLUTION As Short = 104
    Public Const ID_FILE_CLOSE_SOLUTION As Short = 105
    Public Const ID_FILE_SAVE As Short = 107
    Public Const ID_FILE_CLOSE As Short = 108
    Public Const ID_FILE_OPEN_PROJECT As Short = 109
    Public Const ID_FILE_SAVE_AS As Short = 110
    Public Const ID_FILE_PRINT_SETUP As Short = 111
    Public Const ID_FILE_EXIT As Short = 112
    Public Const ID_VIEW_LOG As Short = 113
    Public Const ID_PROJECT_NEW As Short = 120
    Public Const ID_PROJECT_EXIST As Short = 121
    Public Const ID_PROJECT_ADD_CLASS As Short = 122
    Public Const ID_DOMAINNAMES As Short = 130
    ''' <summary>
    ''' Value 3 sits far below the 100+ command range around it and equals ID_TASKITEM_SEARCH, so it
    ''' cannot be told apart from that task item by number alone.
    ''' </summary>
    Public Const User As Short = 3


    '****************************************************************************
    '*                            TOOLBAR                                       *
    '****************************************************************************
    Public Const ID_TOOLBAR_ADD_USER As Short = 102
    Public Const ID_TOOLBAR_IMPORT_USERS As Short = 106
    Public Const ID_TOOLBAR_TASKS_USERS As Short = 103


    '****************************************************************************
    '*                            DUBUG                                         *
    '****************************************************************************
    Public Const ID_DEBUG_START As Short = 140
    Public Const ID_DEBUG_WITHOUT_DEBUGGING As Short = 141
    Public Const ID_WINDOWS_OUTPUT As Short = 142
    Public Const ID_DEBUG_CONFIGURATION As Short = 143
    Public Const ID_WINDOW_HIDEALL As Short = 144
    Public Const ID_WINDOWS_SITES As Short = 146
    ''' <summary>
    ''' Templates is 145 and sites is 146 even though they are declared in the other order;
    ''' declaration order has no effect on constant values.
    ''' </summary>
    Public Const ID_WINDOWS_TEMPLATES As Short = 145
    Public Const ID_WINDOW_NEW As Short = 150

    '****************************************************************************
    '*                              HELP                                        *
    '****************************************************************************
    Public Const ID_HELP_DYNAMIC As Short = 160

    '****************************************************************************
    '*                     VIEW - RESOURCE VIEW HELP                            *
    '****************************************************************************
    Public Const ID_VIEW_POWERSHELL As Short = 159
    ''' <summary>
    ''' ID_VIEW_POWERSHELL (159) sits outside the 168 to 179 run used by the other view entries, one
    ''' below the 160 used by ID_HELP_DYNAMIC and ID_RIBBON_ABOUT.
    ''' </summary>
    Public Const ID_VIEW_CSVIMPORT As Short = 168
    Public Const ID_VIEW_UMGROUPS As Short = 169
    Public Const ID_VIEW_CLASSVIEW As Short = 170
    Public Const ID_VIEW_RESOURCESVIEW As Short = 171
    Public Const ID_VIEW_SOLUTION As Short = 172
    Public Const ID_VIEW_SETTINGS As Short = 173
    Public Const ID_VIEW_PROPERTIES As Short = 174
    Public Const ID_VIEW_SITE_PROPERTIES As Short = 175
    Public Const ID_VIEW_CREATE_USER As Short = 176
    Public Const ID_VIEW_W2K_PROPERTIES As Short = 177
    Public Const ID_VIEW_EXCHANGE55_PROPERTIES As Short = 178
    Public Const ID_VIEW_GROUPS As Short = 179

    Public Const ID_TOOLBAR_REFRESH As Short = 180
    Public Const ID_TOOLBAR_SEARCH As Short = 181
    Public Const ID_TOOLBAR_HELP As Short = 182

    Public Const ID_ACCOUNT_PASSWORDRESET As Short = 183
    Public Const ID_ACCOUNT_RENAME As Short = 184
    Public Const ID_ACCOUNT_ENABLED As Short = 185
    Public Const ID_ACCOUNT_DISABLED As Short = 186
    Public Const ID_ACCOUNT_LOCKED As Short = 187
    Public Const ID_ACCOUNT_UNLOCK As Short = 188
    Public Const ID_ACCOUNT_MOVE As Short = 189
    Public Const ID_ACCOUNT_DELETE As Short = 190
    Public Const ID_ACCOUNT_FOLDER As Short = 191
    Public Const ID_ACCOUNT_PROFILE As Short = 192

    Public Const ID_BROWSER_REFRESH As Short = 193
    Public Const ID_BROWSER_HOME As Short = 194
    Public Const ID_BROWSER_SEARCH As Short = 195
    Public Const ID_BROWSER_ADDTOFAVORITE As Short = 197
    Public Const ID_BROWSER_SYNC As Short = 198
    Public Const ID_BROWSER_PREV As Short = 199
    Public Const ID_BROWSER_NEXT As Short = 200
    Public Const ID_BROWSER_FONT As Short = 201
    Public Const ID_BROWSER_URL As Short = 202

    Public Const ID_ADTREE_ADDOU As Short = 196


    '****************************************************************************
    '*                           OUTPUT                                         *
    '****************************************************************************
    Public Const ID_OUTPUT_DETAIL As Short = 301
    Public Const ID_OUTPUT_LIST As Short = 303
    Public Const ID_OUTPUT_ICONS As Short = 302
    Public Const ID_OUTPUT_ADD As Short = 304
    Public Const ID_OUTPUT_DELETE As Short = 305
    Public Const ID_OUTPUT_COPY As Short = 306
    Public Const ID_OUTPUT_RENAME As Short = 307
    Public Const ID_OUTPUT_CLEAR As Short = 308
    ''' <summary>
    ''' Defined as ID_VIEW_LOG, so the output pane's view command and the log view command share the
    ''' value 113, and renumbering ID_VIEW_LOG moves both.
    ''' </summary>
    Public Const ID_OUTPUT_VIEW As Short = ID_VIEW_LOG
    Public Const ID_OUTPUT_DELETE_LOG As Short = 309
    Public Const ID_OUTPUT_LISTVIEW As Short = 310
    Public Const ID_OUTPUT_PASTE As Short = 311


    '****************************************************************************
    '*                         WINDOWS PANEL                                    *
    '****************************************************************************

    Public Const ID_PROFILEPATH As Short = 400
    Public Const ID_PROFILESHARE As Short = 401
    Public Const ID_PROFILEDIRPATH As Short = 402
    ''' <summary>
    ''' The V2 profile path ID takes 410, after the share-point IDs 408 and 409, so 400 through 410
    ''' are all in use by this group.
    ''' </summary>
    Public Const ID_PROFILEDIRPATHV2 As Short = 410

    Public Const ID_HOMEPATH As Short = 403
    Public Const ID_HOMESHARE As Short = 404
    Public Const ID_HOMEDIRPATH As Short = 405
    Public Const ID_HOMEDRIVELETTER As Short = 406
    Public Const ID_LOGONSCRIPT As Short = 407
    Public Const ID_HOMESHAREPOINT As Short = 408
    Public Const ID_PROFILESHAREPOINT As Short = 409

    ''' <summary>
    ''' The server and Exchange settings run contiguously from 499 to 509; 400 is also taken by
    ''' ID_RIBBON_GROUP, so the profile and ribbon groups overlap there.
    ''' </summary>
    Public Const ID_PROFILESERVER As Short = 499
    Public Const ID_HOMESERVER As Short = 500
    Public Const ID_EXCHANGESERVER As Short = 501
    Public Const ID_EXCHANGESITE As Short = 502
    Public Const ID_EXCHANGEORG As Short = 503
    Public Const ID_EXCHANGEORG2000 As Short = 504
    Public Const ID_EXCHANGEGROUP As Short = 505
    Public Const ID_EXCHANGESTORE As Short = 506
    Public Const ID_EXCHANGEMODE As Short = 507
    Public Const ID_EXCHANGESERVER2000 As Short = 508
    Public Const ID_POWERSHELLEXE As Short = 509

    ''' <summary>
    ''' Each pane ID defined from a view ID follows it automatically, so the command that shows a
    ''' pane and the pane's own identifier stay equal if the view constant changes.
    ''' </summary>
    Public Const ID_PANE_CLASSVIEW As Short = ID_VIEW_CLASSVIEW
    Public Const ID_PANE_SOLUTIONVIEW As Short = ID_VIEW_SOLUTION
    Public Const ID_PANE_PROPERTIES As Short = ID_VIEW_PROPERTIES
    Public Const ID_PANE_OUTPUT As Short = ID_WINDOWS_OUTPUT
    Public Const ID_PANE_RESOURCEVIEW As Short = ID_VIEW_RESOURCESVIEW
    Public Const ID_PANE_SITES As Short = ID_WINDOWS_SITES
    Public Const ID_PANE_TEMPLATES As Short = ID_WINDOWS_TEMPLATES
    Public Const ID_PANE_SITE_PROPERTIES As Short = ID_VIEW_SITE_PROPERTIES
    Public Const ID_PANE_CREATE_USER As Short = ID_VIEW_CREATE_USER
    Public Const ID_PANE_W2K_PROPERTIES As Short = ID_VIEW_W2K_PROPERTIES
    Public Const ID_PANE_GROUPS As Short = ID_VIEW_GROUPS
    ''' <summary>
    ''' These two repeat 169 and 168 as literals rather than referring to ID_VIEW_UMGROUPS and
    ''' ID_VIEW_CSVIMPORT, so renumbering those view constants would leave these panes on the old
    ''' values.
    ''' </summary>
    Public Const ID_PANE_UMGROUPS As Short = 169
    Public Const ID_PANE_CSVIMPORT As Short = 168
    Public Const ID_PANE_POWERSHELL As Short = ID_VIEW_POWERSHELL

    ''' <summary>
    ''' 802 is also ID_IMPORT_MIDDLE, so the pane reset command and the import panel's middle-name
    ''' item share one number.
    ''' </summary>
    Public Const ID_PANE_RESET As Short = 802

    '****************************************************************************
    '*                Complex Menu Taskpad                                      *
    '****************************************************************************
    Public Const ID_TASKITEM_HIDECONTENTS As Short = 1
    ''' <summary>
    ''' Task items run 1 to 17 in a range separate from the menu commands; ITEM_GROUPS and
    ''' ITEM_LOGONHOURS reuse 1 and 2, and User reuses 3.
    ''' </summary>
    Public Const ID_TASKITEM_ADDORREMOVE As Short = 2
    Public Const ID_TASKITEM_SEARCH As Short = 3
    Public Const ID_TASKITEM_NEWFOLDER As Short = 4
    Public Const ID_TASKITEM_PUBLISH As Short = 5
    Public Const ID_TASKITEM_SHARE As Short = 6
    Public Const ID_TASKITEM_SETUPSAMNAME As Short = 7
    Public Const ID_TASKITEM_SETUPUPN As Short = 8
    Public Const ID_TASKITEM_SETUPDISPLAYNAME As Short = 9
    Public Const ID_TASKITEM_SETUPCNNAME As Short = 10
    Public Const ID_TASKITEM_DIRECTORYSEC As Short = 11
    Public Const ID_TASKITEM_SHARESEC As Short = 12
    Public Const ID_TASKITEM_DELETE As Short = 13
    Public Const ID_TASKITEM_MOVE As Short = 14
    Public Const ID_TASKITEM_AD As Short = 15
    Public Const ID_TASKITEM_SECURITY As Short = 16
    Public Const ID_TASKITEM_ALL As Short = 17

    ''' <summary>
    ''' &amp;HE800 is 59392, above the Short maximum of 32767, so this constant is an Integer; as a
    ''' Short the same bit pattern would read as a negative number.
    ''' </summary>
    Public Const XTP_ID_TOOLBARLIST As Integer = &HE800

    ''' <summary>
    ''' These are the Windows accelerator-table modifier flags, each a separate bit, so they combine
    ''' with Or: FCONTROL Or FSHIFT gives &amp;HC, which is 12.
    ''' </summary>
    Public Const FSHIFT As Short = &H4S
    Public Const FCONTROL As Short = &H8S
    Public Const FALT As Short = &H10S

    ''' <summary>
    ''' Standard Windows virtual-key codes; the S suffix types each hexadecimal literal as Short so
    ''' it matches the declared type without conversion.
    ''' </summary>
    Public Const VK_BACK As Short = &H8S
    Public Const VK_TAB As Short = &H9S
    Public Const VK_ESCAPE As Short = &H1BS
    Public Const VK_SPACE As Short = &H20S
    Public Const VK_PRIOR As Short = &H21S
    Public Const VK_NEXT As Short = &H22S
    Public Const VK_END As Short = &H23S
    Public Const VK_HOME As Short = &H24S
    Public Const VK_LEFT As Short = &H25S
    Public Const VK_UP As Short = &H26S
    Public Const VK_RIGHT As Short = &H27S
    Public Const VK_DOWN As Short = &H28S
    Public Const VK_INSERT As Short = &H2DS
    Public Const VK_DELETE As Short = &H2ES
    Public Const VK_MULTIPLY As Short = &H6AS
    Public Const VK_ADD As Short = &H6BS
    Public Const VK_SEPARATOR As Short = &H6CS
    Public Const VK_SUBTRACT As Short = &H6DS
    Public Const VK_DECIMAL As Short = &H6ES
    Public Const VK_DIVIDE As Short = &H6FS
    ''' <summary>
    ''' F1 through F12 are consecutive, &amp;H70 to &amp;H7B, so the code for Fn is VK_F1 + n - 1;
    ''' for example, F5 gives &amp;H70 + 4 = &amp;H74, which is 116.
    ''' </summary>
    Public Const VK_F1 As Short = &H70S
    Public Const VK_F2 As Short = &H71S
    Public Const VK_F3 As Short = &H72S
    Public Const VK_F4 As Short = &H73S
    Public Const VK_F5 As Short = &H74S
    Public Const VK_F6 As Short = &H75S
    Public Const VK_F7 As Short = &H76S
    Public Const VK_F8 As Short = &H77S
    Public Const VK_F9 As Short = &H78S
    Public Const VK_F10 As Short = &H79S
    Public Const VK_F11 As Short = &H7AS
    Public Const VK_F12 As Short = &H7BS


    '****************************************************************************
    '*                Theme Panel                                               *
    '****************************************************************************
    Public Const ID_THEME_OFFICE2000 As Short = 230
    ''' <summary>
    ''' Theme choices occupy 230 through 242 with no gaps; ID_TASKPANEL_ANIMATION at 237 is inside
    ''' that run, so a new theme ID has to start at 243 or later to stay clear of it.
    ''' </summary>
    Public Const ID_THEME_OFFICE2003 As Short = 231
    Public Const ID_THEME_NATIVE As Short = 232
    Public Const ID_THEME_OFFICE2000_PLAIN As Short = 233
    Public Const ID_THEME_OFFICEXP_PLAIN As Short = 234
    Public Const ID_THEME_OFFICE2003_PLAIN As Short = 235
    Public Const ID_THEME_NATIVE_PLAIN As Short = 236
    Public Const ID_TASKPANEL_ANIMATION As Short = 237
    Public Const ID_THEME_SYSTEM As Short = 238
    Public Const ID_THEME_VISTA As Short = 239
    Public Const ID_THEME_BLACK As Short = 240
    Public Const ID_THEME_BLUE As Short = 241
    Public Const ID_THEME_SILVER As Short = 242

    '****************************************************************************
    '*                Import Panel                                              *
    '****************************************************************************
    Public Const ID_IMPORT_SORT As Short = 800
    ''' <summary>
    ''' Import items 800 through 808 overlap other groups: 800 is also ID_RIBBON_DISPLAYNAME and 802
    ''' is also ID_PANE_RESET.
    ''' </summary>
    Public Const ID_IMPORT_FIRST As Short = 801
    Public Const ID_IMPORT_MIDDLE As Short = 802
    Public Const ID_IMPORT_LAST As Short = 803
    Public Const ID_IMPORT_USERID As Short = 804
    Public Const ID_IMPORT_PASSWORD As Short = 805
    Public Const ID_IMPORT_GROUP As Short = 806
    Public Const ID_IMPORT_IMPORTx As Short = 807
    Public Const ID_IMPORT_USERCN As Short = 808

    '****************************************************************************
    '*                License Dialog                                            *
    '****************************************************************************
    Public Const ID_HELP_LICENSE As Short = 820
    Public Const ID_CUSTOM_PANE As Short = 5467
    Public Const ID_CUSTOM_PANE2 As Short = 5468

    '****************************************************************************
    '*                Ribbon Controls                                           *
    '****************************************************************************

    Public Const ID_RIBBON_TAB As Short = 300
    ''' <summary>
    ''' 400 equals ID_PROFILEPATH, and ID_RIBBON_TAB at 300 falls just below the output commands
    ''' that start at 301.
    ''' </summary>
    Public Const ID_RIBBON_GROUP As Short = 400


    ''' <summary>
    ''' The ribbon option groups step through separate hundreds and tens (790s, 830s, 840s, 850s,
    ''' 860s, 900, 920s), which leaves room to add items inside each group without collisions.
    ''' </summary>
    Public Const ID_RIBBON_CONFIRMDELETE As Short = 790
    Public Const ID_RIBBON_CONFIRMPWDRESETS As Short = 791
    Public Const ID_RIBBON_DELETEPROFILE As Short = 792
    Public Const ID_RIBBON_USEADMINSHARE As Short = 793
    Public Const ID_RIBBON_DISPLAYNAME As Short = 800

    Public Const ID_RIBBON_RANDOMPWD As Short = 830
    Public Const ID_RIBBON_LENGTH As Short = 831
    Public Const ID_RIBBON_SIMPLE As Short = 832
    Public Const ID_RIBBON_COMPLEX As Short = 833

    Public Const ID_RIBBON_LOGGINGNONE As Short = 850
    Public Const ID_RIBBON_LOGGINGNORMAL As Short = 851
    Public Const ID_RIBBON_LOGGINGDEBUG As Short = 852
    ''' <summary>
    ''' Folder (854) and share (853) are declared in reverse numeric order after the three logging
    ''' levels 850 to 852; only the values matter.
    ''' </summary>
    Public Const ID_RIBBON_FOLDER As Short = 854
    Public Const ID_RIBBON_SHARE As Short = 853

    Public Const ID_RIBBON_DBPATH As Short = 860
    Public Const ID_RIBBON_DPASSWORD As Short = 861
    Public Const ID_RIBBON_RUNCMDS As Short = 862
    ''' <summary>
    ''' The about entries take 160 and 161, so ID_RIBBON_ABOUT equals ID_HELP_DYNAMIC and both raise
    ''' the same number.
    ''' </summary>
    Public Const ID_RIBBON_ABOUT As Short = 160
    Public Const ID_RIBBON_ABOUT2 As Short = 161

    Public Const ID_RIBBON_SAMACCOUNT As Short = 840
    Public Const ID_RIBBON_CNNAME As Short = 841
    Public Const ID_RIBBON_UPN As Short = 842
    Public Const ID_RIBBON_DISPLAY As Short = 843

    Public Const ID_RIBBON_DC As Short = 900

    Public Const ID_RIBBON_FORCEPWDCHANGE As Short = 920
    Public Const ID_RIBBON_DISABLEACCOUNT As Short = 921
    Public Const ID_RIBBON_PWDNVREXPIRE As Short = 922
    Public Const ID_RIBBON_USRCANTCHANGEPWD As Short = 923

    '****************************************************************************
    '*                Groups Tab                                                *
    '****************************************************************************
    Public Const ITEM_GROUPS As Short = 1
    ''' <summary>
    ''' Groups tab items are numbered from 1 independently of all the command IDs above.
    ''' </summary>
    Public Const ITEM_LOGONHOURS As Short = 2

    '****************************************************************************
    '*                Sites and Service Type                                    *
    '****************************************************************************
    Public Enum fNSR
        ''' <summary>
        ''' No values are given, so the members take 0 through 5 in declaration order; inserting or
        ''' reordering a member changes the numbers of every member after it.
        ''' </summary>
        f_NEW_FULL
        f_REVOKE
        f_SET_CHANGE
        f_SET_FULL
        f_SET_READ
        f_SET_NOACCESS
    End Enum

    '****************************************************************************
    '*                Send Message to Status Console                            *
    '****************************************************************************
    ' Select folder to save disabled users
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure DsBrowseInfo
        ''' <summary>
        ''' A Const inside a structure is not an instance field, so MAX_PATH adds no bytes to the
        ''' marshaled layout.
        ''' </summary>
        Const MAX_PATH As Integer = 256
        ''' <summary>
        ''' Sequential layout requires the fields to stay in exactly this order and type to match
        ''' the native browse structure; Size has to hold the structure's marshaled byte size, as
        ''' from Marshal.SizeOf, for the native side to accept it.
        ''' </summary>
        Dim Size As Integer
        Dim OwnerHandle As IntPtr
        ''' <summary>
        ''' With CharSet.Unicode, each String field is marshaled as a pointer to a UTF-16 string
        ''' instead of being embedded inline.
        ''' </summary>
        Dim Caption As String
        Dim Title As String
        Dim Root As String
        ''' <summary>
        ''' PathSize is the capacity in characters of the buffer behind Path; the dialog writes the
        ''' selected container's path there, and the ByRef call copies it back into this field on
        ''' return.
        ''' </summary>
        Dim Path As String
        Dim PathSize As Integer
        Dim Flags As Integer
        Dim Callback As IntPtr
        Dim Param As IntPtr
        Dim ReturnFormat As Integer
        Dim UserName As String
        Dim Password As String
        ''' <summary>
        ''' ObjectClass and ObjectClassSize follow the same pattern as Path and PathSize: a string
        ''' buffer and its character capacity.
        ''' </summary>
        Dim ObjectClass As String
        Dim ObjectClassSize As Integer
    End Structure

    ''' <summary>
    ''' Nested in the module, so outside code refers to it as LibWrap and reaches its members
    ''' through the type name.
    ''' </summary>
    Public Class LibWrap
        ''' <summary>
        ''' These values mirror the dialog's Integer return: 1 (IDOK) when the user picks a
        ''' container, 2 (IDCANCEL) when the user dismisses it, and -1 on failure. The declared
        ''' function returns a plain Integer, so the result is compared with CInt of these members;
        ''' the selection itself comes back in info.Path, not in the return value.
        ''' </summary>
        Public Enum BrowseStatus
            BrowseError = -1
            BrowseOk = 1
            BrowseCancel = 2
        End Enum


        ''' <summary>
        ''' DSBI_ENTIREDIRECTORY is a value for DsBrowseInfo.Flags, and ADS_FORMAT_WINDOWS is an
        ''' ADS_FORMAT_ENUM value for DsBrowseInfo.ReturnFormat. The declaration below binds by
        ''' exact name to the wide entry point in dsuiext.dll and passes the structure by reference,
        ''' so the fields are marshaled in and back out.
        ''' </summary>
        Public Const DSBI_ENTIREDIRECTORY As Integer = &H90000
        Public Const ADS_FORMAT_WINDOWS As Integer = &H1
        ''' <summary>
        ''' Browse for org unit.
        ''' </summary>
        ''' <param name="info">Initial information (root, path).</param>
        ''' <returns>Selected ou</returns>
        Public Declare Unicode Function DsBrowseForContainerW Lib "dsuiext.dll" (ByRef info As DsBrowseInfo) As Integer


    End Class

End Module
