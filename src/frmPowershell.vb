''' <summary>
''' Global_Variables keeps one of these; no code uses a member of it, so it is a plain form.
''' </summary>
Public Class frmPowershell
    Inherits System.Windows.Forms.Form
End Class
