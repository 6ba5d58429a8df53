' Stands in for DevComponents DotNetBar: the items of a Bar (BaseItem, ButtonItem, LabelItem, DockContainerItem), shown as ToolStrip items and tab pages.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    ''' <summary>
    ''' An item of a Bar or of another item. Each time the Bar lays out its items it asks every
    ''' item for a fresh ToolStripItem (MakeStripItem) and keeps it in StripItem, so later changes
    ''' of Text and the like reach the item on screen.
    ''' </summary>
    Public MustInherit Class BaseItem
        Private m_Text As String
        Private m_Tooltip As String
        Private ReadOnly m_SubItems As SubItemsCollection

        ''' <summary>The Bar or item whose collection holds this item.</summary>
        Friend Owner As Object
        ''' <summary>What shows this item on the Bar's ToolStrip, if anything does yet.</summary>
        Friend StripItem As ToolStripItem

        Public Event Click As EventHandler

        Protected Sub New()
            m_SubItems = New SubItemsCollection(Me)
        End Sub

        Public Property Name As String

        Public Overridable Property Text As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = value
                If StripItem IsNot Nothing Then StripItem.Text = value
            End Set
        End Property

        Public Property Tooltip As String
            Get
                Return m_Tooltip
            End Get
            Set(ByVal value As String)
                m_Tooltip = value
                If StripItem IsNot Nothing Then StripItem.ToolTipText = value
            End Set
        End Property

        Public ReadOnly Property SubItems As SubItemsCollection
            Get
                Return m_SubItems
            End Get
        End Property

        ''' <summary>The Bar this item belongs to, through its owners.</summary>
        Friend Function ContainerBar() As Bar
            Dim objOwner As Object = Owner
            While TypeOf objOwner Is BaseItem
                objOwner = DirectCast(objOwner, BaseItem).Owner
            End While
            Return TryCast(objOwner, Bar)
        End Function

        ''' <summary>Makes the ToolStripItem that shows this item; Nothing for items shown otherwise.</summary>
        Friend Overridable Function MakeStripItem(ByVal bInMenu As Boolean) As ToolStripItem
            Return Nothing
        End Function

        Protected Sub OnClick(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>
    ''' The items of a Bar or of an item. A change lays out the Bar again.
    ''' </summary>
    Public Class SubItemsCollection
        Inherits Collection(Of BaseItem)

        Private ReadOnly m_Owner As Object

        Friend Sub New(ByVal owner As Object)
            m_Owner = owner
        End Sub

        Public Sub AddRange(ByVal items As BaseItem())
            For Each item As BaseItem In items
                Add(item)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As BaseItem)
            MyBase.InsertItem(index, item)
            item.Owner = m_Owner
            Changed()
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As BaseItem)
            Me(index).Owner = Nothing
            MyBase.SetItem(index, item)
            item.Owner = m_Owner
            Changed()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Me(index).Owner = Nothing
            MyBase.RemoveItem(index)
            Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each item As BaseItem In Me
                item.Owner = Nothing
            Next
            MyBase.ClearItems()
            Changed()
        End Sub

        Private Sub Changed()
            Dim objBar As Bar = TryCast(m_Owner, Bar)
            If objBar Is Nothing AndAlso TypeOf m_Owner Is BaseItem Then objBar = DirectCast(m_Owner, BaseItem).ContainerBar()
            If objBar IsNot Nothing Then objBar.RefreshItems()
        End Sub
    End Class

    ''' <summary>
    ''' A button: a ToolStripButton on a Bar, a split button when it has sub items, a menu item
    ''' inside another button's drop-down.
    ''' </summary>
    Public Class ButtonItem
        Inherits BaseItem

        Private m_Image As Image
        Private m_ButtonStyle As eButtonStyle

        Public Sub New()
        End Sub

        Public Sub New(ByVal sItemName As String, ByVal sText As String)
            Name = sItemName
            Text = sText
        End Sub

        Public Property Image As Image
            Get
                Return m_Image
            End Get
            Set(ByVal value As Image)
                m_Image = value
                If StripItem IsNot Nothing Then
                    StripItem.Image = value
                    StripItem.DisplayStyle = DisplayStyle()
                End If
            End Set
        End Property

        Public Property ButtonStyle As eButtonStyle
            Get
                Return m_ButtonStyle
            End Get
            Set(ByVal value As eButtonStyle)
                m_ButtonStyle = value
                If StripItem IsNot Nothing Then StripItem.DisplayStyle = DisplayStyle()
            End Set
        End Property

        Private Function DisplayStyle() As ToolStripItemDisplayStyle
            Select Case m_ButtonStyle
                Case eButtonStyle.TextOnlyAlways
                    Return ToolStripItemDisplayStyle.Text
                Case eButtonStyle.ImageAndText
                    Return ToolStripItemDisplayStyle.ImageAndText
                Case Else
                    If m_Image Is Nothing Then Return ToolStripItemDisplayStyle.Text
                    Return ToolStripItemDisplayStyle.Image
            End Select
        End Function

        Friend Overrides Function MakeStripItem(ByVal bInMenu As Boolean) As ToolStripItem
            Dim tsItem As ToolStripItem
            If bInMenu Then
                Dim tsMenu As New ToolStripMenuItem()
                AddHandler tsMenu.Click, AddressOf OnClick
                AddSubItems(tsMenu.DropDownItems)
                tsItem = tsMenu
            ElseIf SubItems.Count > 0 Then
                Dim tsSplit As New ToolStripSplitButton()
                AddHandler tsSplit.ButtonClick, AddressOf OnClick
                AddSubItems(tsSplit.DropDownItems)
                tsItem = tsSplit
            Else
                tsItem = New ToolStripButton()
                AddHandler tsItem.Click, AddressOf OnClick
            End If
            tsItem.Name = Name
            tsItem.Text = Text
            tsItem.Image = m_Image
            tsItem.ToolTipText = Tooltip
            If Not bInMenu Then tsItem.DisplayStyle = DisplayStyle()
            StripItem = tsItem
            Return tsItem
        End Function

        Private Sub AddSubItems(ByVal tsItems As ToolStripItemCollection)
            For Each item As BaseItem In SubItems
                Dim tsSub As ToolStripItem = item.MakeStripItem(True)
                If tsSub IsNot Nothing Then tsItems.Add(tsSub)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A text on a Bar, for example a status bar's message: a ToolStripLabel.
    ''' </summary>
    Public Class LabelItem
        Inherits BaseItem

        Friend Overrides Function MakeStripItem(ByVal bInMenu As Boolean) As ToolStripItem
            StripItem = New ToolStripLabel(Text)
            StripItem.Name = Name
            StripItem.ToolTipText = Tooltip
            Return StripItem
        End Function
    End Class

    ''' <summary>
    ''' A docked window: one tab page of its Bar, holding Control (a Form is shown inside it,
    ''' without its own frame).
    ''' </summary>
    Public Class DockContainerItem
        Inherits BaseItem

        Private m_Control As Control
        Private m_Visible As Boolean = True
        ''' <summary>The tab page that shows this item on its Bar.</summary>
        Friend ReadOnly Page As New TabPage()

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
                Page.Text = value
            End Set
        End Property

        Public Property Control As Control
            Get
                Return m_Control
            End Get
            Set(ByVal value As Control)
                If m_Control IsNot Nothing Then Page.Controls.Remove(m_Control)
                m_Control = value
                If value Is Nothing Then Exit Property
                Dim frm As Form = TryCast(value, Form)
                If frm IsNot Nothing Then
                    frm.TopLevel = False
                    frm.FormBorderStyle = FormBorderStyle.None
                End If
                value.Dock = DockStyle.Fill
                Page.Controls.Add(value)
                value.Visible = True
            End Set
        End Property

        ''' <summary>False takes the tab off its Bar until it is made visible again.</summary>
        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                If m_Visible = value Then Exit Property
                m_Visible = value
                Dim objBar As Bar = ContainerBar()
                If objBar IsNot Nothing Then objBar.RefreshItems()
            End Set
        End Property

        ''' <summary>Whether this is the tab shown on its Bar; True brings it to the front.</summary>
        Public Property Selected As Boolean
            Get
                Dim objBar As Bar = ContainerBar()
                Return objBar IsNot Nothing AndAlso objBar.SelectedDockContainerItem Is Me
            End Get
            Set(ByVal value As Boolean)
                Dim objBar As Bar = ContainerBar()
                If value AndAlso objBar IsNot Nothing Then objBar.SelectedDockContainerItem = Me
            End Set
        End Property

        ''' <summary>Brings the tab to the front and gives its control the focus.</summary>
        Public Sub Focus()
            Selected = True
            If m_Control IsNot Nothing Then m_Control.Focus()
        End Sub
    End Class

End Namespace
