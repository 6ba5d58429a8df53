<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits DevComponents.DotNetBar.OfficeForm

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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MultiUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RegisterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.lbStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.DotNetBarManager1 = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.BarLeft = New DevComponents.DotNetBar.Bar
        Me.BarRight = New DevComponents.DotNetBar.Bar
        Me.BarBottom = New DevComponents.DotNetBar.Bar
        Me.BarFill = New DevComponents.DotNetBar.Bar
        Me.DockContainerTemplateProp = New DevComponents.DotNetBar.DockContainerItem
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Text = "&File"
        Me.ExitToolStripMenuItem.Text = "E&xit"
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MultiUserToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        Me.MultiUserToolStripMenuItem.Text = "&Multi-User Tasks"
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.RegisterToolStripMenuItem})
        Me.HelpToolStripMenuItem.Text = "&Help"
        Me.ContentsToolStripMenuItem.Text = "&Contents"
        Me.RegisterToolStripMenuItem.Text = "&Register"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lbStatus})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.lbStatus.Name = "lbStatus"
        Me.lbStatus.Text = "Ready."
        '
        'Bars: the panes dock in these; each pane form is added to one as a DockContainerItem.
        '
        Me.BarLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.BarLeft.Width = 260
        Me.BarRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.BarRight.Width = 300
        Me.BarBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BarBottom.Height = 180
        Me.BarFill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DockContainerTemplateProp.Name = "DockContainerTemplateProp"
        Me.DockContainerTemplateProp.Text = "Template Properties"
        Me.BarRight.Items.Add(Me.DockContainerTemplateProp)
        Me.DotNetBarManager1.Bars.Add(Me.BarLeft)
        Me.DotNetBarManager1.Bars.Add(Me.BarRight)
        Me.DotNetBarManager1.Bars.Add(Me.BarBottom)
        Me.DotNetBarManager1.Bars.Add(Me.BarFill)
        '
        'frmMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1024, 700)
        Me.Controls.Add(Me.BarFill)
        Me.Controls.Add(Me.BarLeft)
        Me.Controls.Add(Me.BarRight)
        Me.Controls.Add(Me.BarBottom)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.Text = "User Account Manager"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MultiUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RegisterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lbStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager
    Friend WithEvents BarLeft As DevComponents.DotNetBar.Bar
    Friend WithEvents BarRight As DevComponents.DotNetBar.Bar
    Friend WithEvents BarBottom As DevComponents.DotNetBar.Bar
    Friend WithEvents BarFill As DevComponents.DotNetBar.Bar
    Friend WithEvents DockContainerTemplateProp As DevComponents.DotNetBar.DockContainerItem
End Class
