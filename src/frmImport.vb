' Loads a delimited text file into DataGridView1 and lets the user label its columns with
' placeholder tokens such as %FIRSTNAME% or %IMPORT3%. Column 0 of the grid is a per-row checkbox,
' and file fields fill columns 1 onward. A right-click stores the clicked column index in col, and
' the context menu handlers then rename that header and record the index in shared variables such
' as ColumnFirstName, keeping ImportGroupNum as a count of %GROUP% columns. Header text and the
' SkipPrompt, StopOnWarning and StopOnError options persist under Settings in the XML file named
' by strXMLFile and are read back when the form loads. Loading a file enables
' frmCreateUser.btnImport, and Reset disables it again.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.DirectoryServices
Imports System.IO
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports DevComponents.DotNetBar
Imports System.Text.RegularExpressions
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Public Class frmImport
    ''' <summary>
    ''' Index of the column last right-clicked, set by DataGridView1_MouseDown; -1 means the click
    ''' hit no column, and it stays 0 (the checkbox column) until the first right-click.
    ''' </summary>
    Private col As Integer

    ''' <summary>
    ''' Show the file open dialog, populates DataGridView1
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnBrowse_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowse.Click
        Dim objFile As New OpenFileDialog
        Dim columns() As String
        Dim count As Integer
        Dim row As DataGridViewRow
        Dim Delim As String
        Dim columnNumber As Integer
        Dim intCounter As Integer

        ' With no radio button checked, Delim stays "" and is still passed to Split.
        Delim = ""
        If RadioButton1.Checked = True Then
            Delim = ","
        End If
        If RadioButton2.Checked = True Then
            Delim = Chr(9)
        End If
        If RadioButton3.Checked = True Then
            Delim = ";"
        End If
        If RadioButton4.Checked = True Then
            Delim = strDelimiter.Text()
        End If

        objFile.Filter = "CSV files (*.csv)|*.csv|txt files (*.txt)|*.txt|All files (*.*)|*.*"
        objFile.FilterIndex = 1
        objFile.RestoreDirectory = True
        If objFile.ShowDialog() = DialogResult.OK Then
            strImportfile.Text = objFile.FileName
            Dim userStream As StreamReader = Nothing
            Try
                userStream = New StreamReader(objFile.FileName, System.Text.Encoding.UTF8)
                If Not userStream Is Nothing Then
                    Dim strTemp As String
                    ' The first line sets the grid width and is then kept as an ordinary data row.
                    ' For an empty file ReadLine returns Nothing, Split throws, and the Catch
                    ' below swallows it, so the import button is not enabled.
                    strTemp = userStream.ReadLine()
                    columns = strTemp.Split(Delim)
                    DataGridView1.Rows.Clear()
                    'handle header rows
                    If columns.Length > DataGridView1.Columns.Count - 1 Then
                        ' Grows the grid to one data column per field. Example: 4 columns
                        ' (checkbox plus 3) and a 5-field first line give intCounter 4 and 5,
                        ' adding columns named "5" and "6" headed %IMPORT4% and %IMPORT5%, so
                        ' column index n is headed %IMPORTn%.
                        For intCounter = DataGridView1.Columns.Count To columns.Length
                            DataGridView1.Columns.Add((intCounter + 1).ToString, ("%IMPORT" + Trim(intCounter.ToString + "%")))
                        Next
                    ElseIf columns.Length < DataGridView1.Columns.Count - 1 Then
                        ' Number of surplus data columns: Count - 1 - fields. Example: 6 columns
                        ' and 3 fields give (3 - 6 + 1) * -1 = 2, so the last two columns are
                        ' removed.
                        columnNumber = (columns.Length - DataGridView1.Columns.Count + 1) * -1
                        For intCounter = 1 To columnNumber
                            DataGridView1.Columns.Remove(DataGridView1.Columns.GetLastColumn(DataGridViewElementStates.None, DataGridViewElementStates.None))
                        Next
                    End If
                    'handle normal rows
                    count = DataGridView1.Rows.Add
                    row = DataGridView1.Rows(count)
                    ' After the resize, Count - 2 is the last field index, so every field of the
                    ' first line has a cell; cell n + 1 receives field n because cell 0 is the
                    ' checkbox.
                    For intCounter = 0 To DataGridView1.Columns.Count - 2
                        row.Cells(intCounter + 1).Value = columns(intCounter)
                    Next

                    While userStream.Peek() <> -1
                        strTemp = userStream.ReadLine()
                        columns = strTemp.Split(Delim)
                        count = DataGridView1.Rows.Add
                        row = DataGridView1.Rows(count)
                        For intCounter = 0 To DataGridView1.Columns.Count - 2
                            ' A line with fewer fields stops early and leaves its remaining cells
                            ' empty; extra fields beyond the grid width are dropped because the
                            ' loop is bounded by the column count.
                            If columns.Length = intCounter Then Exit For
                            row.Cells(intCounter + 1).Value = columns(intCounter)
                        Next
                    End While
                    userStream.Close()
                    ' This is reached only after the whole file was read. Reset disables this button
                    ' again.
                    frmCreateUser.btnImport.Enabled = True
                End If
            Catch ex As Exception
                ' Read and parse errors are only shown when Logging is in debugging mode;
                ' otherwise the grid keeps whatever rows were added before the failure.
                If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error importing file:")
            Finally
                If Not userStream Is Nothing Then userStream.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Write out headers to the XML file
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        Dim i As Short = 0
        Try
            For Each col As DataGridViewColumn In DataGridView1.Columns
                ' Column 0 is skipped, so data column n is saved as key Column{n}. Keys beyond the
                ' current column count are not removed here, and on load the read continues until
                ' the first missing key; btnClear_Click deletes the whole node.
                If i > 0 Then XML.Write_XML_Value(strXMLFile, "Settings/ImportHeaders", "Column" & i, col.HeaderText)
                i += 1
            Next
            frmMain.Instance.lbStatus.Text = "Headers saved."
        Catch ex As System.Exception
            MessageBoxEx.Show("Error Writing to xml file: " & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Delete header XML node, clear header
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClear_Click(sender As System.Object, e As System.EventArgs) Handles btnClear.Click
        Dim i As Short

        Try
            ' Removes every saved header so the next load starts from the designer headers; only
            ' header text is reset below, and ColumnFirstName, the other shared indexes and
            ' ImportGroupNum keep their values.
            XML.Delete_Tree(strXMLFile, "Settings/ImportHeaders")
            For i = 1 To DataGridView1.ColumnCount - 1
                DataGridView1.Columns(i).HeaderText = "%IMPORT" & i & "%"
            Next
            frmMain.Instance.lbStatus.Text = "Headers cleared."
        Catch ex As Exception
            MessageBoxEx.Show("Error Deleting xml nodes:" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub btnSelect_Click(sender As System.Object, e As System.EventArgs) Handles btnSelect.Click
        Dim row As DataGridViewRow

        Try
            For Each row In DataGridView1.Rows
                ' Cell 0 is the checkbox column; exceptions are ignored.
                row.Cells(0).Value = True
            Next
        Catch

        End Try
    End Sub

    Private Sub btnClearAll_Click(sender As System.Object, e As System.EventArgs) Handles btnClearAll.Click
        Dim row As DataGridViewRow

        Try
            For Each row In DataGridView1.Rows
                row.Cells(0).Value = False
            Next
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Form loading, loads settings from the settings XML file
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmImport_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim strHeader As String
        Dim i As Integer = 1

        ' This first read sits outside the Try, so an exception from it reaches the caller instead
        ' of the debugging message.
        strHeader = XML.Read_XML_Value(strXMLFile, "Settings/ImportHeaders", "Column1", Nothing)
        Try
            ' Reads Column1, Column2 and so on until a key is missing, relabelling existing data
            ' columns and adding a column for each saved header beyond the grid width.
            While Not strHeader = Nothing
                If i <= DataGridView1.Columns.Count - 1 Then
                    DataGridView1.Columns(i).HeaderText = strHeader
                Else
                    DataGridView1.Columns.Add("Column" & i, strHeader)
                End If
                'set headers
                Select Case strHeader
                    Case "%FIRSTNAME%"
                        ColumnFirstName = i
                    Case "%MIDDLE%", "%MIDDLENAME%"
                        ColumnMiddleName = i
                    Case "%LASTNAME%"
                        ColumnLastName = i
                    Case "%USERID%"
                        ColumnUserIDName = i
                    Case "%PASSWORD%"
                        ColumnPwdName = i
                    Case "%CN%"
                        ColumnUserCNName = i
                End Select
                ' i advances for every header; %GROUP% and %IMPORTn% headers set no index here and
                ' leave ImportGroupNum unchanged.
                i += 1

                strHeader = XML.Read_XML_Value(strXMLFile, "Settings/ImportHeaders", "Column" & i, Nothing)
            End While
            'import options
            strHeader = XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "SkipPrompt", Nothing)
            ' Any value other than "Yes", including a missing one, unchecks the box. Assigning
            ' Checked raises the CheckedChanged handlers below when the value changes, and they
            ' write the value back; with StopOnWarning "Yes", that handler also writes StopOnError
            ' "Yes" before it is read next.
            If strHeader = "Yes" Then
                SkipPrompt.Checked = True
            Else
                SkipPrompt.Checked = False
            End If
            strHeader = XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "StopOnWarning", Nothing)
            If strHeader = "Yes" Then
                StopWarning.Checked = True
            Else
                StopWarning.Checked = False
            End If
            strHeader = XML.Read_XML_Value(strXMLFile, "Settings/Preferences", "StopOnError", Nothing)
            If strHeader = "Yes" Then
                StopErrors.Checked = True
            Else
                StopErrors.Checked = False
            End If

        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error Loading Import form")
        End Try

    End Sub

    ''' <summary>
    ''' Use the context menu to re name the column headers.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FirstNameToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles FirstNameToolStripMenuItem.Click
        Try
            ' col is -1 when the last right-click missed every column, so the menu does nothing
            ' then.
            If col = -1 Then Exit Sub
            If DataGridView1.Columns(col).HeaderText = "%GROUP%" Then
                ' The column stops being a group column, so the group count drops by one before
                ' the header is replaced.
                ImportGroupNum -= 1
            End If
            DataGridView1.Columns(col).HeaderText = "%FIRSTNAME%"
            ' Any index held earlier in ColumnFirstName is overwritten, but a column previously
            ' marked with another token keeps that shared index.
            ColumnFirstName = col
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Use the context menu to re name the column headers.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MiddleNameToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles MiddleNameToolStripMenuItem.Click
        Try
            If col = -1 Then Exit Sub
            If DataGridView1.Columns(col).HeaderText = "%GROUP%" Then
                ImportGroupNum -= 1
            End If
            DataGridView1.Columns(col).HeaderText = "%MIDDLENAME%"
            ColumnMiddleName = col
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Use the context menu to re name the column headers.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LastNameToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles LastNameToolStripMenuItem.Click
        Try
            If col = -1 Then Exit Sub
            If DataGridView1.Columns(col).HeaderText = "%GROUP%" Then
                ImportGroupNum -= 1
            End If
            DataGridView1.Columns(col).HeaderText = "%LASTNAME%"
            ColumnLastName = col

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Use the context menu to re name the column headers.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UserIDToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles UserIDToolStripMenuItem.Click
        Try
            If col = -1 Then Exit Sub
            If DataGridView1.Columns(col).HeaderText = "%GROUP%" Then
                ImportGroupNum -= 1
            End If
            DataGridView1.Columns(col).HeaderText = "%USERID%"
            ColumnUserIDName = col
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Use the context menu to re name the column headers.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CNToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CNToolStripMenuItem.Click
        Try
            If col = -1 Then Exit Sub
            If DataGridView1.Columns(col).HeaderText = "%GROUP%" Then
                ImportGroupNum -= 1
            End If
            DataGridView1.Columns(col).HeaderText = "%CN%"
            ColumnUserCNName = col
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Use the context menu to re name the column headers.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PasswordToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PasswordToolStripMenuItem.Click
        ' Unlike the other menu handlers, there is no Try here, so an exception from the column
        ' lookup is not swallowed.
        If col = -1 Then Exit Sub
        If DataGridView1.Columns(col).HeaderText = "%GROUP%" Then
            ImportGroupNum -= 1
        End If
        DataGridView1.Columns(col).HeaderText = "%PASSWORD%"
        ColumnPwdName = col
    End Sub

    ''' <summary>
    ''' Use the context menu to re name the column headers.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GroupToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles GroupToolStripMenuItem.Click
        Try
            If col = -1 Then Exit Sub
            If DataGridView1.Columns(col).HeaderText = "%GROUP%" Then
                ImportGroupNum -= 1
            End If
            ' Picking Group on a column that already holds %GROUP% decrements and then increments,
            ' so ImportGroupNum stays the same.
            DataGridView1.Columns(col).HeaderText = "%GROUP%"
            ' The count rises by one on each Group pick. Before that it is lowered when the column
            ' was already a group column, so picking Group again leaves the count as it was.
            ImportGroupNum += 1
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Use the context menu to re name the column headers.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub IMPORTxToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles IMPORTxToolStripMenuItem.Click
        Try
            If Not col = -1 Then
                If DataGridView1.Columns(col).HeaderText = "%GROUP%" Then
                    ImportGroupNum -= 1
                End If
                ' Uses the column index in the placeholder, the same numbering that
                ' btnBrowse_Click and btnClear_Click produce.
                DataGridView1.Columns(col).HeaderText = "%IMPORT" + col.ToString + "%"
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Determine what column was right clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataGridView1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim row As Integer = 0
                Dim col As Integer = 0

                ' Converts the screen mouse position into grid client coordinates:
                ' PointToScreen(Location) adds Location to the grid's screen origin, and adding
                ' Left and Top cancels that offset. Example: origin 200, Left 10, mouse 250 gives
                ' 250 - 210 + 10 = 40.
                Dim relativeMousePosition As Point = DataGridView1.PointToScreen(DataGridView1.Location)
                Dim posX As Integer = MousePosition.X - relativeMousePosition.X + DataGridView1.Left
                Dim posY As Integer = MousePosition.Y - relativeMousePosition.Y + DataGridView1.Top
                Dim hti As DataGridView.HitTestInfo = DataGridView1.HitTest(posX, posY)
                ' Me. is needed because the local col declared above shadows the field; HitTest
                ' returns -1 when the point is not over a column.
                Me.col = hti.ColumnIndex
            End If
        Catch
            'Allow to ignore errors
        End Try
    End Sub

    ''' <summary>
    ''' Reset the datagridview
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnReset_Click(sender As System.Object, e As System.EventArgs) Handles btnReset.Click
        ' Only rows and the file name are cleared; the columns and their headers stay as set, so a
        ' new file is read against them.
        frmCreateUser.btnImport.Enabled = False
        DataGridView1.Rows.Clear()
        strImportfile.Clear()
    End Sub

    Private Sub StopErrors_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles StopErrors.CheckedChanged
        If StopErrors.Checked = True Then
            ' Stored as the strings "Yes" and "No", which frmImport_Load compares against "Yes".
            XML.Write_XML_Value(strXMLFile, "Settings/Preferences", "StopOnError", "Yes")
        Else
            XML.Write_XML_Value(strXMLFile, "Settings/Preferences", "StopOnError", "No")
        End If
    End Sub

    Private Sub StopWarning_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles StopWarning.CheckedChanged
        If StopWarning.Checked = True Then
            XML.Write_XML_Value(strXMLFile, "Settings/Preferences", "StopOnWarning", "Yes")
            'also check stoperrors
            XML.Write_XML_Value(strXMLFile, "Settings/Preferences", "StopOnError", "Yes")
            ' Stopping on warnings implies stopping on errors, so StopErrors is checked and
            ' locked; checking it raises StopErrors_CheckedChanged, which writes "Yes" again.
            StopErrors.Checked = True
            StopErrors.Enabled = False
        Else
            XML.Write_XML_Value(strXMLFile, "Settings/Preferences", "StopOnWarning", "No")
            ' Unchecking only unlocks StopErrors; it stays checked until the user clears it.
            StopErrors.Enabled = True
        End If
    End Sub

    Private Sub SkipPrompt_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles SkipPrompt.CheckedChanged
        If SkipPrompt.Checked = True Then
            XML.Write_XML_Value(strXMLFile, "Settings/Preferences", "SkipPrompt", "Yes")
        Else
            XML.Write_XML_Value(strXMLFile, "Settings/Preferences", "SkipPrompt", "No")
        End If
    End Sub

    Public Sub dataGridView1_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles DataGridView1.CurrentCellDirtyStateChanged
        If Me.DataGridView1.IsCurrentCellDirty Then
            ' Commits a checkbox edit as soon as the cell turns dirty, so the value is updated at
            ' once rather than when the cell loses focus.
            Me.DataGridView1.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
End Class
