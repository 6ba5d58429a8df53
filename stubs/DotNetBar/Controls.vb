' Stands in for DevComponents DotNetBar: TextBoxX, ComboBoxEx and ComboTree, on TextBox, ComboBox and a drop-down AdvTree.
Imports System.Drawing
Imports System.Windows.Forms
Imports DevComponents.AdvTree

Namespace DevComponents.DotNetBar.Controls

    ''' <summary>
    ''' A TextBox that can show a grey hint while it is empty (WatermarkText) and can swallow the
    ''' Enter key's beep (PreventEnterBeep).
    ''' </summary>
    Public Class TextBoxX
        Inherits TextBox

        Private Const WM_PAINT As Integer = &HF
        Private ReadOnly m_Border As New ElementStyle()
        Private m_WatermarkText As String

        ''' <summary>
        ''' Border is only stored here and never drawn, so its settings do not change how this text
        ''' box looks; DotNetBar's TextBoxX draws the border that its style describes.
        ''' </summary>
        Public ReadOnly Property Border As ElementStyle
            Get
                Return m_Border
            End Get
        End Property

        Public Property PreventEnterBeep As Boolean

        Public Property WatermarkText As String
            Get
                Return m_WatermarkText
            End Get
            Set(ByVal value As String)
                m_WatermarkText = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If PreventEnterBeep AndAlso e.KeyChar = ControlChars.Cr Then e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub WndProc(ByRef m As Message)
            MyBase.WndProc(m)
            If m.Msg = WM_PAINT AndAlso Not String.IsNullOrEmpty(m_WatermarkText) AndAlso TextLength = 0 AndAlso Not Focused Then
                Using g As Graphics = CreateGraphics()
                    TextRenderer.DrawText(g, m_WatermarkText, Font, ClientRectangle, SystemColors.GrayText, TextFormatFlags.Left Or TextFormatFlags.Top)
                End Using
            End If
        End Sub
    End Class

    ''' <summary>
    ''' A ComboBox. It draws its own items, as the designer files set DrawMode to OwnerDrawFixed.
    ''' </summary>
    Public Class ComboBoxEx
        Inherits ComboBox

        ''' <summary>
        ''' Style is only stored and does not change how this combo box draws its items or frame,
        ''' whereas DotNetBar's ComboBoxEx takes its look from Style.
        ''' </summary>
        Public Property Style As eDotNetBarStyle

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 Then
                TextRenderer.DrawText(e.Graphics, GetItemText(Items(e.Index)), e.Font, e.Bounds, e.ForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub
    End Class

    ''' <summary>
    ''' A drop-down list whose entries are the nodes of an AdvTree. Picking a node in the
    ''' drop-down makes it SelectedNode and shows its text.
    ''' </summary>
    Public Class ComboTree
        Inherits Control

        Private ReadOnly m_Tree As New Global.DevComponents.AdvTree.AdvTree()
        Private ReadOnly m_Box As New TextBox()
        Private ReadOnly m_Button As New Button()
        Private ReadOnly m_DropDown As New ToolStripDropDown()
        Private m_SelectedNode As Node

        Public Sub New()
            m_Box.ReadOnly = True
            m_Box.Dock = DockStyle.Fill
            m_Button.Width = 18
            m_Button.Dock = DockStyle.Right
            Controls.Add(m_Box)
            Controls.Add(m_Button)
            Height = m_Box.PreferredHeight
            m_DropDown.Padding = Padding.Empty
            Dim tsHost As New ToolStripControlHost(m_Tree)
            tsHost.Padding = Padding.Empty
            m_DropDown.Items.Add(tsHost)
            AddHandler m_Button.Paint, AddressOf Button_Paint
            AddHandler m_Button.Click, AddressOf ShowDropDown
            AddHandler m_Box.Click, AddressOf ShowDropDown
            AddHandler m_Tree.NodeSelected, AddressOf Tree_NodeSelected
        End Sub

        ''' <summary>The tree that holds the entries.</summary>
        Public ReadOnly Property AdvTree As Global.DevComponents.AdvTree.AdvTree
            Get
                Return m_Tree
            End Get
        End Property

        Public Property SelectedNode As Node
            Get
                Return m_SelectedNode
            End Get
            Set(ByVal value As Node)
                m_SelectedNode = value
                m_Box.Text = If(value Is Nothing, "", value.Text)
            End Set
        End Property

        ''' <summary>The place of SelectedNode among all nodes, top to bottom; -1 when none is selected.</summary>
        Public Property SelectedIndex As Integer
            Get
                If m_SelectedNode Is Nothing Then Return -1
                Return AllNodes().IndexOf(m_SelectedNode)
            End Get
            Set(ByVal value As Integer)
                Dim lst As List(Of Node) = AllNodes()
                SelectedNode = If(value >= 0 AndAlso value < lst.Count, lst(value), Nothing)
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return m_Box.Text
            End Get
            Set(ByVal value As String)
                m_Box.Text = value
            End Set
        End Property

        Private Function AllNodes() As List(Of Node)
            Dim lst As New List(Of Node)
            AddNodes(m_Tree.Nodes, lst)
            Return lst
        End Function

        Private Shared Sub AddNodes(ByVal nodes As NodeCollection, ByVal lst As List(Of Node))
            For Each nd As Node In nodes
                lst.Add(nd)
                AddNodes(nd.Nodes, lst)
            Next
        End Sub

        Private Sub ShowDropDown(ByVal sender As Object, ByVal e As EventArgs)
            m_Tree.Font = Font
            m_Tree.Size = New Size(Math.Max(Width, 150), 200)
            m_DropDown.Show(Me, New Point(0, Height))
            m_Tree.Focus()
        End Sub

        Private Sub Button_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            ControlPaint.DrawComboButton(e.Graphics, m_Button.ClientRectangle, ButtonState.Normal)
        End Sub

        Private Sub Tree_NodeSelected(ByVal sender As Object, ByVal e As EventArgs)
            SelectedNode = m_Tree.SelectedNode
            m_DropDown.Close()
        End Sub
    End Class

End Namespace
