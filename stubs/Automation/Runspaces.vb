' Stand-in for Windows PowerShell (System.Management.Automation): the runspace, PowerShell pipeline and
' output objects that the program's PowerShell class uses, running scripts in the small shell of Shell.vb.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel

Namespace System.Management.Automation

    ''' <summary>An object that a script wrote.</summary>
    Public Class PSObject
        Public Sub New(ByVal obj As Object)
            BaseObject = obj
        End Sub

        Public ReadOnly Property BaseObject As Object

        Public Overrides Function ToString() As String
            Return If(BaseObject Is Nothing, "", BaseObject.ToString())
        End Function
    End Class

    ''' <summary>A pipeline of scripts, run in a runspace.</summary>
    Public NotInheritable Class PowerShell
        Implements IDisposable

        Private ReadOnly lstScripts As New List(Of String)

        Private Sub New()
        End Sub

        Public Shared Function Create() As PowerShell
            Return New PowerShell()
        End Function

        Public Property Runspace As Runspaces.Runspace

        Public Function AddScript(ByVal script As String) As PowerShell
            lstScripts.Add(script)
            Return Me
        End Function

        ''' <summary>Runs the scripts in the runspace and gives what they wrote.</summary>
        Public Function Invoke() As Collection(Of PSObject)
            If Runspace Is Nothing OrElse Not Runspace.IsOpen Then Throw New InvalidOperationException("The runspace is not opened.")
            Dim colResults As New Collection(Of PSObject)
            For Each strScript As String In lstScripts
                For Each oValue As Object In Runspace.Shell.Run(strScript, Runspace.Shell.Local, New List(Of Object))
                    colResults.Add(New PSObject(oValue))
                Next
            Next
            Return colResults
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace System.Management.Automation.Runspaces

    Public NotInheritable Class RunspaceFactory
        Private Sub New()
        End Sub

        Public Shared Function CreateRunspace() As Runspace
            Return New Runspace()
        End Function
    End Class

    ''' <summary>
    ''' A runspace: the shell's own variables, snap-ins and sessions, kept from one script to the next.
    ''' </summary>
    Public Class Runspace
        Friend ReadOnly Shell As New Shell()
        Friend IsOpen As Boolean

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' Every command line that the runspaces of this process ran, in order, those inside
        ''' Invoke-Command's script blocks included (stand-in only: tests read what was sent).
        ''' </summary>
        Public Shared ReadOnly Property CommandLog As ReadOnlyCollection(Of String)
            Get
                Return Shell.Log
            End Get
        End Property

        Public Sub Open()
            IsOpen = True
        End Sub
    End Class

End Namespace
