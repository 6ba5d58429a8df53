' Stands in for DevComponents DotNetBar: ElementStyle, the look settings that the designer files give to trees and text boxes.
Imports System.Collections.ObjectModel
Imports System.Drawing

Namespace DevComponents.DotNetBar

    ''' <summary>
    ''' Look settings of an element. The plain controls here draw in the system style, so these
    ''' are only kept.
    ''' </summary>
    Public Class ElementStyle
        Public Property Name As String
        Public Property [Class] As String
        Public Property CornerType As eCornerType
        Public Property TextColor As Color
    End Class

    Public Class ElementStyleCollection
        Inherits Collection(Of ElementStyle)
    End Class

End Namespace
