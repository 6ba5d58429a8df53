Imports System.Windows.Forms
Imports UAM
Imports Xunit

Public Class MainWindowTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    <Fact>
    Public Sub Start_DocksEveryPaneAndStaysUnregistered()
        Dim Main As frmMain = StartMain()

        Assert.Same(Main, frmMain.Instance)
        Assert.Equal("User Account Manager - Unregistered Version.", Main.Text)
        Assert.False(Global_Variables.Licensed)
        Dim Titles As New List(Of String)
        For Each HDBar As DevComponents.DotNetBar.Bar In Main.DotNetBarManager1.Bars
            For Each Item As DevComponents.DotNetBar.DockContainerItem In HDBar.Items
                Titles.Add(Item.Text)
                Assert.NotNull(Item.Control)
            Next
        Next
        For Each Pane As String In {"Active Directory", "Templates", "Account Types", "Sites", "Template Properties", "Site Properties", "AD Properties", "Create User", "Log", "Import"}
            Assert.Contains(Pane, Titles)
        Next
        Assert.Same(Global_Variables.frmImportUsers, Global_Variables.frmCSVImport)
        Assert.Same(Global_Variables.frmSitePropertyGrid, Global_Variables.frmSiteProperty)
        Assert.True(Global_Variables.DBPATH.EndsWith(IO.Path.DirectorySeparatorChar))
    End Sub

End Class
