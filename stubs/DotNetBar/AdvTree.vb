' Stands in for DevComponents AdvTree: the AdvTree control with its Node, NodeCollection, Cell and event types, built on a TreeView.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DevComponents.DotNetBar

Namespace DevComponents.AdvTree

    Public Enum eExpandButtonType
        TriangleFilled
    End Enum

    Public Enum eNodeExpandVisibility
        Auto
        Visible
    End Enum

    ''' <summary>
    ''' A tree of Nodes. The nodes are the model; a TreeView inside the control shows them, one
    ''' TreeNode per Node, kept in the same order. A node's Image is copied into the tree's own
    ''' image list when it is shown.
    ''' </summary>
    Public Class AdvTree
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_View As New TreeView()
        Private ReadOnly m_Images As New ImageList()
        Private ReadOnly m_ImageIndexes As New Dictionary(Of Image, Integer)
        Private ReadOnly m_Nodes As NodeCollection
        Private ReadOnly m_BackgroundStyle As New ElementStyle()
        Private ReadOnly m_Styles As New ElementStyleCollection()
        Private m_NodesConnector As NodeConnector

        ''' <summary>Raised when a label edit ends; Cancel keeps the old text.</summary>
        Public Event AfterCellEdit As EventHandler(Of CellEditEventArgs)
        Public Event NodeDoubleClick As EventHandler(Of TreeNodeMouseEventArgs)
        ''' <summary>Raised when the user selects a node (for ComboTree).</summary>
        Friend Event NodeSelected As EventHandler

        Public Sub New()
            m_Nodes = New NodeCollection(Me, Nothing)
            m_Images.ColorDepth = ColorDepth.Depth32Bit
            m_Images.ImageSize = New Size(16, 16)
            m_View.Dock = DockStyle.Fill
            m_View.HideSelection = False
            Controls.Add(m_View)
            AddHandler m_View.BeforeSelect, AddressOf View_BeforeSelect
            AddHandler m_View.AfterSelect, AddressOf View_AfterSelect
            AddHandler m_View.AfterLabelEdit, AddressOf View_AfterLabelEdit
            AddHandler m_View.NodeMouseDoubleClick, AddressOf View_NodeMouseDoubleClick
            AddHandler m_View.MouseDown, AddressOf View_MouseDown
            AddHandler m_View.MouseUp, AddressOf View_MouseUp
        End Sub

        ''' <summary>The top-level nodes.</summary>
        Public ReadOnly Property Nodes As NodeCollection
            Get
                Return m_Nodes
            End Get
        End Property

        Public Property SelectedNode As Node
            Get
                If m_View.SelectedNode Is Nothing Then Return Nothing
                Return TryCast(m_View.SelectedNode.Tag, Node)
            End Get
            Set(ByVal value As Node)
                m_View.SelectedNode = If(value Is Nothing, Nothing, value.ViewNode)
            End Set
        End Property

        ''' <summary>Whether the user may edit a node's text (BeginEdit).</summary>
        Public Property CellEdit As Boolean
            Get
                Return m_View.LabelEdit
            End Get
            Set(ByVal value As Boolean)
                m_View.LabelEdit = value
            End Set
        End Property

        ''' <summary>Whether Nodes.Sort also sorts the nodes under each node.</summary>
        Public Property DeepSort As Boolean

        Public Property HotTracking As Boolean
            Get
                Return m_View.HotTracking
            End Get
            Set(ByVal value As Boolean)
                m_View.HotTracking = value
            End Set
        End Property

        Public Property PathSeparator As String
            Get
                Return m_View.PathSeparator
            End Get
            Set(ByVal value As String)
                m_View.PathSeparator = value
            End Set
        End Property

        ''' <summary>The lines between nodes; Nothing draws none.</summary>
        Public Property NodesConnector As NodeConnector
            Get
                Return m_NodesConnector
            End Get
            Set(ByVal value As NodeConnector)
                m_NodesConnector = value
                m_View.ShowLines = value IsNot Nothing
            End Set
        End Property

        Public Overrides Property BackColor As Color
            Get
                Return m_View.BackColor
            End Get
            Set(ByVal value As Color)
                m_View.BackColor = value
            End Set
        End Property

        Public ReadOnly Property BackgroundStyle As ElementStyle
            Get
                Return m_BackgroundStyle
            End Get
        End Property

        Public ReadOnly Property Styles As ElementStyleCollection
            Get
                Return m_Styles
            End Get
        End Property

        Public Property NodeStyle As ElementStyle
        Public Property CellStyleDefault As ElementStyle
        Public Property CellStyleSelected As ElementStyle
        Public Property ExpandButtonType As eExpandButtonType
        Public Property ImageList As ImageList
        Public Property LicenseKey As String
        Public Property MultiNodeDragCountVisible As Boolean
        Public Property MultiNodeDragDropAllowed As Boolean

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Friend ReadOnly Property View As TreeView
            Get
                Return m_View
            End Get
        End Property

        ''' <summary>Gives a node and the nodes under it their images on the TreeView.</summary>
        Friend Sub ShowImages(ByVal nd As Node)
            If nd.Image IsNot Nothing Then
                Dim iIndex As Integer
                If Not m_ImageIndexes.TryGetValue(nd.Image, iIndex) Then
                    If m_View.ImageList Is Nothing Then
                        ' Index 0 stays blank: nodes without an image show it.
                        m_Images.Images.Add(New Bitmap(16, 16))
                        m_View.ImageList = m_Images
                    End If
                    m_Images.Images.Add(nd.Image)
                    iIndex = m_Images.Images.Count - 1
                    m_ImageIndexes(nd.Image) = iIndex
                End If
                nd.ViewNode.ImageIndex = iIndex
                nd.ViewNode.SelectedImageIndex = iIndex
            End If
            For Each ndChild As Node In nd.Nodes
                ShowImages(ndChild)
            Next
        End Sub

        Private Sub View_BeforeSelect(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs)
            Dim nd As Node = TryCast(e.Node.Tag, Node)
            If nd IsNot Nothing AndAlso Not nd.Selectable Then e.Cancel = True
        End Sub

        Private Sub View_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
            If e.Action <> TreeViewAction.Unknown Then RaiseEvent NodeSelected(Me, EventArgs.Empty)
        End Sub

        Private Sub View_AfterLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs)
            Dim nd As Node = TryCast(e.Node.Tag, Node)
            If nd Is Nothing Then Exit Sub
            Dim args As New CellEditEventArgs(nd.Cell, e.Label)
            RaiseEvent AfterCellEdit(Me, args)
            If args.Cancel Then e.CancelEdit = True
        End Sub

        Private Sub View_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
            Dim nd As Node = TryCast(e.Node.Tag, Node)
            If nd IsNot Nothing Then RaiseEvent NodeDoubleClick(Me, New TreeNodeMouseEventArgs(nd, e.Button, e.Clicks, e.X, e.Y))
        End Sub

        ''' <summary>A right click selects the node under the mouse, as a left click does.</summary>
        Private Sub View_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            If e.Button <> MouseButtons.Right Then Exit Sub
            Dim tn As TreeNode = m_View.GetNodeAt(e.X, e.Y)
            If tn IsNot Nothing Then m_View.SelectedNode = tn
        End Sub

        Private Sub View_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            OnMouseUp(e)
        End Sub
    End Class

    ''' <summary>
    ''' A node of an AdvTree. It can be built and filled before it is added to a tree.
    ''' </summary>
    Public Class Node
        Private ReadOnly m_Nodes As NodeCollection
        Private m_Image As Image
        ''' <summary>The TreeNode that shows this node; its Tag is this node.</summary>
        Friend ReadOnly ViewNode As New TreeNode()
        ''' <summary>The node's text as a cell, for CellEditEventArgs.</summary>
        Friend ReadOnly Cell As Cell
        ''' <summary>The collection that holds this node, if any.</summary>
        Friend Collection As NodeCollection

        Public Sub New()
            ViewNode.Tag = Me
            m_Nodes = New NodeCollection(Nothing, Me)
            Cell = New Cell(Me)
        End Sub

        Public Property Text As String
            Get
                Return ViewNode.Text
            End Get
            Set(ByVal value As String)
                ViewNode.Text = value
            End Set
        End Property

        Public Property Tag As Object

        ''' <summary>The Tag as a string.</summary>
        Public Property TagString As String
            Get
                If Tag Is Nothing Then Return Nothing
                Return Tag.ToString()
            End Get
            Set(ByVal value As String)
                Tag = value
            End Set
        End Property

        Public Property Image As Image
            Get
                Return m_Image
            End Get
            Set(ByVal value As Image)
                m_Image = value
                Dim tree As AdvTree = TreeControl()
                If tree IsNot Nothing Then tree.ShowImages(Me)
            End Set
        End Property

        ''' <summary>Whether the user can select the node.</summary>
        Public Property Selectable As Boolean = True

        Public Property ExpandVisibility As eNodeExpandVisibility

        Public ReadOnly Property Nodes As NodeCollection
            Get
                Return m_Nodes
            End Get
        End Property

        ''' <summary>The node above this one; Nothing for a top-level node.</summary>
        Public ReadOnly Property Parent As Node
            Get
                If Collection Is Nothing Then Return Nothing
                Return Collection.OwnerNode
            End Get
        End Property

        Public Sub EnsureVisible()
            ViewNode.EnsureVisible()
        End Sub

        ''' <summary>Starts editing the node's text; the tree's AfterCellEdit ends it.</summary>
        Public Sub BeginEdit()
            ViewNode.BeginEdit()
        End Sub

        Public Sub Remove()
            If Collection IsNot Nothing Then Collection.Remove(Me)
        End Sub

        ''' <summary>The tree this node is in, if any.</summary>
        Friend Function TreeControl() As AdvTree
            Dim nd As Node = Me
            While nd.Parent IsNot Nothing
                nd = nd.Parent
            End While
            If nd.Collection Is Nothing Then Return Nothing
            Return nd.Collection.OwnerTree
        End Function
    End Class

    ''' <summary>
    ''' The nodes of a tree or of a node. Every change is copied to the TreeView's nodes.
    ''' </summary>
    Public Class NodeCollection
        Inherits Collection(Of Node)

        Friend ReadOnly OwnerTree As AdvTree
        Friend ReadOnly OwnerNode As Node

        Friend Sub New(ByVal tree As AdvTree, ByVal nd As Node)
            OwnerTree = tree
            OwnerNode = nd
        End Sub

        Private ReadOnly Property ViewNodes As TreeNodeCollection
            Get
                If OwnerTree IsNot Nothing Then Return OwnerTree.View.Nodes
                Return OwnerNode.ViewNode.Nodes
            End Get
        End Property

        Private Function Tree() As AdvTree
            If OwnerTree IsNot Nothing Then Return OwnerTree
            Return OwnerNode.TreeControl()
        End Function

        ''' <summary>Sorts the nodes by text; with the tree's DeepSort, the nodes under them too.</summary>
        Public Sub Sort()
            Dim tree As AdvTree = Me.Tree()
            SortNodes(tree IsNot Nothing AndAlso tree.DeepSort)
        End Sub

        Private Sub SortNodes(ByVal bDeep As Boolean)
            Dim lst As List(Of Node) = Items.ToList()
            lst.Sort(Function(a, b) String.Compare(a.Text, b.Text, StringComparison.CurrentCultureIgnoreCase))
            Dim tree As AdvTree = Me.Tree()
            Dim ndSelected As Node = If(tree Is Nothing, Nothing, tree.SelectedNode)
            For i As Integer = 0 To lst.Count - 1
                Items(i) = lst(i)
            Next
            ViewNodes.Clear()
            For Each nd As Node In lst
                ViewNodes.Add(nd.ViewNode)
            Next
            If tree IsNot Nothing AndAlso ndSelected IsNot Nothing Then tree.SelectedNode = ndSelected
            If bDeep Then
                For Each nd As Node In lst
                    nd.Nodes.SortNodes(True)
                Next
            End If
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Node)
            If item.Collection IsNot Nothing Then item.Remove()
            MyBase.InsertItem(index, item)
            item.Collection = Me
            ViewNodes.Insert(index, item.ViewNode)
            Dim tree As AdvTree = Me.Tree()
            If tree IsNot Nothing Then tree.ShowImages(item)
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As Node)
            RemoveItem(index)
            InsertItem(index, item)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Dim item As Node = Me(index)
            MyBase.RemoveItem(index)
            item.Collection = Nothing
            item.ViewNode.Remove()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each item As Node In Me
                item.Collection = Nothing
            Next
            MyBase.ClearItems()
            ViewNodes.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' The text of a node, as the edit events hand it over.
    ''' </summary>
    Public Class Cell
        Private ReadOnly m_Parent As Node

        Friend Sub New(ByVal nd As Node)
            m_Parent = nd
        End Sub

        Public ReadOnly Property Parent As Node
            Get
                Return m_Parent
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The lines drawn between nodes. The TreeView draws its own lines, so these settings are
    ''' only kept.
    ''' </summary>
    Public Class NodeConnector
        Public Property DashStyle As Drawing2D.DashStyle
        Public Property LineColor As Color
        Public Property LineWidth As Integer
    End Class

    Public Class CellEditEventArgs
        Inherits EventArgs

        Private ReadOnly m_Cell As Cell
        Private ReadOnly m_NewText As String

        Public Sub New(ByVal cell As Cell, ByVal newText As String)
            m_Cell = cell
            m_NewText = newText
        End Sub

        Public ReadOnly Property Cell As Cell
            Get
                Return m_Cell
            End Get
        End Property

        ''' <summary>The edited text; Nothing when the edit was left unchanged or cancelled.</summary>
        Public ReadOnly Property NewText As String
            Get
                Return m_NewText
            End Get
        End Property

        ''' <summary>True keeps the node's old text.</summary>
        Public Property Cancel As Boolean
    End Class

    Public Class TreeNodeMouseEventArgs
        Inherits MouseEventArgs

        Private ReadOnly m_Node As Node

        Public Sub New(ByVal nd As Node, ByVal button As MouseButtons, ByVal clicks As Integer, ByVal x As Integer, ByVal y As Integer)
            MyBase.New(button, clicks, x, y, 0)
            m_Node = nd
        End Sub

        Public ReadOnly Property Node As Node
            Get
                Return m_Node
            End Get
        End Property
    End Class

End Namespace
