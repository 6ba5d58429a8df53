' Stands in for DevComponents DotNetBar: AdvPropertyGrid, a PropertyGrid under a Bar that carries the form's own buttons.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DevComponents.AdvTree

Namespace DevComponents.DotNetBar

    ''' <summary>
    ''' A property grid with a tool bar (Toolbar) above it. When the user changes a value, the grid
    ''' raises PropertyValueChanging and then PropertyValueChanged, both naming the property.
    ''' </summary>
    Public Class AdvPropertyGrid
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_Grid As New PropertyGrid()
        Private ReadOnly m_Toolbar As New Bar()
        Private ReadOnly m_Tree As PropertyTree
        Private m_PropertySort As ePropertySort

        Public Event PropertyValueChanging As EventHandler(Of PropertyValueChangingEventArgs)
        Public Event PropertyValueChanged As PropertyChangedEventHandler

        Public Sub New()
            m_Grid.Dock = DockStyle.Fill
            m_Toolbar.Dock = DockStyle.Top
            m_Toolbar.Height = 25
            Controls.Add(m_Grid)
            Controls.Add(m_Toolbar)
            m_Tree = New PropertyTree(m_Grid)
            PropertySort = ePropertySort.Categorized
            AddHandler m_Grid.PropertyValueChanged, AddressOf Grid_PropertyValueChanged
        End Sub

        Public Property SelectedObject As Object
            Get
                Return m_Grid.SelectedObject
            End Get
            Set(ByVal value As Object)
                m_Grid.SelectedObject = value
            End Set
        End Property

        Public ReadOnly Property Toolbar As Bar
            Get
                Return m_Toolbar
            End Get
        End Property

        ''' <summary>The rows of the grid as nodes: the selected property and its category.</summary>
        Public ReadOnly Property PropertyTree As PropertyTree
            Get
                Return m_Tree
            End Get
        End Property

        Public Property PropertySort As ePropertySort
            Get
                Return m_PropertySort
            End Get
            Set(ByVal value As ePropertySort)
                m_PropertySort = value
                Select Case value
                    Case ePropertySort.Alphabetical
                        m_Grid.PropertySort = System.Windows.Forms.PropertySort.Alphabetical
                    Case ePropertySort.Categorized
                        m_Grid.PropertySort = System.Windows.Forms.PropertySort.Categorized
                    Case Else
                        m_Grid.PropertySort = System.Windows.Forms.PropertySort.NoSort
                End Select
            End Set
        End Property

        Public Property GridLinesColor As Color
            Get
                Return m_Grid.LineColor
            End Get
            Set(ByVal value As Color)
                m_Grid.LineColor = value
            End Set
        End Property

        ''' <summary>
        ''' These three are only stored, and the inner PropertyGrid never reads them. Setting
        ''' SearchBoxVisible shows no search box here, unlike DotNetBar's AdvPropertyGrid, which
        ''' shows one above the rows.
        ''' </summary>
        Public Property SubPropertiesDefaultSort As ePropertySort
        Public Property HelpType As ePropertyGridHelpType
        Public Property SearchBoxVisible As Boolean

        ''' <summary>Reads the object's properties again, after some were added or removed.</summary>
        Public Sub RefreshProperties()
            Dim obj As Object = m_Grid.SelectedObject
            m_Grid.SelectedObject = Nothing
            m_Grid.SelectedObject = obj
        End Sub

        ''' <summary>Shows the current values of the properties.</summary>
        Public Sub RefreshPropertyValues()
            m_Grid.Refresh()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Sub Grid_PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs)
            Dim pd As PropertyDescriptor = e.ChangedItem.PropertyDescriptor
            Dim strName As String = If(pd Is Nothing, e.ChangedItem.Label, pd.Name)
            RaiseEvent PropertyValueChanging(Me, New PropertyValueChangingEventArgs(strName, pd, e.ChangedItem.Value))
            RaiseEvent PropertyValueChanged(Me, New PropertyChangedEventArgs(strName))
        End Sub
    End Class

    Public Class PropertyValueChangingEventArgs
        Inherits EventArgs

        Private ReadOnly m_PropertyName As String
        Private ReadOnly m_PropertyDescriptor As PropertyDescriptor
        Private ReadOnly m_NewValue As Object

        Public Sub New(ByVal propertyName As String, ByVal propertyDescriptor As PropertyDescriptor, ByVal newValue As Object)
            m_PropertyName = propertyName
            m_PropertyDescriptor = propertyDescriptor
            m_NewValue = newValue
        End Sub

        Public ReadOnly Property PropertyName As String
            Get
                Return m_PropertyName
            End Get
        End Property

        Public ReadOnly Property PropertyDescriptor As PropertyDescriptor
            Get
                Return m_PropertyDescriptor
            End Get
        End Property

        Public ReadOnly Property NewValue As Object
            Get
                Return m_NewValue
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The rows of an AdvPropertyGrid seen as a tree: SelectedNode is the selected row, with its
    ''' category (or parent property) as its Parent.
    ''' </summary>
    Public Class PropertyTree
        Private ReadOnly m_Grid As PropertyGrid

        Friend Sub New(ByVal grid As PropertyGrid)
            m_Grid = grid
        End Sub

        ''' <summary>The selected row; Nothing when none is.</summary>
        Public ReadOnly Property SelectedNode As Node
            Get
                If m_Grid.SelectedGridItem Is Nothing Then Return Nothing
                Return MakeNode(m_Grid.SelectedGridItem)
            End Get
        End Property

        ''' <summary>The place of the selected row among all rows, top to bottom; -1 when none is selected.</summary>
        Public ReadOnly Property SelectedIndex As Integer
            Get
                Dim giSelected As GridItem = m_Grid.SelectedGridItem
                If giSelected Is Nothing Then Return -1
                Dim giRoot As GridItem = giSelected
                While giRoot.Parent IsNot Nothing
                    giRoot = giRoot.Parent
                End While
                Dim lstRows As New List(Of GridItem)
                AddRows(giRoot, lstRows)
                Return lstRows.IndexOf(giSelected)
            End Get
        End Property

        Private Shared Sub AddRows(ByVal gi As GridItem, ByVal lstRows As List(Of GridItem))
            For Each giChild As GridItem In gi.GridItems
                lstRows.Add(giChild)
                AddRows(giChild, lstRows)
            Next
        End Sub

        Private Shared Function MakeNode(ByVal gi As GridItem) As Node
            Dim nd As New Node()
            nd.Text = gi.Label
            nd.Tag = gi
            If gi.Parent IsNot Nothing AndAlso gi.Parent.GridItemType <> GridItemType.Root Then MakeNode(gi.Parent).Nodes.Add(nd)
            Return nd
        End Function
    End Class

End Namespace
