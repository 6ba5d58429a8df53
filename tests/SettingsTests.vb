Imports UAM
Imports Xunit

''' <summary>
''' Settings.xml through the module XML, and the Server table through Loadsitedb.
''' </summary>
Public Class SettingsTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance of the class for each test and disposes it afterwards, so
    ''' CloseAll runs once after every test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    <Fact>
    Public Sub XmlSettings_ReadDefaultWriteAndDeleteTree()
        Prepare()
        ' The file path is read after Prepare, so whatever Prepare sets up is in place before any
        ' read or write below.
        Dim File As String = Global_Variables.strXMLFile

        ' A key missing from an existing section, and a section path missing at two levels, both
        ' give back the supplied default rather than failing.
        Assert.Equal("none", Read_XML_Value(File, "Settings/Preferences", "NoSuchKey", "none"))
        Assert.Equal("none", Read_XML_Value(File, "Settings/NoSuchSection/Deeper", "Key", "none"))
        ' Writing to sections the file lacks, including the two-level Settings/New/Nested, must
        ' create them; the reads after this pass Nothing as the default, so a missing value fails
        ' the assertion instead of matching.
        Write_XML_Value(File, "Settings/ImportHeaders", "Column1", "%FIRSTNAME%")
        Write_XML_Value(File, "Settings/New/Nested", "Key", "Value")
        Assert.Equal("%FIRSTNAME%", Read_XML_Value(File, "Settings/ImportHeaders", "Column1", Nothing))
        Assert.Equal("Value", Read_XML_Value(File, "Settings/New/Nested", "Key", Nothing))

        ' Removing the ImportHeaders branch must drop its keys, so the read falls back to "gone",
        ' while the unrelated New/Nested branch stays readable.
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
        ' The expected version is the name in the settings file's first ExVersions entry, not a
        ' literal, so the test follows whatever that entry holds.
        Assert.Equal(Read_XML_Value(Global_Variables.strXMLFile, "Settings/PowerShell/ExVersions/version1", "Name"), Site.ExchangeVersion)

        ' A key with no Server row must leave the grid's Tag and the object already filled
        ' unchanged, checked through the Site reference taken earlier.
        Loadsite("NOSUCHSITE")
        Assert.Equal("5D1E7A40S", Global_Variables.frmSiteProperty.AdvPropertyGrid1.Tag)
        Assert.Equal("EX01", Site.ExchangeServer)
    End Sub

    ''' <summary>
    ''' The program's StripMarkup on a thread of its own, so that a scan that never ends fails the
    ''' test instead of hanging the run.
    ''' </summary>
    Private Shared Function Strip(ByVal Markup As String) As String
        ' The lambda captures Result and Failure and writes them on the worker thread; they are
        ' read only after Join returns True, once the worker has finished.
        Dim Result As String = Nothing
        Dim Failure As Exception = Nothing
        Dim Worker As New Threading.Thread(Sub()
                                               Try
                                                   Result = XMLStripper.StripMarkup(Markup)
                                               Catch ex As Exception
                                                   Failure = ex
                                               End Try
                                           End Sub) With {.IsBackground = True}
        Worker.Start()
        ' Join(5000) waits at most five seconds and returns False while the scan is still running.
        If Not Worker.Join(5000) Then
            Worker.Abort()
            Throw New TimeoutException("StripMarkup did not finish: " & Markup)
        End If
        ' An exception from StripMarkup is thrown again on the test thread, so xUnit reports it as
        ' this test's failure.
        If Failure IsNot Nothing Then Throw Failure
        Return Result
    End Function

    <Fact>
    Public Sub StripMarkup_KeepsLineBreaksAndEntities_AndEndsOnAnUnclosedQuote()
        ' The p tags vanish, and the linebreak element becomes a space followed by CRLF.
        Assert.Equal("Hello " & vbCrLf & "world", Strip("<p>Hello<linebreak/>world</p>"))
        ' Decimal 128512 and hex 1F600 name the same code point above U+FFFF, so each form must
        ' come out as the two-char surrogate pair that ConvertFromUtf32 gives.
        Assert.Equal("Smile " & Char.ConvertFromUtf32(&H1F600) & Char.ConvertFromUtf32(&H1F600), Strip("<p>Smile &#128512;&#x1F600;</p>"))
        ' Spaces inside a numeric reference are tolerated: "&# 66 ;" yields character 66, the B
        ' between A and C.
        Assert.Equal("ABC", Strip("<p>A&# 66 ;C</p>"))
        ' The attribute's opening quote is never closed; the scan must still end and keep the
        ' text, and running through Strip turns a hang into a TimeoutException.
        Assert.Equal("Hello", Strip("<p class=""x>Hello</p>"))
    End Sub

End Class
