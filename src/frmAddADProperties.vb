Imports System.Data.OleDb
Imports DevComponents.DotNetBar
Imports UAM.CustomCls

''' <summary>
''' Adds an AD attribute default for frmW2KPropertyGrid: it goes into PGADProperties in the
''' category its type gives (as the grid's Form_Load sorts W2K rows), into the W2K table as a
''' TYPE, Attribute, Value row, and the grid is refreshed.
''' </summary>
Public Class frmAddADProperties

    ''' <summary>
    ''' The attribute list holds the optional attributes of the User class in the schema; a name
    ''' can also be typed.
    ''' </summary>
    Private Sub frmAddADProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cboType.SelectedIndex = 0
        Try
            Dim oGivenClass As ActiveDs.IADsClass = CType(GetObject("LDAP://Schema/User"), ActiveDs.IADsClass)
            For Each aProp As Object In oGivenClass.OptionalProperties
                cboAttribute.Items.Add(aProp)
            Next
        Catch ex As Exception
            If Logging = Logging_Mode.debugging Then MessageBoxEx.Show(ex.Message, "Error reading User attributes")
        End Try
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim strAttribute As String = cboAttribute.Text.Trim
        Dim strType As String = cboType.Text
        If strAttribute.Length = 0 Then Exit Sub
        Dim Prop As CustomProperty
        Select Case strType
            Case "String"
                Prop = New CustomProperty(strAttribute, txtValue.Text, GetType(String), False, True, strType, ADString)
            Case "Boolean"
                Prop = New CustomProperty(strAttribute, txtValue.Text.ToUpper = "TRUE", GetType(Boolean), False, True, strType, ADBoolean)
            Case Else
                Prop = New CustomProperty(strAttribute, txtValue.Text, GetType(String), False, True, strType, ADOther)
        End Select
        PGADProperties.Add(Prop)
        Try
            Using conn As New OleDbConnection(strProvider & DBPATH & "UAM.mdb;Persist Security Info=False")
                ' W2K's columns are TYPE, Attribute and Value, in that order.
                Dim com_ As New OleDbCommand("INSERT INTO W2K Values (?, ?, ?);", conn)
                com_.Parameters.AddWithValue("?", Prop.TAG & "")
                com_.Parameters.AddWithValue("?", Prop.Name)
                com_.Parameters.AddWithValue("?", Prop.Value & "")
                conn.Open()
                com_.ExecuteNonQuery()
            End Using
            frmW2K.AdvPropertyGrid1.RefreshProperties()
            frmMain.Instance.lbStatus.Text = "Changes Saved..."
        Catch ex As Exception
            MessageBoxEx.Show(ex.Message & " - " & ex.Source, "Updating Active Directory Properties")
        End Try
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
