Imports System.ComponentModel

Namespace CustomCls

    ''' <summary>
    ''' The property bag that the template and AD attribute grids show. Each CustomProperty added
    ''' is presented to the grid as one property (ICustomTypeDescriptor), in its category, with
    ''' the editor that its type gives.
    ''' </summary>
    Public Class CustomClass
        Implements ICustomTypeDescriptor

        Private ReadOnly Items As New List(Of CustomProperty)

        Public Sub Add(ByVal Value As CustomProperty)
            Items.Add(Value)
        End Sub

        ''' <summary>
        ''' Removes the first property with this name; a name not held is ignored.
        ''' </summary>
        Public Sub Remove(ByVal Name As String)
            Dim Index As Integer = Items.FindIndex(Function(Prop) Prop.Name = Name)
            If Index <> -1 Then Items.RemoveAt(Index)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Integer) As CustomProperty
            Get
                Return Items(Index)
            End Get
        End Property

        Public ReadOnly Property ItemCount As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>
        ''' One descriptor for each visible item, in the order they were added.
        ''' </summary>
        Public Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Dim Props As New List(Of PropertyDescriptor)
            For Each Prop As CustomProperty In Items
                If Prop.Visible Then Props.Add(New CustomPropertyDescriptor(Prop))
            Next
            Return New PropertyDescriptorCollection(Props.ToArray)
        End Function

        Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Return GetProperties(Nothing)
        End Function

        Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
            Return TypeDescriptor.GetAttributes(Me, True)
        End Function

        Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
            Return TypeDescriptor.GetClassName(Me, True)
        End Function

        Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
            Return TypeDescriptor.GetComponentName(Me, True)
        End Function

        Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
            Return TypeDescriptor.GetConverter(Me, True)
        End Function

        Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
            Return TypeDescriptor.GetDefaultEvent(Me, True)
        End Function

        Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
            Return Nothing
        End Function

        Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
            Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
        End Function

        Public Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, attributes, True)
        End Function

        Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, True)
        End Function

        Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
            Return Me
        End Function

    End Class

    ''' <summary>
    ''' One item of a CustomClass. Type is the type the grid sees, so it picks the editor: Boolean
    ''' gives a True/False list, clsPGButton a button. TAG starts as the description, which the AD
    ''' attribute grid fills with the W2K TYPE and writes back to that column from TAG.
    ''' </summary>
    Public Class CustomProperty
        Public Property Name As String
        Public Property Value As Object
        Public Property Type As Type
        Public Property [ReadOnly] As Boolean
        Public Property Visible As Boolean
        Public Property Description As String
        Public Property Category As String
        Public Property TAG As Object

        Public Sub New(ByVal sName As String, ByVal oValue As Object, ByVal tType As Type, ByVal bReadOnly As Boolean, ByVal bVisible As Boolean, ByVal sDescription As String, ByVal sCategory As String)
            Name = sName
            Value = oValue
            Type = tType
            [ReadOnly] = bReadOnly
            Visible = bVisible
            Description = sDescription
            Category = sCategory
            TAG = sDescription
        End Sub
    End Class

    ''' <summary>
    ''' Presents a CustomProperty to the grid; reads and writes go to the item itself.
    ''' </summary>
    Friend Class CustomPropertyDescriptor
        Inherits PropertyDescriptor

        Private ReadOnly Prop As CustomProperty

        Public Sub New(ByVal Item As CustomProperty)
            MyBase.New(Item.Name, Nothing)
            Prop = Item
        End Sub

        ''' <summary>
        ''' The row's label. Mono's PropertyGrid, sorting by category, takes a row labelled like a
        ''' category for that category and drops it ("Logon Hours", "Logon Script"), so such a
        ''' label ends with a space; Name stays the item's name.
        ''' </summary>
        Public Overrides ReadOnly Property DisplayName As String
            Get
                If Prop.Name = Prop.Category Then Return Prop.Name & " "
                Return Prop.Name
            End Get
        End Property

        Public Overrides ReadOnly Property Category As String
            Get
                Return Prop.Category
            End Get
        End Property

        Public Overrides ReadOnly Property Description As String
            Get
                Return Prop.Description
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(CustomClass)
            End Get
        End Property

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return Prop.ReadOnly
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return Prop.Type
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return Prop.Value
        End Function

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            Prop.Value = value
            OnValueChanged(component, EventArgs.Empty)
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

End Namespace
