' Holds shared module-level state for this code: a public flag, a private list and a private
' string.
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Module CreateUser



    Public VariablesExists As Boolean
    ''' <summary>
    ''' The list is created when the module loads, so it is never Nothing before first use.
    ''' </summary>
    Private VariableList As List(Of variables) = New List(Of variables)
    Private NEWUSER As String = ""


End Module
