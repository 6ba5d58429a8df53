<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMulti_User
    Inherits DevComponents.DotNetBar.Office2007Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMulti_User))
        Dim Node1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Delete Users", 2, 2)
        Dim Node2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Move OU's", 4, 4)
        Dim Node3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Move Users", New System.Windows.Forms.TreeNode() {Node2})
        Dim Node4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Disable Account", 5, 5)
        Dim Node5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Enable Account")
        Dim Node6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Reset Passwords", 8, 8)
        Dim Node7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Change AD Attributes", 9, 9)
        Dim Node8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Modify Account Settings", New System.Windows.Forms.TreeNode() {Node4, Node5, Node6, Node7})
        Dim Node9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Last Logon Time", 6, 6)
        Dim Node10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Disabled Accounts", 5, 5)
        Dim Node11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Locked Accounts", 7, 7)
        Dim Node12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Scan AD", 3, 3, New System.Windows.Forms.TreeNode() {Node9, Node10, Node11})
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupFilter = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.UserFilter = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.chkSubOU = New System.Windows.Forms.CheckBox()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnShowGroups = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.BtnShowUsers = New System.Windows.Forms.Button()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.GroupList = New System.Windows.Forms.ListView()
        Me.UserList = New System.Windows.Forms.ListView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.gbDeleteAccounts = New System.Windows.Forms.GroupBox()
        Me.chkDelAccount = New System.Windows.Forms.CheckBox()
        Me.chkNoPrompt = New System.Windows.Forms.CheckBox()
        Me.chkRuncmd = New System.Windows.Forms.CheckBox()
        Me.coEmail = New System.Windows.Forms.ComboBox()
        Me.chkMail = New System.Windows.Forms.CheckBox()
        Me.chkDeleteFolders = New System.Windows.Forms.CheckBox()
        Me.chkDeleteShares = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtSelectedOU = New System.Windows.Forms.TextBox()
        Me.btnSelectOU = New System.Windows.Forms.Button()
        Me.Resetpwdbox = New System.Windows.Forms.GroupBox()
        Me.ForcePWDchange = New System.Windows.Forms.CheckBox()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.AD_Change = New System.Windows.Forms.TextBox()
        Me.DescriptionText = New System.Windows.Forms.Label()
        Me.Syntax = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.AD_Properties = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.AD_Append = New System.Windows.Forms.RadioButton()
        Me.AD_Replace = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TreeView2 = New System.Windows.Forms.TreeView()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.clCheckbox = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.btnClearAllUsers = New System.Windows.Forms.Button()
        Me.btnPopulateUsers = New System.Windows.Forms.Button()
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnPrev = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Bar1 = New DevComponents.DotNetBar.Bar()
        Me.lbStatus = New DevComponents.DotNetBar.LabelItem()
        Me.TextBoxX1 = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.SuperTooltip1 = New DevComponents.DotNetBar.SuperTooltip()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gbDeleteAccounts.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Resetpwdbox.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(16, 17)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(992, 494)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupFilter)
        Me.TabPage1.Controls.Add(Me.UserFilter)
        Me.TabPage1.Controls.Add(Me.chkSubOU)
        Me.TabPage1.Controls.Add(Me.btnImport)
        Me.TabPage1.Controls.Add(Me.btnShowGroups)
        Me.TabPage1.Controls.Add(Me.BtnShowUsers)
        Me.TabPage1.Controls.Add(Me.TreeView1)
        Me.TabPage1.Controls.Add(Me.GroupList)
        Me.TabPage1.Controls.Add(Me.UserList)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(984, 468)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Select Users"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupFilter
        '
        Me.GroupFilter.Border.Class = "TextBoxBorder"
        Me.GroupFilter.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupFilter.Location = New System.Drawing.Point(337, 356)
        Me.GroupFilter.Name = "GroupFilter"
        Me.GroupFilter.PreventEnterBeep = True
        Me.GroupFilter.Size = New System.Drawing.Size(266, 20)
        Me.SuperTooltip1.SetSuperTooltip(Me.GroupFilter, New DevComponents.DotNetBar.SuperTooltipInfo("Set group filter -  example", "Blank returns all Groups", "Admin    - Search for Single group" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Admin*   - Search for all Groups that sta" & _
                "rt with Admin" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "*Admin   - Search for groups that end with Admin" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "*Admin*  - Searc" & _
                "h for all groups that contain Admin" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10), Nothing, Nothing, CType(18, DevComponents.DotNetBar.eTooltipColor), True, True, New System.Drawing.Size(300, 120)))
        Me.GroupFilter.TabIndex = 8
        Me.GroupFilter.WatermarkText = "Filter - All Groups"
        '
        'UserFilter
        '
        Me.UserFilter.Border.Class = "TextBoxBorder"
        Me.UserFilter.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UserFilter.Location = New System.Drawing.Point(24, 357)
        Me.UserFilter.Name = "UserFilter"
        Me.UserFilter.PreventEnterBeep = True
        Me.UserFilter.Size = New System.Drawing.Size(285, 20)
        Me.SuperTooltip1.SetSuperTooltip(Me.UserFilter, New DevComponents.DotNetBar.SuperTooltipInfo("Set user filter - example", "User name search uses SamAccountName", "Smith     - Search for user Smith" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Smith*    - Search for a" & _
                "ll users that start with Smith" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "*Smith    - Search for users that end with Smith" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "*Smith*   -" & _
                " Search for all users that contain Smith" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10), Nothing, Nothing, CType(18, DevComponents.DotNetBar.eTooltipColor), True, True, New System.Drawing.Size(275, 110)))
        Me.UserFilter.TabIndex = 7
        Me.UserFilter.WatermarkText = "Filter - All Users"
        '
        'chkSubOU
        '
        Me.chkSubOU.AutoSize = True
        Me.chkSubOU.Location = New System.Drawing.Point(640, 360)
        Me.chkSubOU.Name = "chkSubOU"
        Me.chkSubOU.Size = New System.Drawing.Size(109, 17)
        Me.chkSubOU.TabIndex = 6
        Me.chkSubOU.Text = "Include Sub OU's"
        Me.ToolTip1.SetToolTip(Me.chkSubOU, "Include sub OU's")
        Me.chkSubOU.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Image = My.Resources.Resources.Import_to_Database_16_n_p
        Me.btnImport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnImport.Location = New System.Drawing.Point(799, 405)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(121, 25)
        Me.btnImport.TabIndex = 5
        Me.btnImport.Text = "Import CSV File"
        Me.ToolTip1.SetToolTip(Me.btnImport, "Import users from .csv file")
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnShowGroups
        '
        Me.btnShowGroups.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnShowGroups.ImageIndex = 1
        Me.btnShowGroups.ImageList = Me.ImageList1
        Me.btnShowGroups.Location = New System.Drawing.Point(430, 383)
        Me.btnShowGroups.Name = "btnShowGroups"
        Me.btnShowGroups.Size = New System.Drawing.Size(102, 28)
        Me.btnShowGroups.TabIndex = 4
        Me.btnShowGroups.Text = "Get Groups"
        Me.ToolTip1.SetToolTip(Me.btnShowGroups, "Get all Groups")
        Me.btnShowGroups.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "User")
        Me.ImageList1.Images.SetKeyName(1, "Group")
        Me.ImageList1.Images.SetKeyName(2, "DeleteUser")
        Me.ImageList1.Images.SetKeyName(3, "ScanUser")
        Me.ImageList1.Images.SetKeyName(4, "OU")
        Me.ImageList1.Images.SetKeyName(5, "UserDisabled")
        Me.ImageList1.Images.SetKeyName(6, "Time")
        Me.ImageList1.Images.SetKeyName(7, "Locked")
        Me.ImageList1.Images.SetKeyName(8, "Key")
        Me.ImageList1.Images.SetKeyName(9, "Cog")
        Me.ImageList1.Images.SetKeyName(10, "Server")
        Me.ImageList1.Images.SetKeyName(11, "World")
        '
        'BtnShowUsers
        '
        Me.BtnShowUsers.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnShowUsers.ImageIndex = 0
        Me.BtnShowUsers.ImageList = Me.ImageList1
        Me.BtnShowUsers.Location = New System.Drawing.Point(91, 383)
        Me.BtnShowUsers.Name = "BtnShowUsers"
        Me.BtnShowUsers.Size = New System.Drawing.Size(102, 28)
        Me.BtnShowUsers.TabIndex = 3
        Me.BtnShowUsers.Text = "Get Users"
        Me.ToolTip1.SetToolTip(Me.BtnShowUsers, "Get all users")
        Me.BtnShowUsers.UseVisualStyleBackColor = True
        '
        'TreeView1
        '
        Me.TreeView1.CheckBoxes = True
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.Location = New System.Drawing.Point(640, 49)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(280, 296)
        Me.TreeView1.TabIndex = 2
        '
        'GroupList
        '
        Me.GroupList.CheckBoxes = True
        Me.GroupList.Location = New System.Drawing.Point(337, 42)
        Me.GroupList.Name = "GroupList"
        Me.GroupList.Size = New System.Drawing.Size(266, 299)
        Me.GroupList.SmallImageList = Me.ImageList1
        Me.GroupList.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.GroupList.TabIndex = 1
        Me.GroupList.UseCompatibleStateImageBehavior = False
        Me.GroupList.View = System.Windows.Forms.View.Details
        '
        'UserList
        '
        Me.UserList.AutoArrange = False
        Me.UserList.CheckBoxes = True
        Me.UserList.FullRowSelect = True
        Me.UserList.LabelWrap = False
        Me.UserList.Location = New System.Drawing.Point(24, 42)
        Me.UserList.Name = "UserList"
        Me.UserList.Size = New System.Drawing.Size(285, 303)
        Me.UserList.SmallImageList = Me.ImageList1
        Me.UserList.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.UserList.TabIndex = 0
        Me.UserList.UseCompatibleStateImageBehavior = False
        Me.UserList.View = System.Windows.Forms.View.Details
        '
        'TabPage2
        '
        Me.TabPage2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.TreeView2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(984, 468)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Select Task"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.gbDeleteAccounts)
        Me.GroupBox1.Controls.Add(Me.Resetpwdbox)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.AD_Change)
        Me.GroupBox1.Controls.Add(Me.DescriptionText)
        Me.GroupBox1.Controls.Add(Me.Syntax)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.AD_Properties)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(307, 46)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(651, 401)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        '
        'gbDeleteAccounts
        '
        Me.gbDeleteAccounts.Controls.Add(Me.chkDelAccount)
        Me.gbDeleteAccounts.Controls.Add(Me.chkNoPrompt)
        Me.gbDeleteAccounts.Controls.Add(Me.chkRuncmd)
        Me.gbDeleteAccounts.Controls.Add(Me.coEmail)
        Me.gbDeleteAccounts.Controls.Add(Me.chkMail)
        Me.gbDeleteAccounts.Controls.Add(Me.chkDeleteFolders)
        Me.gbDeleteAccounts.Controls.Add(Me.chkDeleteShares)
        Me.gbDeleteAccounts.Location = New System.Drawing.Point(34, 32)
        Me.gbDeleteAccounts.Name = "gbDeleteAccounts"
        Me.gbDeleteAccounts.Size = New System.Drawing.Size(306, 179)
        Me.gbDeleteAccounts.TabIndex = 15
        Me.gbDeleteAccounts.TabStop = False
        Me.gbDeleteAccounts.Text = "Delete User Accounts"
        Me.gbDeleteAccounts.Visible = False
        '
        'chkDelAccount
        '
        Me.chkDelAccount.AutoSize = True
        Me.chkDelAccount.Location = New System.Drawing.Point(25, 38)
        Me.chkDelAccount.Name = "chkDelAccount"
        Me.chkDelAccount.Size = New System.Drawing.Size(118, 17)
        Me.chkDelAccount.TabIndex = 6
        Me.chkDelAccount.Text = "Delete AD Account"
        Me.chkDelAccount.UseVisualStyleBackColor = True
        '
        'chkNoPrompt
        '
        Me.chkNoPrompt.AutoSize = True
        Me.chkNoPrompt.Location = New System.Drawing.Point(184, 136)
        Me.chkNoPrompt.Name = "chkNoPrompt"
        Me.chkNoPrompt.Size = New System.Drawing.Size(90, 17)
        Me.chkNoPrompt.TabIndex = 5
        Me.chkNoPrompt.Text = "No Prompting"
        Me.chkNoPrompt.UseVisualStyleBackColor = True
        '
        'chkRuncmd
        '
        Me.chkRuncmd.AutoSize = True
        Me.chkRuncmd.Location = New System.Drawing.Point(184, 113)
        Me.chkRuncmd.Name = "chkRuncmd"
        Me.chkRuncmd.Size = New System.Drawing.Size(96, 17)
        Me.chkRuncmd.TabIndex = 4
        Me.chkRuncmd.Text = "Run Command"
        Me.chkRuncmd.UseVisualStyleBackColor = True
        '
        'coEmail
        '
        Me.coEmail.FormattingEnabled = True
        Me.coEmail.Location = New System.Drawing.Point(25, 127)
        Me.coEmail.Name = "coEmail"
        Me.coEmail.Size = New System.Drawing.Size(112, 21)
        Me.coEmail.TabIndex = 3
        '
        'chkMail
        '
        Me.chkMail.AutoSize = True
        Me.chkMail.Location = New System.Drawing.Point(25, 98)
        Me.chkMail.Name = "chkMail"
        Me.chkMail.Size = New System.Drawing.Size(85, 17)
        Me.chkMail.TabIndex = 2
        Me.chkMail.Text = "Delete Email"
        Me.chkMail.UseVisualStyleBackColor = True
        '
        'chkDeleteFolders
        '
        Me.chkDeleteFolders.AutoSize = True
        Me.chkDeleteFolders.Location = New System.Drawing.Point(25, 78)
        Me.chkDeleteFolders.Name = "chkDeleteFolders"
        Me.chkDeleteFolders.Size = New System.Drawing.Size(119, 17)
        Me.chkDeleteFolders.TabIndex = 1
        Me.chkDeleteFolders.Text = "Delete User Folders"
        Me.chkDeleteFolders.UseVisualStyleBackColor = True
        '
        'chkDeleteShares
        '
        Me.chkDeleteShares.AutoSize = True
        Me.chkDeleteShares.Location = New System.Drawing.Point(25, 58)
        Me.chkDeleteShares.Name = "chkDeleteShares"
        Me.chkDeleteShares.Size = New System.Drawing.Size(93, 17)
        Me.chkDeleteShares.TabIndex = 0
        Me.chkDeleteShares.Text = "Delete Shares"
        Me.chkDeleteShares.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtSelectedOU)
        Me.GroupBox3.Controls.Add(Me.btnSelectOU)
        Me.GroupBox3.Location = New System.Drawing.Point(28, 32)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(231, 124)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Move Users to New OU"
        Me.GroupBox3.Visible = False
        '
        'txtSelectedOU
        '
        Me.txtSelectedOU.Location = New System.Drawing.Point(33, 38)
        Me.txtSelectedOU.Name = "txtSelectedOU"
        Me.txtSelectedOU.Size = New System.Drawing.Size(134, 20)
        Me.txtSelectedOU.TabIndex = 11
        '
        'btnSelectOU
        '
        Me.btnSelectOU.Location = New System.Drawing.Point(33, 66)
        Me.btnSelectOU.Name = "btnSelectOU"
        Me.btnSelectOU.Size = New System.Drawing.Size(93, 41)
        Me.btnSelectOU.TabIndex = 10
        Me.btnSelectOU.Text = "Select OU to move to"
        Me.btnSelectOU.UseVisualStyleBackColor = True
        '
        'Resetpwdbox
        '
        Me.Resetpwdbox.Controls.Add(Me.ForcePWDchange)
        Me.Resetpwdbox.Controls.Add(Me.RadioButton3)
        Me.Resetpwdbox.Controls.Add(Me.RadioButton2)
        Me.Resetpwdbox.Controls.Add(Me.RadioButton1)
        Me.Resetpwdbox.Location = New System.Drawing.Point(28, 32)
        Me.Resetpwdbox.Name = "Resetpwdbox"
        Me.Resetpwdbox.Size = New System.Drawing.Size(290, 164)
        Me.Resetpwdbox.TabIndex = 8
        Me.Resetpwdbox.TabStop = False
        Me.Resetpwdbox.Text = "Reset Passwords:"
        Me.Resetpwdbox.Visible = False
        '
        'ForcePWDchange
        '
        Me.ForcePWDchange.AutoSize = True
        Me.ForcePWDchange.Location = New System.Drawing.Point(61, 54)
        Me.ForcePWDchange.Name = "ForcePWDchange"
        Me.ForcePWDchange.Size = New System.Drawing.Size(199, 17)
        Me.ForcePWDchange.TabIndex = 3
        Me.ForcePWDchange.Text = "User to change password next logon"
        Me.ForcePWDchange.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(28, 100)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(198, 17)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "User to change password next logon"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(28, 77)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(153, 17)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "Set Password Not to expire"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(28, 36)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(102, 17)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Reset Password"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 125)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Change to:"
        Me.Label4.Visible = False
        '
        'AD_Change
        '
        Me.AD_Change.Location = New System.Drawing.Point(69, 125)
        Me.AD_Change.Name = "AD_Change"
        Me.AD_Change.Size = New System.Drawing.Size(174, 20)
        Me.AD_Change.TabIndex = 6
        Me.AD_Change.Visible = False
        '
        'DescriptionText
        '
        Me.DescriptionText.Location = New System.Drawing.Point(36, 265)
        Me.DescriptionText.Name = "DescriptionText"
        Me.DescriptionText.Size = New System.Drawing.Size(569, 111)
        Me.DescriptionText.TabIndex = 5
        Me.DescriptionText.Text = "Select a Task from the left. Then click the next Button."
        '
        'Syntax
        '
        Me.Syntax.Location = New System.Drawing.Point(69, 94)
        Me.Syntax.Name = "Syntax"
        Me.Syntax.Size = New System.Drawing.Size(113, 13)
        Me.Syntax.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 94)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Syntax:"
        Me.Label3.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(61, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Select AD Property:"
        Me.Label2.Visible = False
        '
        'AD_Properties
        '
        Me.AD_Properties.FormattingEnabled = True
        Me.AD_Properties.Location = New System.Drawing.Point(69, 60)
        Me.AD_Properties.Name = "AD_Properties"
        Me.AD_Properties.Size = New System.Drawing.Size(180, 21)
        Me.AD_Properties.TabIndex = 1
        Me.AD_Properties.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.AD_Append)
        Me.GroupBox2.Controls.Add(Me.AD_Replace)
        Me.GroupBox2.Location = New System.Drawing.Point(279, 43)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(176, 95)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Multi Value"
        Me.GroupBox2.Visible = False
        '
        'AD_Append
        '
        Me.AD_Append.AutoSize = True
        Me.AD_Append.Location = New System.Drawing.Point(23, 57)
        Me.AD_Append.Name = "AD_Append"
        Me.AD_Append.Size = New System.Drawing.Size(62, 17)
        Me.AD_Append.TabIndex = 1
        Me.AD_Append.Text = "Append"
        Me.AD_Append.UseVisualStyleBackColor = True
        '
        'AD_Replace
        '
        Me.AD_Replace.AutoSize = True
        Me.AD_Replace.Checked = True
        Me.AD_Replace.Location = New System.Drawing.Point(22, 28)
        Me.AD_Replace.Name = "AD_Replace"
        Me.AD_Replace.Size = New System.Drawing.Size(65, 17)
        Me.AD_Replace.TabIndex = 0
        Me.AD_Replace.TabStop = True
        Me.AD_Replace.Text = "Replace"
        Me.AD_Replace.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Select Task"
        '
        'TreeView2
        '
        Me.TreeView2.ImageIndex = 0
        Me.TreeView2.ImageList = Me.ImageList1
        Me.TreeView2.Location = New System.Drawing.Point(6, 46)
        Me.TreeView2.Name = "TreeView2"
        Node1.ImageIndex = 2
        Node1.Name = "Node0"
        Node1.SelectedImageIndex = 2
        Node1.Text = "Delete Users"
        Node2.ImageIndex = 4
        Node2.Name = "Node3"
        Node2.SelectedImageIndex = 4
        Node2.Text = "Move OU's"
        Node3.Name = "Node1"
        Node3.Text = "Move Users"
        Node4.ImageIndex = 5
        Node4.Name = "Node5"
        Node4.SelectedImageIndex = 5
        Node4.Text = "Disable Account"
        Node5.Name = "Node1"
        Node5.Text = "Enable Account"
        Node6.ImageIndex = 8
        Node6.Name = "Node7"
        Node6.SelectedImageIndex = 8
        Node6.Text = "Reset Passwords"
        Node7.ImageIndex = 9
        Node7.Name = "Node0"
        Node7.SelectedImageIndex = 9
        Node7.Text = "Change AD Attributes"
        Node8.Name = "Node4"
        Node8.Text = "Modify Account Settings"
        Node9.ImageIndex = 6
        Node9.Name = "Node9"
        Node9.SelectedImageIndex = 6
        Node9.Text = "Last Logon Time"
        Node10.ImageIndex = 5
        Node10.Name = "Node10"
        Node10.SelectedImageIndex = 5
        Node10.Text = "Disabled Accounts"
        Node11.ImageIndex = 7
        Node11.Name = "Node11"
        Node11.SelectedImageIndex = 7
        Node11.Text = "Locked Accounts"
        Node12.ImageIndex = 3
        Node12.Name = "Node8"
        Node12.SelectedImageIndex = 3
        Node12.Text = "Scan AD"
        Me.TreeView2.Nodes.AddRange(New System.Windows.Forms.TreeNode() {Node1, Node3, Node8, Node12})
        Me.TreeView2.SelectedImageIndex = 0
        Me.TreeView2.Size = New System.Drawing.Size(272, 401)
        Me.TreeView2.TabIndex = 8
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.btnExport)
        Me.TabPage3.Controls.Add(Me.btnStart)
        Me.TabPage3.Controls.Add(Me.DataGridView1)
        Me.TabPage3.Controls.Add(Me.btnClearAllUsers)
        Me.TabPage3.Controls.Add(Me.btnPopulateUsers)
        Me.TabPage3.Controls.Add(Me.btnClearAll)
        Me.TabPage3.Controls.Add(Me.btnSelectAll)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(984, 468)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Results"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Image = My.Resources.Resources.Export_from_Database_16_n_p
        Me.btnExport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExport.Location = New System.Drawing.Point(867, 416)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(101, 22)
        Me.btnExport.TabIndex = 6
        Me.btnExport.Text = "Export"
        Me.ToolTip1.SetToolTip(Me.btnExport, "Export results to text file")
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnStart
        '
        Me.btnStart.Enabled = False
        Me.btnStart.Image = My.Resources.Resources.Light_Green_Round_16_n_p
        Me.btnStart.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStart.Location = New System.Drawing.Point(349, 404)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(88, 34)
        Me.btnStart.TabIndex = 5
        Me.btnStart.Text = "Start"
        Me.ToolTip1.SetToolTip(Me.btnStart, "Start")
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clCheckbox})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.Location = New System.Drawing.Point(26, 16)
        Me.DataGridView1.Name = "DataGridView1"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.Size = New System.Drawing.Size(943, 378)
        Me.DataGridView1.TabIndex = 0
        '
        'clCheckbox
        '
        Me.clCheckbox.HeaderText = ""
        Me.clCheckbox.MinimumWidth = 10
        Me.clCheckbox.Name = "clCheckbox"
        Me.clCheckbox.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clCheckbox.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.clCheckbox.Width = 940
        '
        'btnClearAllUsers
        '
        Me.btnClearAllUsers.Image = My.Resources.Resources.Delete_Database_Record_16_n_p
        Me.btnClearAllUsers.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearAllUsers.Location = New System.Drawing.Point(202, 431)
        Me.btnClearAllUsers.Name = "btnClearAllUsers"
        Me.btnClearAllUsers.Size = New System.Drawing.Size(123, 20)
        Me.btnClearAllUsers.TabIndex = 4
        Me.btnClearAllUsers.Text = "Clear All Rows"
        Me.ToolTip1.SetToolTip(Me.btnClearAllUsers, "Clear table")
        Me.btnClearAllUsers.UseVisualStyleBackColor = True
        '
        'btnPopulateUsers
        '
        Me.btnPopulateUsers.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPopulateUsers.ImageIndex = 0
        Me.btnPopulateUsers.ImageList = Me.ImageList1
        Me.btnPopulateUsers.Location = New System.Drawing.Point(202, 404)
        Me.btnPopulateUsers.Name = "btnPopulateUsers"
        Me.btnPopulateUsers.Size = New System.Drawing.Size(123, 20)
        Me.btnPopulateUsers.TabIndex = 3
        Me.btnPopulateUsers.Text = "Populate Users"
        Me.ToolTip1.SetToolTip(Me.btnPopulateUsers, "Populate selected users")
        Me.btnPopulateUsers.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.Image = My.Resources.Resources.Checkbox_Unchecked_16_n_p
        Me.btnClearAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearAll.Location = New System.Drawing.Point(26, 427)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(98, 24)
        Me.btnClearAll.TabIndex = 2
        Me.btnClearAll.Text = "Clear All"
        Me.ToolTip1.SetToolTip(Me.btnClearAll, "Clear all")
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Image = My.Resources.Resources.Checkbox_Checked_16_n_p
        Me.btnSelectAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectAll.Location = New System.Drawing.Point(26, 399)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(98, 22)
        Me.btnSelectAll.TabIndex = 1
        Me.btnSelectAll.Text = "Select All"
        Me.ToolTip1.SetToolTip(Me.btnSelectAll, "Select all")
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(926, 523)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(83, 26)
        Me.btnNext.TabIndex = 1
        Me.btnNext.Text = "Next >>"
        Me.ToolTip1.SetToolTip(Me.btnNext, "Next")
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnPrev
        '
        Me.btnPrev.Location = New System.Drawing.Point(831, 523)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(83, 26)
        Me.btnPrev.TabIndex = 2
        Me.btnPrev.Text = "<< Prev"
        Me.ToolTip1.SetToolTip(Me.btnPrev, "Back")
        Me.btnPrev.UseVisualStyleBackColor = True
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.FileName = "ExportResults.csv"
        Me.SaveFileDialog1.Title = "Export Results - csv"
        '
        'Bar1
        '
        Me.Bar1.AccessibleRole = System.Windows.Forms.AccessibleRole.StatusBar
        Me.Bar1.AlwaysDisplayKeyAccelerators = True
        Me.Bar1.AntiAlias = True
        Me.Bar1.BarType = DevComponents.DotNetBar.eBarType.StatusBar
        Me.Bar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Bar1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Bar1.IsMaximized = False
        Me.Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lbStatus})
        Me.Bar1.Location = New System.Drawing.Point(0, 563)
        Me.Bar1.Name = "Bar1"
        Me.Bar1.Size = New System.Drawing.Size(1017, 20)
        Me.Bar1.Stretch = True
        Me.Bar1.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.Bar1.TabIndex = 4
        Me.Bar1.TabStop = False
        Me.Bar1.Text = "Bar1"
        '
        'lbStatus
        '
        Me.lbStatus.Name = "lbStatus"
        Me.lbStatus.Text = "Ready."
        '
        'TextBoxX1
        '
        Me.TextBoxX1.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxX1.Location = New System.Drawing.Point(0, 0)
        Me.TextBoxX1.Name = "TextBoxX1"
        Me.TextBoxX1.Size = New System.Drawing.Size(100, 20)
        Me.TextBoxX1.TabIndex = 0
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo("", "", "", Nothing, Nothing, CType(17, DevComponents.DotNetBar.eTooltipColor))
        Me.SuperTooltip1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        '
        'Button1
        '
        Me.Button1.Image = My.Resources.Resources.CloseXRed16
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(20, 523)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 22)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Close"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'frmMulti_User
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1017, 583)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Bar1)
        Me.Controls.Add(Me.btnPrev)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.TabControl1)
        Me.KeyPreview = True
        Me.Name = "frmMulti_User"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Manage Accounts"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gbDeleteAccounts.ResumeLayout(False)
        Me.gbDeleteAccounts.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Resetpwdbox.ResumeLayout(False)
        Me.Resetpwdbox.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnShowGroups As System.Windows.Forms.Button
    Friend WithEvents BtnShowUsers As System.Windows.Forms.Button
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents GroupList As System.Windows.Forms.ListView
    Friend WithEvents UserList As System.Windows.Forms.ListView
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents chkSubOU As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TreeView2 As System.Windows.Forms.TreeView
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnClearAllUsers As System.Windows.Forms.Button
    Friend WithEvents btnPopulateUsers As System.Windows.Forms.Button
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents clCheckbox As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AD_Properties As System.Windows.Forms.ComboBox
    Friend WithEvents Syntax As System.Windows.Forms.Label
    Friend WithEvents DescriptionText As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents AD_Change As System.Windows.Forms.TextBox
    Friend WithEvents Resetpwdbox As System.Windows.Forms.GroupBox
    Friend WithEvents ForcePWDchange As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSelectedOU As System.Windows.Forms.TextBox
    Friend WithEvents btnSelectOU As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents AD_Append As System.Windows.Forms.RadioButton
    Friend WithEvents AD_Replace As System.Windows.Forms.RadioButton
    Friend WithEvents gbDeleteAccounts As System.Windows.Forms.GroupBox
    Friend WithEvents chkNoPrompt As System.Windows.Forms.CheckBox
    Friend WithEvents chkRuncmd As System.Windows.Forms.CheckBox
    Friend WithEvents coEmail As System.Windows.Forms.ComboBox
    Friend WithEvents chkMail As System.Windows.Forms.CheckBox
    Friend WithEvents chkDeleteFolders As System.Windows.Forms.CheckBox
    Friend WithEvents chkDeleteShares As System.Windows.Forms.CheckBox
    Friend WithEvents chkDelAccount As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents Bar1 As DevComponents.DotNetBar.Bar
    Private WithEvents lbStatus As DevComponents.DotNetBar.LabelItem
    Private WithEvents UserFilter As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents TextBoxX1 As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents GroupFilter As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Private WithEvents SuperTooltip1 As DevComponents.DotNetBar.SuperTooltip
End Class
