<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTemplatePropertyGrid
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
        Me.TemplatePropertyGrid1 = New DevComponents.DotNetBar.AdvPropertyGrid()
        CType(Me.TemplatePropertyGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TemplatePropertyGrid1
        '
        Me.TemplatePropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TemplatePropertyGrid1.GridLinesColor = System.Drawing.Color.WhiteSmoke
        Me.TemplatePropertyGrid1.HelpType = DevComponents.DotNetBar.ePropertyGridHelpType.HelpAccessability
        Me.TemplatePropertyGrid1.Location = New System.Drawing.Point(0, 0)
        Me.TemplatePropertyGrid1.Name = "TemplatePropertyGrid1"
        Me.TemplatePropertyGrid1.PropertySort = DevComponents.DotNetBar.ePropertySort.None
        Me.TemplatePropertyGrid1.SearchBoxVisible = False
        Me.TemplatePropertyGrid1.Size = New System.Drawing.Size(401, 424)
        Me.TemplatePropertyGrid1.SubPropertiesDefaultSort = DevComponents.DotNetBar.ePropertySort.None
        Me.TemplatePropertyGrid1.TabIndex = 1
        Me.TemplatePropertyGrid1.Text = "AdvPropertyGrid1"
        '
        'frmTemplatePropertyGrid
        '
        Me.ClientSize = New System.Drawing.Size(401, 424)
        Me.Controls.Add(Me.TemplatePropertyGrid1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmTemplatePropertyGrid"
        Me.Text = "Form1"
        CType(Me.TemplatePropertyGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TemplatePropertyGrid1 As DevComponents.DotNetBar.AdvPropertyGrid
End Class
