Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces

''' <summary>
''' The program's PowerShell host, behind Global_Variables.objPS. One runspace is opened when the
''' object is made and kept for its life, so what a script sets ($PS_Session, $UAMError ...) is
''' still there for the next call.
''' </summary>
Public Class PowerShell

    Private ReadOnly rsRunspace As Runspace

    Public Sub New()
        rsRunspace = RunspaceFactory.CreateRunspace()
        rsRunspace.Open()
    End Sub

    ''' <summary>
    ''' Runs the script in the runspace and gives the objects it wrote. A script that cannot run
    ''' throws; errors that its commands write are left to -ErrorVariable.
    ''' </summary>
    Private Function Invoke(ByVal strScript As String) As Collection(Of PSObject)
        ' The library's PowerShell class, not this one.
        Using psPipeline As System.Management.Automation.PowerShell = System.Management.Automation.PowerShell.Create()
            psPipeline.Runspace = rsRunspace
            Return psPipeline.AddScript(strScript).Invoke()
        End Using
    End Function

    ''' <summary>
    ''' Runs the script and tells whether it gave a result: True when it wrote an object other
    ''' than $null or $false (a session found, a snap-in loaded, records in an error variable),
    ''' False when it wrote nothing.
    ''' </summary>
    Public Function Eval(ByVal strScript As String) As Boolean
        For Each psResult As PSObject In Invoke(strScript)
            If psResult IsNot Nothing AndAlso Not False.Equals(psResult.BaseObject) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Runs the script and gives what it wrote, one line for each object (the records of an
    ''' error variable give their messages).
    ''' </summary>
    Public Function RunScript(ByVal strScript As String) As String
        Dim sbOutput As New System.Text.StringBuilder
        For Each psResult As PSObject In Invoke(strScript)
            If psResult IsNot Nothing Then sbOutput.AppendLine(psResult.ToString())
        Next
        Return sbOutput.ToString()
    End Function

End Class
