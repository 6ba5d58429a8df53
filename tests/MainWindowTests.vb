Imports System.Windows.Forms
Imports UAM
Imports Xunit

''' <summary>
''' Checks the main window as StartMain leaves it: every docked pane is present, each pane's visible
''' controls can be scrolled into view, and its placeholder images are opaque.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    ''' <summary>
    ''' CloseAll runs after every test in this class, including one that fails.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    <Fact>
    Public Sub Start_DocksEveryPaneAndStaysUnregistered()
        ' StartMain returns the main window, which must also be the one that frmMain.Instance
        ' gives.
        Dim Main As frmMain = StartMain()

        Assert.Same(Main, frmMain.Instance)
        Assert.Equal("User Account Manager - Unregistered Version.", Main.Text)
        Assert.False(Global_Variables.Licensed)
        Dim Titles As New List(Of String)
        ' Each dock bar holds DockContainerItems. Every item must host a control, and its text is
        ' gathered to check the list of panes.
        For Each HDBar As DevComponents.DotNetBar.Bar In Main.DotNetBarManager1.Bars
            For Each Item As DevComponents.DotNetBar.DockContainerItem In HDBar.Items
                Titles.Add(Item.Text)
                Assert.NotNull(Item.Control)
            Next
        Next
        ' Contains is used rather than Equal, so extra panes, or another order, still pass.
        For Each Pane As String In {"Active Directory", "Templates", "Account Types", "Sites", "Template Properties", "Site Properties", "AD Properties", "Create User", "Log", "Import"}
            Assert.Contains(Pane, Titles)
        Next
        ' Both pairs of global names must refer to the same form instance.
        Assert.Same(Global_Variables.frmImportUsers, Global_Variables.frmCSVImport)
        Assert.Same(Global_Variables.frmSitePropertyGrid, Global_Variables.frmSiteProperty)
        ' DBPATH has file names appended to it directly, as in "UAM.mdb" below, so it must end
        ' with a separator.
        Assert.True(Global_Variables.DBPATH.EndsWith(IO.Path.DirectorySeparatorChar))
    End Sub

    <Fact>
    Public Sub EveryDockedPanesControls_CanBeScrolledIntoView()
        Dim Main As frmMain = StartMain()
        For Each HDBar As DevComponents.DotNetBar.Bar In Main.DotNetBarManager1.Bars
            For Each Item As DevComponents.DotNetBar.DockContainerItem In HDBar.Items
                ' Selecting each item shows its pane, so its controls are laid out before their
                ' positions are read.
                HDBar.SelectedDockContainerItem = Item
                Application.DoEvents()
                ' CType throws if a docked control is not a ScrollableControl.
                Dim Pane As ScrollableControl = CType(Item.Control, ScrollableControl)
                ' Walks all nested controls depth first, using a stack rather than recursion.
                Dim Pending As New Stack(Of Control)(Pane.Controls.Cast(Of Control))
                While Pending.Count > 0
                    Dim Child As Control = Pending.Pop()
                    ' A hidden control and everything inside it are skipped, since a user cannot
                    ' reach them anyway.
                    If Not Child.Visible Then Continue While
                    For Each Inner As Control In Child.Controls
                        Pending.Push(Inner)
                    Next
                    ' Scrolls the pane so that the control's corner comes to its top left, as far as it goes.
                    Dim Corner As Drawing.Point = Pane.PointToClient(Child.PointToScreen(Drawing.Point.Empty))
                    ' AutoScrollPosition reads back as negative offsets, so subtracting it gives
                    ' the control's position in the whole content. Setting that position scrolls
                    ' as far as the range allows. For example, a corner at (10, 300) with the
                    ' position reading (0, -100) asks for (10, 400).
                    Pane.AutoScrollPosition = New Drawing.Point(Corner.X - Pane.AutoScrollPosition.X, Corner.Y - Pane.AutoScrollPosition.Y)
                    ' The control's client area, in the pane's coordinates after scrolling, must
                    ' overlap the pane's visible area.
                    Dim At As Drawing.Rectangle = Pane.RectangleToClient(Child.RectangleToScreen(Child.ClientRectangle))
                    Assert.True(Pane.ClientRectangle.IntersectsWith(At), Item.Text & ": " & Child.Name & " can't be reached")
                End While
            Next
        Next
    End Sub

    <Fact>
    Public Sub PlaceholderFaces_AreOpaqueSquares()
        StartMain()
        ' The Templates pane's Add, Delete and View, and the Log pane's Clear, Delete Log File and View Log.
        Dim Faces As List(Of Drawing.Image) = Global_Variables.frmTemplates.ToolStripContainer1.ContentPanel.Controls.OfType(Of DevComponents.DotNetBar.Bar)().Single().
            Items.OfType(Of DevComponents.DotNetBar.ButtonItem)().Select(Function(i) i.Image).ToList()
        ' The bar must hold exactly three button items before the Log pane's and image lists'
        ' faces are added.
        Assert.Equal(3, Faces.Count)
        Faces.AddRange({Global_Variables.frmLog.btnClearlog.Image, Global_Variables.frmLog.btnDeleteLogFile.Image, Global_Variables.frmLog.btnViewlog.Image})
        Faces.AddRange(Global_Variables.frmLog.ImageList1.Images.Cast(Of Drawing.Image))
        Faces.AddRange(Global_Variables.frmTreeView.ImageList1.Images.Cast(Of Drawing.Image))
        ' For Each with Drawing.Bitmap casts each Image, so an image that is not a bitmap throws
        ' here.
        For Each Face As Drawing.Bitmap In Faces
            ' Alpha 255 is required at the top-left pixel and at the centre pixel.
            Assert.Equal(255, Face.GetPixel(0, 0).A)
            Assert.Equal(255, Face.GetPixel(Face.Width \ 2, Face.Height \ 2).A)
        Next
    End Sub

End Class

''' <summary>
''' The Register box and the Log pane of the main window.
''' </summary>
Public Class RegisterAndLogTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    <Fact>
    Public Sub Register_AnyKeyIsRefusedAndStoredAsUnregistered()
        Dim Main As frmMain = StartMain()
        Dim Register As New frmLicenseKey
        Register.Show()
        Register.UsersName.Text = "Example Company"
        Register.KEY.Text = "ABCD-EFGH-1234"
        Register.Number_of_Copies.Text = "5"
        ' OK is pressed with a key, a name and a copy count filled in. The test expects any key to
        ' be refused.
        Register.OK_Button.PerformClick()

        Assert.False(Global_Variables.Licensed)
        Assert.Equal("INVALID KEY", Register.LICENSEDATE.Text)
        Assert.Equal("User Account Manager - Unregistered Version.", Main.Text)
        ' The license field is read straight from the program's database file under DBPATH, with
        ' strProvider as the connection string's start.
        Using Connection As New System.Data.OleDb.OleDbConnection(Global_Variables.strProvider & Global_Variables.DBPATH & "UAM.mdb")
            Connection.Open()
            Dim Reader = New System.Data.OleDb.OleDbCommand("SELECT License FROM System", Connection).ExecuteReader()
            ' The System table must have a row, and its License column must read "Unregistered
            ' Version".
            Assert.True(Reader.Read())
            Assert.Equal("Unregistered Version", Reader.GetString(0))
            Reader.Close()
        End Using
    End Sub

    <Fact>
    Public Sub LogPane_AddsColouredEntries_ClearEmptiesIt()
        StartMain()
        Dim Log As frmLogs = Global_Variables.frmLog
        ' The count is taken first, so entries written during start-up do not matter.
        Dim Before As Integer = Log.LogView.Items.Count
        ' LOG_TAB returns True and adds one item. The item's text ends with ": " plus the message,
        ' and its image key is named after the colour.
        Assert.True(LOG_TAB(Global_Variables.YELLOW, "A warning"))
        Assert.Equal(Before + 1, Log.LogView.Items.Count)
        Dim Entry = Log.LogView.Items(Log.LogView.Items.Count - 1)
        Assert.EndsWith(": A warning", Entry.Text)
        Assert.Equal("YELLOW", Entry.ImageKey)

        ClickItem(Log.btnClearlog)
        Assert.Equal(0, Log.LogView.Items.Count)
    End Sub

    <Fact>
    Public Sub DeleteLogFile_RemovesTheLogAfterYesAndKeepsItAfterNo()
        StartMain()
        Dim Log As frmLogs = Global_Variables.frmLog
        ' WriteLog must create the file at LOG_Path plus LOG_FILE, which the delete button then
        ' acts on.
        Assert.True(WriteLog("An entry"))
        Dim LogFile As String = Global_Variables.LOG_Path & Global_Variables.LOG_FILE
        Assert.True(IO.File.Exists(LogFile))

        ' Answering No keeps the file; answering Yes removes it.
        WithDialog("Delete Log File", Sub(Box) Box.DialogResult = Windows.Forms.DialogResult.No, Sub() ClickItem(Log.btnDeleteLogFile))
        Assert.True(IO.File.Exists(LogFile))
        WithDialog("Delete Log File", Sub(Box) Box.DialogResult = Windows.Forms.DialogResult.Yes, Sub() ClickItem(Log.btnDeleteLogFile))
        Assert.False(IO.File.Exists(LogFile))
    End Sub

End Class
