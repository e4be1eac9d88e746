''' <summary>
''' The wish registry: items entered in frmRegistry, the pages clsRegistry writes, publishing to
''' the web stand-in that test.sh starts and fetching the list back.
''' </summary>
Public Class RegistryTests
    Inherits TestData

    Private Shared ReadOnly mstrStub As String = Environment.GetEnvironmentVariable("VALDEFEN_STUB_DATA") & "/registry/"
    ''' <summary>
    ''' A fresh user name per test keeps its page and XML file apart from other tests' files in the
    ''' shared registry folder.
    ''' </summary>
    Private ReadOnly mstrUser As String = "u" & Guid.NewGuid.ToString("N")

    ''' <summary>
    ''' Runs before each test, pointing publishing at this test's user and at the server address, or
    ''' the port 8765 address when VALDEFEN_STUB_URI is unset.
    ''' </summary>
    Public Sub New()
        Dim cfg As New clsXMLCfgFile(clsShared.ConfigXmlFile)
        cfg.SaveSingleItem("SyncUser", mstrUser)
        cfg.SaveSingleItem("UriPrefix", If(Environment.GetEnvironmentVariable("VALDEFEN_STUB_URI"), "http://127.0.0.1:8765/sam/"))
    End Sub

    ''' <summary>
    ''' Enters three items under two headings, then removes one, through the form's controls.
    ''' </summary>
    Private Function EnterWishList() As frmRegistry
        StartMain("Home").WishRegistryToolStripMenuItem.PerformClick()
        Dim frm As frmRegistry = OpenForm(Of frmRegistry)()
        ' Each entry is heading|description|store|link|quantity. After saving, Toys holds Kite and
        ' Ball, and removing index 1 drops Ball, which no page may then show.
        For Each strItem As String In {"Toys|Kite|IKEA|http://example.com/kite|2", "Toys|Ball|Walmart||1", "Household|Lamp|Walmart||1"}
            Dim strVals() As String = Split(strItem, "|")
            frm.cboHeading.SelectedItem = strVals(0)
            frm.txtDescription.Text = strVals(1)
            frm.cboStore.SelectedItem = strVals(2)
            frm.txtLink.Text = strVals(3)
            frm.txtQuantity.Text = strVals(4)
            frm.cmdSave.PerformClick()
        Next
        frm.cboHeading.SelectedItem = "Toys"
        frm.lstItems.SelectedIndex = 1
        frm.cmdRemove.PerformClick()
        Return frm
    End Function

    Private Shared Sub AssertItemsInHeadingOrder(ByVal strPage As String)
        ' The range from 0 up to the Toys heading's position requires Household to be present and
        ' placed before Toys, though Toys was entered first.
        Assert.InRange(strPage.IndexOf("<h2>Household</h2>"), 0, strPage.IndexOf("<h2>Toys</h2>"))
        Assert.Contains("<img src=""ikea.gif"" alt=""IKEA""", strPage)
        ' Line endings are folded to LF so the check holds whichever one the page uses; the link
        ' text starts on its own line.
        Assert.Contains("<a href=""http://example.com/kite"">" & vbLf & "Kite</a></td><td align=""center"">2</td>", strPage.Replace(vbCrLf, vbLf))
        Assert.DoesNotContain("Ball", strPage)
    End Sub

    <Fact>
    Public Sub PreviewWritesTheItemsUnderTheirHeadings()
        Call New clsRegistry().SaveAttributes("Household", "ID,Store,Description,Link,Quantity", Vals("1|IKEA|||1"))
        Dim frm As frmRegistry = EnterWishList()
        frm.txtHeading.Text = "Sam's list"
        frm.cmdPreview.PerformClick()

        Dim strPage As String = IO.File.ReadAllText(clsShared.DataDirectory & "\" & mstrUser & ".html")
        ' The apostrophe in the heading is HTML-encoded in the page.
        Assert.Contains("<h1 style=""text-align:center;"">Sam&#39;s list</h1>", strPage)
        AssertItemsInHeadingOrder(strPage)
        Assert.True(IO.File.Exists(clsShared.DataDirectory & "\ikea.gif"))
    End Sub

    <Fact>
    Public Sub PublishUploadsOnlyWhatChangedAndRetrieveFetchesTheListBack()
        Dim frm As frmRegistry = EnterWishList()
        ' The program's own ikea.gif, found next to Valdefen.exe, serves as the picture to upload.
        IO.File.Copy(frm.GetType.Assembly.Location.Replace("Valdefen.exe", "graphics/ikea.gif"), clsShared.DataDirectory & "/pic.gif")
        frm.txtPicFile.Text = clsShared.DataDirectory & "\pic.gif"
        frm.txtAccess.Text = "open"
        frm.cmdPublish.PerformClick()

        Dim strPage As String = IO.File.ReadAllText(mstrStub & mstrUser & ".php")
        AssertItemsInHeadingOrder(strPage)
        ' Lamp, the only Household item, is keyed by heading and ID as 'Household,1'.
        Assert.Contains("IsChecked('Household,1')", strPage)
        ' The page holds the access word as encrypted with "Wish", not the plain "open".
        Assert.Contains("Encrypt(""" & clsShared.Encrypt("open", "Wish") & """", strPage)
        Assert.True(IO.File.Exists(mstrStub & "pic.gif"))
        Dim strXml As String = IO.File.ReadAllText(mstrStub & mstrUser & ".xml")
        Assert.Contains("Description=""Lamp""", strXml)

        ' With both uploads deleted and nothing changed locally, a second Publish must send
        ' neither file again.
        IO.File.Delete(mstrStub & mstrUser & ".php")
        IO.File.Delete(mstrStub & "pic.gif")
        frm.cmdPublish.PerformClick()
        Assert.False(IO.File.Exists(mstrStub & mstrUser & ".php"))
        Assert.False(IO.File.Exists(mstrStub & "pic.gif"))

        ' With the local XML deleted, RetrievePage must write it back with exactly the text that
        ' was uploaded.
        IO.File.Delete(clsShared.DataDirectory & "\" & mstrUser & ".xml")
        Assert.True(New clsRegistry().RetrievePage())
        Assert.Equal(strXml, IO.File.ReadAllText(clsShared.DataDirectory & "\" & mstrUser & ".xml"))
    End Sub

End Class
