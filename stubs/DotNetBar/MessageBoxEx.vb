' Stands in for DevComponents DotNetBar: MessageBoxEx, OfficeForm and Office2007Form, on the plain Windows Forms MessageBox and Form.
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    ''' <summary>
    ''' Shows a message box. Every call is handed on to MessageBox.Show with the same arguments.
    ''' </summary>
    Public NotInheritable Class MessageBoxEx

        Private Sub New()
        End Sub

        Public Shared Function Show(ByVal text As String) As DialogResult
            Return MessageBox.Show(text)
        End Function

        Public Shared Function Show(ByVal text As String, ByVal caption As String) As DialogResult
            Return MessageBox.Show(text, caption)
        End Function

        Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon)
        End Function

    End Class

    ''' <summary>
    ''' A form in the suite's style; here a plain Form.
    ''' </summary>
    Public Class OfficeForm
        Inherits Form
    End Class

    ''' <summary>
    ''' A form in the suite's 2007 style; here a plain Form.
    ''' </summary>
    Public Class Office2007Form
        Inherits Form
    End Class

End Namespace
