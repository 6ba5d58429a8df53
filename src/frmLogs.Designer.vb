<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogs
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogs))
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = CType(New System.Windows.Forms.ImageList(Me.components), System.Windows.Forms.ImageList)
        Me.Bar9 = New DevComponents.DotNetBar.Bar
        Me.btnClearlog = New DevComponents.DotNetBar.ButtonItem
        Me.btnViewlog = New DevComponents.DotNetBar.ButtonItem
        Me.btnDeleteLogFile = New DevComponents.DotNetBar.ButtonItem
        Me.LogView = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        CType(Me.Bar9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 300
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Green")
        Me.ImageList1.Images.SetKeyName(1, "YELLOW")
        Me.ImageList1.Images.SetKeyName(2, "Red")
        '
        'Bar9
        '
        Me.Bar9.AntiAlias = True
        Me.Bar9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Bar9.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Bar9.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnClearlog, Me.btnViewlog, Me.btnDeleteLogFile})
        Me.Bar9.Location = New System.Drawing.Point(0, 0)
        Me.Bar9.Name = "Bar9"
        Me.Bar9.Size = New System.Drawing.Size(635, 25)
        Me.Bar9.Stretch = True
        Me.Bar9.Style = DevComponents.DotNetBar.eDotNetBarStyle.Windows7
        Me.Bar9.TabIndex = 1
        Me.Bar9.TabStop = False
        Me.Bar9.Text = "Bar9"
        '
        'btnClearlog
        '
        Me.btnClearlog.Image = My.Resources.Resources.Blank_Document_16_n_p
        Me.btnClearlog.Name = "btnClearlog"
        Me.btnClearlog.Text = "ButtonItem33"
        Me.btnClearlog.Tooltip = "Clear"
        '
        'btnViewlog
        '
        Me.btnViewlog.Image = My.Resources.Resources.View_Document_1_16_n_p
        Me.btnViewlog.Name = "btnViewlog"
        Me.btnViewlog.Text = "ButtonItem34"
        Me.btnViewlog.Tooltip = "View Log file"
        '
        'btnDeleteLogFile
        '
        Me.btnDeleteLogFile.Image = My.Resources.Resources.Delete_Document_1_16_n_p
        Me.btnDeleteLogFile.Name = "btnDeleteLogFile"
        Me.btnDeleteLogFile.Text = "ButtonItem45"
        Me.btnDeleteLogFile.Tooltip = "Delete log file"
        '
        'LogView
        '
        Me.LogView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.LogView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LogView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LogView.Location = New System.Drawing.Point(0, 25)
        Me.LogView.Name = "LogView"
        Me.LogView.Size = New System.Drawing.Size(635, 408)
        Me.LogView.SmallImageList = Me.ImageList1
        Me.LogView.TabIndex = 2
        Me.LogView.UseCompatibleStateImageBehavior = False
        Me.LogView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Width = 600
        '
        'frmLogs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(635, 433)
        Me.ControlBox = False
        Me.Controls.Add(Me.LogView)
        Me.Controls.Add(Me.Bar9)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmLogs"
        CType(Me.Bar9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Bar9 As DevComponents.DotNetBar.Bar
    Friend WithEvents btnClearlog As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnViewlog As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnDeleteLogFile As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents LogView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
End Class
