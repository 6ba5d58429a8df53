''' <summary>
''' One entry of a combo box: the text it shows and the key it stands for. NUTemplate and
''' NUSiteName on the Create User pane hold template and site GUIDs; frmMulti_User's coEmail holds
''' an Exchange version number.
''' </summary>
Public Class ComboBoxItem
    Private _Text As String

    ''' <summary>
    ''' The key the entry stands for.
    ''' </summary>
    Public Property Value As String

    Public Sub New(ByVal strText As String, ByVal strValue As String)
        _Text = strText
        Value = strValue
    End Sub

    ''' <summary>
    ''' The combo box shows what ToString gives back.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _Text
    End Function
End Class
