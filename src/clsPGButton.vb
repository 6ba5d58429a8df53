Imports System.ComponentModel
Imports System.Drawing.Design

''' <summary>
''' The type of the template grid's "Group" and "Logon Hours" properties, and their editor: the
''' grid shows a button that opens the template's groups (frmAddGroups) or its logon hours
''' (frmLogonHours). Both forms take the template from the template grid's Tag.
''' </summary>
<Editor(GetType(clsPGButton), GetType(UITypeEditor))> _
Public Class clsPGButton
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    ''' <summary>
    ''' The value is only the button's caption, so it is handed back unchanged; each form saves
    ''' its own changes.
    ''' </summary>
    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Select Case context.PropertyDescriptor.Name
            Case "Group"
                ' A new form each time: frmAddGroups fills its lists only in its Load.
                frmShowGroups = New frmAddGroups
                frmShowGroups.ShowDialog()
            Case "Logon Hours"
                frmLogon = New frmLogonHours
                frmLogon.ShowDialog()
        End Select
        Return value
    End Function

End Class
