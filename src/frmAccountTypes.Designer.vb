<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAccountTypes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAccountTypes))
        Me.AdvTree1 = New DevComponents.AdvTree.AdvTree
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector
        Me.ElementStyle2 = New DevComponents.DotNetBar.ElementStyle
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddAccountType = New System.Windows.Forms.ToolStripMenuItem
        Me.Delete = New System.Windows.Forms.ToolStripMenuItem
        Me.Rename = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.Properties = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.AdvTree1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'AdvTree1
        '
        Me.AdvTree1.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.AdvTree1.AllowDrop = True
        Me.AdvTree1.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.AdvTree1.BackgroundStyle.Class = "TreeBorderKey"
        Me.AdvTree1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AdvTree1.CellEdit = True
        Me.AdvTree1.CellStyleDefault = Me.ElementStyle1
        Me.AdvTree1.CellStyleSelected = Me.ElementStyle1
        Me.AdvTree1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AdvTree1.ExpandButtonType = DevComponents.AdvTree.eExpandButtonType.TriangleFilled
        Me.AdvTree1.HotTracking = True
        Me.AdvTree1.ImageList = Me.ImageList1
        Me.AdvTree1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.AdvTree1.Location = New System.Drawing.Point(0, 0)
        Me.AdvTree1.MultiNodeDragCountVisible = False
        Me.AdvTree1.MultiNodeDragDropAllowed = False
        Me.AdvTree1.Name = "AdvTree1"
        Me.AdvTree1.NodesConnector = Me.NodeConnector1
        Me.AdvTree1.NodeStyle = Me.ElementStyle1
        Me.AdvTree1.PathSeparator = ";"
        Me.AdvTree1.Size = New System.Drawing.Size(284, 262)
        Me.AdvTree1.Styles.Add(Me.ElementStyle1)
        Me.AdvTree1.Styles.Add(Me.ElementStyle2)
        Me.AdvTree1.TabIndex = 0
        Me.AdvTree1.Text = "AdvTree1"
        '
        'ElementStyle1
        '
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.SystemColors.ControlText
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "USER")
        Me.ImageList1.Images.SetKeyName(1, "COG")
        Me.ImageList1.Images.SetKeyName(2, "ADD")
        Me.ImageList1.Images.SetKeyName(3, "DELETE")
        '
        'NodeConnector1
        '
        Me.NodeConnector1.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.NodeConnector1.LineColor = System.Drawing.SystemColors.ControlText
        Me.NodeConnector1.LineWidth = 0
        '
        'ElementStyle2
        '
        Me.ElementStyle2.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle2.Name = "ElementStyle2"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddAccountType, Me.Delete, Me.Rename, Me.ToolStripSeparator1, Me.Properties})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(185, 120)
        '
        'AddAccountType
        '
        Me.AddAccountType.Image = My.Resources.Resources.GreenCheckmark16
        Me.AddAccountType.Name = "AddAccountType"
        Me.AddAccountType.Size = New System.Drawing.Size(184, 22)
        Me.AddAccountType.Text = "Add Account Type"
        '
        'Delete
        '
        Me.Delete.Image = My.Resources.Resources.Red_Delete_16_n_p
        Me.Delete.Name = "Delete"
        Me.Delete.Size = New System.Drawing.Size(184, 22)
        Me.Delete.Text = "Delete Account Type"
        '
        'Rename
        '
        Me.Rename.Name = "Rename"
        Me.Rename.Size = New System.Drawing.Size(184, 22)
        Me.Rename.Text = "Rename"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(181, 6)
        '
        'Properties
        '
        Me.Properties.Image = My.Resources.Resources.View_Details_16_n_p
        Me.Properties.Name = "Properties"
        Me.Properties.Size = New System.Drawing.Size(184, 22)
        Me.Properties.Text = "Properties"
        '
        'frmAccountTypes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 262)
        Me.ControlBox = False
        Me.Controls.Add(Me.AdvTree1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmAccountTypes"
        Me.Text = "Account Types"
        CType(Me.AdvTree1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ElementStyle2 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddAccountType As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Properties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Rename As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents AdvTree1 As DevComponents.AdvTree.AdvTree
End Class
