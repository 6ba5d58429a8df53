' Tags cls3Stage with a string converter, so design-time editors such as a property grid show its
' value as a drop-down of three fixed text choices.
Imports System.ComponentModel

<TypeConverter(GetType(clsThreestage))> _
Public Class cls3Stage
    Private _bar As String
    ReadOnly Property bar()
        Get
            Return _bar
        End Get
    End Property
End Class

Public Class clsThreestage
    Inherits StringConverter
    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) _
    As StandardValuesCollection
        Return New StandardValuesCollection(mylist)
    End Function
    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Returning True limits entry to the listed values, so free text is rejected.
    ''' </summary>
    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Builds a fresh list on each call, and the order of adds is the drop-down order.
    ''' </summary>
    Private Function mylist() As IList
        Dim list As New Collection
        list.Add("")
        list.Add("True")
        list.Add("False")
        Return list
    End Function
End Class
