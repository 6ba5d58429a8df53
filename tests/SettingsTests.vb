Imports UAM
Imports Xunit

''' <summary>
''' Settings.xml through the module XML, and the Server table through Loadsitedb.
''' </summary>
Public Class SettingsTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    <Fact>
    Public Sub XmlSettings_ReadDefaultWriteAndDeleteTree()
        Prepare()
        Dim File As String = Global_Variables.strXMLFile

        Assert.Equal("none", Read_XML_Value(File, "Settings/Preferences", "NoSuchKey", "none"))
        Assert.Equal("none", Read_XML_Value(File, "Settings/NoSuchSection/Deeper", "Key", "none"))
        Write_XML_Value(File, "Settings/ImportHeaders", "Column1", "%FIRSTNAME%")
        Write_XML_Value(File, "Settings/New/Nested", "Key", "Value")
        Assert.Equal("%FIRSTNAME%", Read_XML_Value(File, "Settings/ImportHeaders", "Column1", Nothing))
        Assert.Equal("Value", Read_XML_Value(File, "Settings/New/Nested", "Key", Nothing))

        Delete_Tree(File, "Settings/ImportHeaders")
        Assert.Equal("gone", Read_XML_Value(File, "Settings/ImportHeaders", "Column1", "gone"))
        Assert.Equal("Value", Read_XML_Value(File, "Settings/New/Nested", "Key", Nothing))
    End Sub

    <Fact>
    Public Sub Loadsite_FillsTheSiteGridFromTheServerRow_AndAnUnknownSiteLeavesIt()
        StartMain()
        Loadsite("5D1E7A40S")
        Dim Site As clsServers = Global_Variables.frmSiteProperty.PGProperties
        Assert.Equal("5D1E7A40S", Global_Variables.frmSiteProperty.AdvPropertyGrid1.Tag)
        Assert.Equal("EX01", Site.ExchangeServer)
        Assert.Equal("First Organization", Site.ExchangeOrg)
        Assert.Equal("Mailbox Database", Site.ExchangeStore)
        Assert.Equal(Read_XML_Value(Global_Variables.strXMLFile, "Settings/PowerShell/ExVersions/version1", "Name"), Site.ExchangeVersion)

        Loadsite("NOSUCHSITE")
        Assert.Equal("5D1E7A40S", Global_Variables.frmSiteProperty.AdvPropertyGrid1.Tag)
        Assert.Equal("EX01", Site.ExchangeServer)
    End Sub

End Class
