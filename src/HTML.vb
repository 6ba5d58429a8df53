' Opens the program's compiled HTML help file at a chosen window through the HtmlHelp API.
' HTMLHelpContents builds the path from SetHTMLHelpStrings plus ">" and a window name, then passes
' it along with the main form's handle.
Imports System.Runtime.InteropServices
Imports UAM.Global_Variables

Module HTML
    Private Const HH_DISPLAY_TOC As Short = &H1S
    Private Const HH_CLOSE_ALL As Short = &H12S
    <DllImportAttribute("hhctrl.ocx", EntryPoint:="HtmlHelpA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Function htmlhelp(ByVal hwnd As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpHelpFile As String, _
                             ByVal wCommand As Integer, ByVal dwData As Integer) As Integer
    End Function

    Public Function SetHTMLHelpStrings(ByVal intSelHelpFile As Short) As String
        ' This function formats and returns strings that point to the HTML Help files.
        Dim strAnswer As String

        ' Only 1 is mapped. Any other value returns Nothing, and the help call then receives just
        ' ">" and the window name.
        Select Case intSelHelpFile
            Case 1
                strAnswer = My.Application.Info.DirectoryPath & "\uam.chm"
        End Select

        Return strAnswer

    End Function

    Public Sub HTMLHelpContents(ByVal intHelpFile As Short, ByRef strWindow As String)
        ' Uses the HtmlHelp API function to display the HTML help
        Dim hwnd As Integer
        Dim strFilePage As String
        Dim intError As Integer


        hwnd = frmMain.Instance.Handle.ToInt32
        strFilePage = SetHTMLHelpStrings(intHelpFile) & ">" + strWindow
        intError = htmlhelp(hwnd, strFilePage, HH_DISPLAY_TOC, 0)

    End Sub
End Module
