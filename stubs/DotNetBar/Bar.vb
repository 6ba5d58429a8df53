' Stands in for DevComponents DotNetBar: Bar, DotNetBarManager and BarUtilities, as a panel holding a ToolStrip and a TabControl.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    ''' <summary>
    ''' A tool bar, status bar or dock bar. Its buttons and labels show on a ToolStrip; its
    ''' DockContainerItems show as the pages of a TabControl. Both fill the bar and are made when
    ''' first needed, so the bar can also hold other controls (Controls.Add).
    ''' </summary>
    Public Class Bar
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_Items As SubItemsCollection
        Private m_Strip As ToolStrip
        Private m_Tabs As TabControl
        Private m_Initializing As Boolean
        Private m_AutoHide As Boolean

        Public Sub New()
            m_Items = New SubItemsCollection(Me)
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return m_Items
            End Get
        End Property

        Public Property AntiAlias As Boolean
        Public Property Stretch As Boolean
        Public Property Style As eDotNetBarStyle
        Public Property BarType As eBarType
        Public Property DockSide As eDockSide
        Public Property DoubleClickBehavior As eDoubleClickBarBehavior
        Public Property IsMaximized As Boolean
        Public Property AlwaysDisplayKeyAccelerators As Boolean

        ''' <summary>True folds the bar away; False shows it pinned open.</summary>
        Public Property AutoHide As Boolean
            Get
                Return m_AutoHide
            End Get
            Set(ByVal value As Boolean)
                m_AutoHide = value
                Visible = Not value
            End Set
        End Property

        ''' <summary>The DockContainerItem whose tab is in front; Nothing when the bar has none.</summary>
        Public Property SelectedDockContainerItem As DockContainerItem
            Get
                If m_Tabs Is Nothing OrElse m_Tabs.SelectedTab Is Nothing Then Return Nothing
                For Each item As BaseItem In m_Items
                    Dim dci As DockContainerItem = TryCast(item, DockContainerItem)
                    If dci IsNot Nothing AndAlso dci.Page Is m_Tabs.SelectedTab Then Return dci
                Next
                Return Nothing
            End Get
            Set(ByVal value As DockContainerItem)
                If m_Tabs IsNot Nothing AndAlso value IsNot Nothing AndAlso m_Tabs.TabPages.Contains(value.Page) Then m_Tabs.SelectedTab = value.Page
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            m_Initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            m_Initializing = False
            RefreshItems()
        End Sub

        ''' <summary>Shows the items again after a change of the items or of their visibility.</summary>
        Friend Sub RefreshItems()
            If m_Initializing Then Exit Sub
            Dim lstTools As New List(Of ToolStripItem)
            Dim lstPages As New List(Of TabPage)
            For Each item As BaseItem In m_Items
                Dim dci As DockContainerItem = TryCast(item, DockContainerItem)
                If dci Is Nothing Then
                    Dim tsItem As ToolStripItem = item.MakeStripItem(False)
                    If tsItem IsNot Nothing Then lstTools.Add(tsItem)
                ElseIf dci.Visible Then
                    lstPages.Add(dci.Page)
                End If
            Next

            If lstTools.Count > 0 OrElse m_Strip IsNot Nothing Then
                If m_Strip Is Nothing Then
                    m_Strip = New ToolStrip()
                    m_Strip.GripStyle = ToolStripGripStyle.Hidden
                    m_Strip.Dock = DockStyle.Fill
                    Controls.Add(m_Strip)
                End If
                m_Strip.Items.Clear()
                m_Strip.Items.AddRange(lstTools.ToArray())
            End If

            If lstPages.Count > 0 OrElse m_Tabs IsNot Nothing Then
                If m_Tabs Is Nothing Then
                    m_Tabs = New TabControl()
                    m_Tabs.Dock = DockStyle.Fill
                    Controls.Add(m_Tabs)
                End If
                Dim tpSelected As TabPage = m_Tabs.SelectedTab
                For Each tp As TabPage In m_Tabs.TabPages.Cast(Of TabPage)().ToList()
                    If Not lstPages.Contains(tp) Then m_Tabs.TabPages.Remove(tp)
                Next
                For i As Integer = 0 To lstPages.Count - 1
                    If m_Tabs.TabPages.IndexOf(lstPages(i)) <> i Then
                        m_Tabs.TabPages.Remove(lstPages(i))
                        m_Tabs.TabPages.Insert(i, lstPages(i))
                    End If
                Next
                If tpSelected IsNot Nothing AndAlso m_Tabs.TabPages.Contains(tpSelected) Then m_Tabs.SelectedTab = tpSelected
                If m_Tabs.SelectedIndex = -1 AndAlso m_Tabs.TabCount > 0 Then m_Tabs.SelectedIndex = 0
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Keeps the dock bars of a main window, so code can walk them (Bars).
    ''' </summary>
    Public Class DotNetBarManager
        Inherits Component

        Private ReadOnly m_Bars As New Collection(Of Bar)

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property Bars As Collection(Of Bar)
            Get
                Return m_Bars
            End Get
        End Property
    End Class

    Public NotInheritable Class BarUtilities

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Shows or hides a docked window; showing it also shows its Bar.
        ''' </summary>
        Public Shared Sub SetDockContainerVisible(ByVal item As DockContainerItem, ByVal visible As Boolean)
            item.Visible = visible
            Dim objBar As Bar = item.ContainerBar()
            If visible AndAlso objBar IsNot Nothing Then objBar.Visible = True
        End Sub
    End Class

End Namespace
