<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateNewUser
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCreateNewUser))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Highlighter1 = New DevComponents.DotNetBar.Validator.Highlighter()
        Me.lblFirst = New System.Windows.Forms.Label()
        Me.strFirst = New System.Windows.Forms.TextBox()
        Me.lblMiddle = New System.Windows.Forms.Label()
        Me.strMiddle = New System.Windows.Forms.TextBox()
        Me.lblLast = New System.Windows.Forms.Label()
        Me.strLast = New System.Windows.Forms.TextBox()
        Me.lblUserID = New System.Windows.Forms.Label()
        Me.UserID_Box = New System.Windows.Forms.TextBox()
        Me.lblOU = New System.Windows.Forms.Label()
        Me.strOU = New System.Windows.Forms.TextBox()
        Me.lblTemplate = New System.Windows.Forms.Label()
        Me.NUTemplate = New System.Windows.Forms.ComboBox()
        Me.lblAccountType = New System.Windows.Forms.Label()
        Me.CUTemplates = New DevComponents.DotNetBar.Controls.ComboTree()
        Me.lblSite = New System.Windows.Forms.Label()
        Me.NUSiteName = New System.Windows.Forms.ComboBox()
        Me.grpSteps = New System.Windows.Forms.GroupBox()
        Me.Create_User_Account = New System.Windows.Forms.CheckBox()
        Me.UserAccount = New System.Windows.Forms.Label()
        Me.ADD_GROUPS = New System.Windows.Forms.CheckBox()
        Me.ADDGROUPS = New System.Windows.Forms.Label()
        Me.TemplateGroups = New System.Windows.Forms.CheckBox()
        Me.Copy_user = New System.Windows.Forms.CheckBox()
        Me.Create_Dirs = New System.Windows.Forms.CheckBox()
        Me.CreateDirs = New System.Windows.Forms.Label()
        Me.Create_Shares = New System.Windows.Forms.CheckBox()
        Me.Sharedirs = New System.Windows.Forms.Label()
        Me.Dir_Security = New System.Windows.Forms.CheckBox()
        Me.Security = New System.Windows.Forms.Label()
        Me.Create_Mail_Account = New System.Windows.Forms.CheckBox()
        Me.MailAccount = New System.Windows.Forms.Label()
        Me.Run_script = New System.Windows.Forms.CheckBox()
        Me.run = New System.Windows.Forms.Label()
        Me.Progress = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.grpSteps.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "TEMPLATE")
        '
        'lblFirst
        '
        Me.lblFirst.AutoSize = True
        Me.lblFirst.Location = New System.Drawing.Point(12, 15)
        Me.lblFirst.Name = "lblFirst"
        Me.lblFirst.Size = New System.Drawing.Size(60, 13)
        Me.lblFirst.TabIndex = 0
        Me.lblFirst.Text = "First Name:"
        '
        'strFirst
        '
        Me.strFirst.Location = New System.Drawing.Point(100, 12)
        Me.strFirst.Name = "strFirst"
        Me.strFirst.Size = New System.Drawing.Size(172, 21)
        Me.strFirst.TabIndex = 1
        '
        'lblMiddle
        '
        Me.lblMiddle.AutoSize = True
        Me.lblMiddle.Location = New System.Drawing.Point(12, 41)
        Me.lblMiddle.Name = "lblMiddle"
        Me.lblMiddle.Size = New System.Drawing.Size(60, 13)
        Me.lblMiddle.TabIndex = 2
        Me.lblMiddle.Text = "Middle Name:"
        '
        'strMiddle
        '
        Me.strMiddle.Location = New System.Drawing.Point(100, 38)
        Me.strMiddle.Name = "strMiddle"
        Me.strMiddle.Size = New System.Drawing.Size(172, 21)
        Me.strMiddle.TabIndex = 3
        '
        'lblLast
        '
        Me.lblLast.AutoSize = True
        Me.lblLast.Location = New System.Drawing.Point(12, 67)
        Me.lblLast.Name = "lblLast"
        Me.lblLast.Size = New System.Drawing.Size(60, 13)
        Me.lblLast.TabIndex = 4
        Me.lblLast.Text = "Last Name:"
        '
        'strLast
        '
        Me.strLast.Location = New System.Drawing.Point(100, 64)
        Me.strLast.Name = "strLast"
        Me.strLast.Size = New System.Drawing.Size(172, 21)
        Me.strLast.TabIndex = 5
        '
        'lblUserID
        '
        Me.lblUserID.AutoSize = True
        Me.lblUserID.Location = New System.Drawing.Point(12, 93)
        Me.lblUserID.Name = "lblUserID"
        Me.lblUserID.Size = New System.Drawing.Size(60, 13)
        Me.lblUserID.TabIndex = 6
        Me.lblUserID.Text = "User ID:"
        '
        'UserID_Box
        '
        Me.UserID_Box.Location = New System.Drawing.Point(100, 90)
        Me.UserID_Box.Name = "UserID_Box"
        Me.UserID_Box.Size = New System.Drawing.Size(172, 21)
        Me.UserID_Box.TabIndex = 7
        '
        'lblOU
        '
        Me.lblOU.AutoSize = True
        Me.lblOU.Location = New System.Drawing.Point(12, 119)
        Me.lblOU.Name = "lblOU"
        Me.lblOU.Size = New System.Drawing.Size(60, 13)
        Me.lblOU.TabIndex = 8
        Me.lblOU.Text = "OU:"
        '
        'strOU
        '
        Me.strOU.Location = New System.Drawing.Point(100, 116)
        Me.strOU.Name = "strOU"
        Me.strOU.Size = New System.Drawing.Size(172, 21)
        Me.strOU.TabIndex = 9
        '
        'lblTemplate
        '
        Me.lblTemplate.AutoSize = True
        Me.lblTemplate.Location = New System.Drawing.Point(12, 145)
        Me.lblTemplate.Name = "lblTemplate"
        Me.lblTemplate.Size = New System.Drawing.Size(60, 13)
        Me.lblTemplate.TabIndex = 10
        Me.lblTemplate.Text = "Template:"
        '
        'NUTemplate
        '
        Me.NUTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NUTemplate.FormattingEnabled = True
        Me.NUTemplate.Location = New System.Drawing.Point(100, 142)
        Me.NUTemplate.Name = "NUTemplate"
        Me.NUTemplate.Size = New System.Drawing.Size(172, 21)
        Me.NUTemplate.TabIndex = 11
        '
        'lblAccountType
        '
        Me.lblAccountType.AutoSize = True
        Me.lblAccountType.Location = New System.Drawing.Point(12, 171)
        Me.lblAccountType.Name = "lblAccountType"
        Me.lblAccountType.Size = New System.Drawing.Size(60, 13)
        Me.lblAccountType.TabIndex = 12
        Me.lblAccountType.Text = "Account Type:"
        '
        'CUTemplates
        '
        Me.CUTemplates.Location = New System.Drawing.Point(100, 168)
        Me.CUTemplates.Name = "CUTemplates"
        Me.CUTemplates.Size = New System.Drawing.Size(172, 21)
        Me.CUTemplates.TabIndex = 13
        '
        'lblSite
        '
        Me.lblSite.AutoSize = True
        Me.lblSite.Location = New System.Drawing.Point(12, 197)
        Me.lblSite.Name = "lblSite"
        Me.lblSite.Size = New System.Drawing.Size(60, 13)
        Me.lblSite.TabIndex = 14
        Me.lblSite.Text = "Server:"
        '
        'NUSiteName
        '
        Me.NUSiteName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NUSiteName.FormattingEnabled = True
        Me.NUSiteName.Location = New System.Drawing.Point(100, 194)
        Me.NUSiteName.Name = "NUSiteName"
        Me.NUSiteName.Size = New System.Drawing.Size(172, 21)
        Me.NUSiteName.TabIndex = 15
        '
        'grpSteps
        '
        Me.grpSteps.Controls.Add(Me.Create_User_Account)
        Me.grpSteps.Controls.Add(Me.UserAccount)
        Me.grpSteps.Controls.Add(Me.ADD_GROUPS)
        Me.grpSteps.Controls.Add(Me.ADDGROUPS)
        Me.grpSteps.Controls.Add(Me.TemplateGroups)
        Me.grpSteps.Controls.Add(Me.Copy_user)
        Me.grpSteps.Controls.Add(Me.Create_Dirs)
        Me.grpSteps.Controls.Add(Me.CreateDirs)
        Me.grpSteps.Controls.Add(Me.Create_Shares)
        Me.grpSteps.Controls.Add(Me.Sharedirs)
        Me.grpSteps.Controls.Add(Me.Dir_Security)
        Me.grpSteps.Controls.Add(Me.Security)
        Me.grpSteps.Controls.Add(Me.Create_Mail_Account)
        Me.grpSteps.Controls.Add(Me.MailAccount)
        Me.grpSteps.Controls.Add(Me.Run_script)
        Me.grpSteps.Controls.Add(Me.run)
        Me.grpSteps.Location = New System.Drawing.Point(12, 224)
        Me.grpSteps.Name = "grpSteps"
        Me.grpSteps.Size = New System.Drawing.Size(260, 222)
        Me.grpSteps.TabIndex = 16
        Me.grpSteps.TabStop = False
        Me.grpSteps.Text = "Steps"
        '
        'Create_User_Account
        '
        Me.Create_User_Account.AutoSize = True
        Me.Create_User_Account.Checked = True
        Me.Create_User_Account.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Create_User_Account.Location = New System.Drawing.Point(8, 20)
        Me.Create_User_Account.Name = "Create_User_Account"
        Me.Create_User_Account.Size = New System.Drawing.Size(130, 17)
        Me.Create_User_Account.TabIndex = 0
        Me.Create_User_Account.Text = "Create User Account"
        Me.Create_User_Account.UseVisualStyleBackColor = True
        '
        'UserAccount
        '
        Me.UserAccount.AutoSize = True
        Me.UserAccount.Location = New System.Drawing.Point(176, 21)
        Me.UserAccount.Name = "UserAccount"
        Me.UserAccount.Size = New System.Drawing.Size(0, 13)
        Me.UserAccount.TabIndex = 1
        '
        'ADD_GROUPS
        '
        Me.ADD_GROUPS.AutoSize = True
        Me.ADD_GROUPS.Checked = True
        Me.ADD_GROUPS.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ADD_GROUPS.Location = New System.Drawing.Point(8, 42)
        Me.ADD_GROUPS.Name = "ADD_GROUPS"
        Me.ADD_GROUPS.Size = New System.Drawing.Size(130, 17)
        Me.ADD_GROUPS.TabIndex = 2
        Me.ADD_GROUPS.Text = "Add Groups"
        Me.ADD_GROUPS.UseVisualStyleBackColor = True
        '
        'ADDGROUPS
        '
        Me.ADDGROUPS.AutoSize = True
        Me.ADDGROUPS.Location = New System.Drawing.Point(176, 43)
        Me.ADDGROUPS.Name = "ADDGROUPS"
        Me.ADDGROUPS.Size = New System.Drawing.Size(0, 13)
        Me.ADDGROUPS.TabIndex = 3
        '
        'TemplateGroups
        '
        Me.TemplateGroups.AutoSize = True
        Me.TemplateGroups.Checked = True
        Me.TemplateGroups.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TemplateGroups.Location = New System.Drawing.Point(24, 64)
        Me.TemplateGroups.Name = "TemplateGroups"
        Me.TemplateGroups.Size = New System.Drawing.Size(130, 17)
        Me.TemplateGroups.TabIndex = 4
        Me.TemplateGroups.Text = "Template Groups"
        Me.TemplateGroups.UseVisualStyleBackColor = True
        '
        'Copy_user
        '
        Me.Copy_user.AutoSize = True
        Me.Copy_user.Location = New System.Drawing.Point(24, 86)
        Me.Copy_user.Name = "Copy_user"
        Me.Copy_user.Size = New System.Drawing.Size(130, 17)
        Me.Copy_user.TabIndex = 5
        Me.Copy_user.Text = "Copy User Groups"
        Me.Copy_user.UseVisualStyleBackColor = True
        '
        'Create_Dirs
        '
        Me.Create_Dirs.AutoSize = True
        Me.Create_Dirs.Checked = True
        Me.Create_Dirs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Create_Dirs.Location = New System.Drawing.Point(8, 108)
        Me.Create_Dirs.Name = "Create_Dirs"
        Me.Create_Dirs.Size = New System.Drawing.Size(130, 17)
        Me.Create_Dirs.TabIndex = 6
        Me.Create_Dirs.Text = "Create Directories"
        Me.Create_Dirs.UseVisualStyleBackColor = True
        '
        'CreateDirs
        '
        Me.CreateDirs.AutoSize = True
        Me.CreateDirs.Location = New System.Drawing.Point(176, 109)
        Me.CreateDirs.Name = "CreateDirs"
        Me.CreateDirs.Size = New System.Drawing.Size(0, 13)
        Me.CreateDirs.TabIndex = 7
        '
        'Create_Shares
        '
        Me.Create_Shares.AutoSize = True
        Me.Create_Shares.Location = New System.Drawing.Point(8, 130)
        Me.Create_Shares.Name = "Create_Shares"
        Me.Create_Shares.Size = New System.Drawing.Size(130, 17)
        Me.Create_Shares.TabIndex = 8
        Me.Create_Shares.Text = "Create Shares"
        Me.Create_Shares.UseVisualStyleBackColor = True
        '
        'Sharedirs
        '
        Me.Sharedirs.AutoSize = True
        Me.Sharedirs.Location = New System.Drawing.Point(176, 131)
        Me.Sharedirs.Name = "Sharedirs"
        Me.Sharedirs.Size = New System.Drawing.Size(0, 13)
        Me.Sharedirs.TabIndex = 9
        '
        'Dir_Security
        '
        Me.Dir_Security.AutoSize = True
        Me.Dir_Security.Location = New System.Drawing.Point(8, 152)
        Me.Dir_Security.Name = "Dir_Security"
        Me.Dir_Security.Size = New System.Drawing.Size(130, 17)
        Me.Dir_Security.TabIndex = 10
        Me.Dir_Security.Text = "Set Directory Security"
        Me.Dir_Security.UseVisualStyleBackColor = True
        '
        'Security
        '
        Me.Security.AutoSize = True
        Me.Security.Location = New System.Drawing.Point(176, 153)
        Me.Security.Name = "Security"
        Me.Security.Size = New System.Drawing.Size(0, 13)
        Me.Security.TabIndex = 11
        '
        'Create_Mail_Account
        '
        Me.Create_Mail_Account.AutoSize = True
        Me.Create_Mail_Account.Location = New System.Drawing.Point(8, 174)
        Me.Create_Mail_Account.Name = "Create_Mail_Account"
        Me.Create_Mail_Account.Size = New System.Drawing.Size(130, 17)
        Me.Create_Mail_Account.TabIndex = 12
        Me.Create_Mail_Account.Text = "Create Mailbox"
        Me.Create_Mail_Account.UseVisualStyleBackColor = True
        '
        'MailAccount
        '
        Me.MailAccount.AutoSize = True
        Me.MailAccount.Location = New System.Drawing.Point(176, 175)
        Me.MailAccount.Name = "MailAccount"
        Me.MailAccount.Size = New System.Drawing.Size(0, 13)
        Me.MailAccount.TabIndex = 13
        '
        'Run_script
        '
        Me.Run_script.AutoSize = True
        Me.Run_script.Location = New System.Drawing.Point(8, 196)
        Me.Run_script.Name = "Run_script"
        Me.Run_script.Size = New System.Drawing.Size(130, 17)
        Me.Run_script.TabIndex = 14
        Me.Run_script.Text = "Run Command"
        Me.Run_script.UseVisualStyleBackColor = True
        '
        'run
        '
        Me.run.AutoSize = True
        Me.run.Location = New System.Drawing.Point(176, 197)
        Me.run.Name = "run"
        Me.run.Size = New System.Drawing.Size(0, 13)
        Me.run.TabIndex = 15
        '
        'Progress
        '
        Me.Progress.AutoSize = True
        Me.Progress.Location = New System.Drawing.Point(12, 454)
        Me.Progress.Name = "Progress"
        Me.Progress.Size = New System.Drawing.Size(48, 13)
        Me.Progress.TabIndex = 17
        Me.Progress.Text = "Progress"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 472)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(260, 16)
        Me.ProgressBar1.TabIndex = 18
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(116, 496)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnCreate.TabIndex = 19
        Me.btnCreate.Text = "Create"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Enabled = False
        Me.btnImport.Location = New System.Drawing.Point(197, 496)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 20
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'frmCreateNewUser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(284, 531)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblFirst)
        Me.Controls.Add(Me.strFirst)
        Me.Controls.Add(Me.lblMiddle)
        Me.Controls.Add(Me.strMiddle)
        Me.Controls.Add(Me.lblLast)
        Me.Controls.Add(Me.strLast)
        Me.Controls.Add(Me.lblUserID)
        Me.Controls.Add(Me.UserID_Box)
        Me.Controls.Add(Me.lblOU)
        Me.Controls.Add(Me.strOU)
        Me.Controls.Add(Me.lblTemplate)
        Me.Controls.Add(Me.NUTemplate)
        Me.Controls.Add(Me.lblAccountType)
        Me.Controls.Add(Me.CUTemplates)
        Me.Controls.Add(Me.lblSite)
        Me.Controls.Add(Me.NUSiteName)
        Me.Controls.Add(Me.grpSteps)
        Me.Controls.Add(Me.Progress)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.btnImport)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmCreateNewUser"
        Me.Text = "Create User"
        Me.grpSteps.ResumeLayout(False)
        Me.grpSteps.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Highlighter1 As DevComponents.DotNetBar.Validator.Highlighter
    Friend WithEvents lblFirst As System.Windows.Forms.Label
    Friend WithEvents strFirst As System.Windows.Forms.TextBox
    Friend WithEvents lblMiddle As System.Windows.Forms.Label
    Friend WithEvents strMiddle As System.Windows.Forms.TextBox
    Friend WithEvents lblLast As System.Windows.Forms.Label
    Friend WithEvents strLast As System.Windows.Forms.TextBox
    Friend WithEvents lblUserID As System.Windows.Forms.Label
    Friend WithEvents UserID_Box As System.Windows.Forms.TextBox
    Friend WithEvents lblOU As System.Windows.Forms.Label
    Friend WithEvents strOU As System.Windows.Forms.TextBox
    Friend WithEvents lblTemplate As System.Windows.Forms.Label
    Friend WithEvents NUTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents lblAccountType As System.Windows.Forms.Label
    Friend WithEvents CUTemplates As DevComponents.DotNetBar.Controls.ComboTree
    Friend WithEvents lblSite As System.Windows.Forms.Label
    Friend WithEvents NUSiteName As System.Windows.Forms.ComboBox
    Friend WithEvents grpSteps As System.Windows.Forms.GroupBox
    Friend WithEvents Create_User_Account As System.Windows.Forms.CheckBox
    Friend WithEvents UserAccount As System.Windows.Forms.Label
    Friend WithEvents ADD_GROUPS As System.Windows.Forms.CheckBox
    Friend WithEvents ADDGROUPS As System.Windows.Forms.Label
    Friend WithEvents TemplateGroups As System.Windows.Forms.CheckBox
    Friend WithEvents Copy_user As System.Windows.Forms.CheckBox
    Friend WithEvents Create_Dirs As System.Windows.Forms.CheckBox
    Friend WithEvents CreateDirs As System.Windows.Forms.Label
    Friend WithEvents Create_Shares As System.Windows.Forms.CheckBox
    Friend WithEvents Sharedirs As System.Windows.Forms.Label
    Friend WithEvents Dir_Security As System.Windows.Forms.CheckBox
    Friend WithEvents Security As System.Windows.Forms.Label
    Friend WithEvents Create_Mail_Account As System.Windows.Forms.CheckBox
    Friend WithEvents MailAccount As System.Windows.Forms.Label
    Friend WithEvents Run_script As System.Windows.Forms.CheckBox
    Friend WithEvents run As System.Windows.Forms.Label
    Friend WithEvents Progress As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
End Class
