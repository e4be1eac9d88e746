Imports System.Xml

''' <summary>
''' Synchronization against the web stand-in that test.sh starts; each test has its own account and
''' each data folder plays one computer.
''' </summary>
Public Class SyncTests
    Inherits TestData

    Private Shared ReadOnly mstrUri As String = If(Environment.GetEnvironmentVariable("VALDEFEN_STUB_URI"), "http://127.0.0.1:8765/sam/")
    Private Shared ReadOnly mstrStub As String = Environment.GetEnvironmentVariable("VALDEFEN_STUB_DATA")
    ''' <summary>
    ''' A new account per test means its XML file on the server starts absent, so every record found
    ''' there came from this test.
    ''' </summary>
    Private ReadOnly mstrUser As String = "u" & Guid.NewGuid.ToString("N")
    Private ReadOnly mstrA As String = clsShared.DataDirectory
    Private ReadOnly mstrB As String = clsShared.DataDirectory & "B"

    Public Sub New()
        ' Records matches the whole posted "name:password" against each line of accounts.txt, so
        ' this line is what lets the account sign in.
        IO.File.AppendAllText(mstrStub & "/accounts.txt", mstrUser & ":pw" & vbLf)
        clsShared.EventForm = New frmEvents
    End Sub

    ''' <summary>
    ''' Switches to a computer's data folder, signed in to the test's account, as the program starts.
    ''' </summary>
    Private Function Computer(ByVal strDir As String) As clsSynchronize
        ' The account, password and server address go into the chosen folder's config before the
        ' clsSynchronize is made.
        UseFolder(strDir)
        Dim cfg As New clsXMLCfgFile(clsShared.ConfigXmlFile)
        cfg.SaveSingleItem("SyncUser", mstrUser)
        cfg.SaveSingleItem("SyncPass", "pw")
        cfg.SaveSingleItem("UriPrefix", mstrUri)
        Return New clsSynchronize(True)
    End Function

    Private Function OnServer(ByVal strTbl As String, ByVal strID As String, ByVal strField As String) As String
        Dim doc As New XmlDocument
        doc.Load(mstrStub & "/" & mstrUser & ".xml")
        ' The server keeps records under a records root with lowercase table names; the
        ' null-conditional gives Nothing when no record has that ID.
        Return CType(doc.SelectSingleNode("/records/" & strTbl & "[@ID='" & strID & "']"), XmlElement)?.GetAttribute(strField)
    End Function

    <Fact>
    Public Sub FirstSyncUploadsEventsAndContactsAndSavesLastSync()
        Dim sync As clsSynchronize = Computer(mstrA)
        clsXMLDataBase.InsertNode("Recurring", "Description,Occurs,DayNum", Vals("Team meeting|week|4"))
        clsXMLDataBase.InsertNode("Contact", "Name,Birthday", Vals("Ann Lee|Dec16"))
        sync.Connect()

        Assert.Equal("Team meeting", OnServer("recurring", "1", "Description"))
        Assert.Equal("Dec16", OnServer("contact", "1", "Birthday"))
        Assert.Equal("01/01/2008 12:00:00", New clsXMLCfgFile(clsShared.ConfigXmlFile).GetSingleItem("LastSync"))
    End Sub

    <Fact>
    Public Sub InsertUpdateAndDeleteOnOneComputerComeDownOnTheOther()
        Computer(mstrA)
        clsXMLDataBase.InsertNode("Recurring", "Description,Occurs,Modified", Vals("Walk dog|day|01/02/2026 10:00:00"))
        clsXMLDataBase.InsertNode("Recurring", "Description,Occurs,DayNum,Modified", Vals("Gym café|week|2|01/02/2026 10:00:00"))
        clsXMLDataBase.InsertNode("Contact", "Name,Address,Modified", Vals("Bob|1 Main St|01/02/2026 10:00:00"))
        Computer(mstrA).Connect()

        Dim syncB As clsSynchronize = Computer(mstrB)
        syncB.Connect()
        ' B, on its first sync, receives A's records with their IDs and the accented "café"
        ' intact.
        Assert.Equal("Gym café", clsXMLDataBase.SelectQuery("Recurring", "ID", "2", "Description")(0, 0))
        clsXMLDataBase.InsertNode("Recurring", "Description,Occurs", Vals("Read|day"))
        clsXMLDataBase.UpdateNode("Recurring", "1", "Occurs,DayNum", Vals("week|3"))
        clsXMLDataBase.RemoveNode("Recurring", "2", False)
        clsXMLDataBase.RemoveNode("Contact", "1", False)
        ' Removing on B changes the server copy to "***deleted***" at once, before B connects
        ' again.
        Assert.Equal("***deleted***", OnServer("recurring", "2", "Occurs"))
        Assert.Equal("***deleted***", OnServer("contact", "1", "Address"))
        syncB.Connect()

        Computer(mstrA).Connect()
        ' After A connects, B's update, both deletions and B's new record, given ID 3, have all
        ' reached A.
        Assert.Equal({"1", "Walk dog", "week", "3"}, clsXMLDataBase.SelectQuery("Recurring", "ID", "1", "ID,Description,Occurs,DayNum").Cast(Of String))
        Assert.Null(clsXMLDataBase.SelectQuery("Recurring", "ID", "2", "ID"))
        Assert.Null(clsXMLDataBase.SelectQuery("Contact", "ID", "1", "ID"))
        Assert.Equal("Read", clsXMLDataBase.SelectQuery("Recurring", "ID", "3", "Description")(0, 0))
    End Sub

    <Fact>
    Public Sub RecordFoundAndRecordNotFoundRetryAsUpdateAndInsert()
        Computer(mstrA)
        clsXMLDataBase.InsertNode("Recurring", "Description,Occurs", Vals("Old|day"))
        Computer(mstrA).Connect()

        ' A computer that never synchronized has the same ID: the insert is refused, then updated.
        Dim syncB As clsSynchronize = Computer(mstrB)
        clsXMLDataBase.InsertNode("Recurring", "Description,Occurs", Vals("New|day"))
        ' InsertUpdate gets every column of every Recurring row and returns True once the server
        ' has accepted the rows; the Description check shows the retry took effect.
        Assert.True(syncB.InsertUpdate(clsXMLDataBase.SelectAllQuery("Recurring", "ID,Description,Occurs,Month1,Date1,Year1,DayNum,Period,Time,Modified"), "Recurring"))
        Assert.Equal("New", OnServer("recurring", "1", "Description"))

        ' Gone from the web since: the update is refused, then inserted.
        Call New Net.WebClient().UploadValues(mstrUri & "vlukeDelete.php", New Specialized.NameValueCollection From {{"uname", mstrUser}, {"upass", "pw"}, {"Tbl", "recurring"}})
        clsXMLDataBase.UpdateNode("Recurring", "1", "Description", "Newer")
        Assert.True(syncB.InsertUpdate(clsXMLDataBase.SelectAllQuery("Recurring", "ID,Description,Occurs,Month1,Date1,Year1,DayNum,Period,Time,Modified"), "Recurring"))
        Assert.Equal("Newer", OnServer("recurring", "1", "Description"))
    End Sub

    <Fact>
    Public Sub VersionNoticeShowsInTodaysListOnly()
        IO.File.WriteAllText(mstrStub & "/version.txt", "99.0.0.0")
        Try
            Computer(mstrA).Connect()
        Finally
            IO.File.Delete(mstrStub & "/version.txt")
        End Try

        Assert.Contains(">Version 99.0.0.0 is available<", Listed(Today))
        Assert.DoesNotContain("99.0.0.0", Listed(Today.AddDays(1)))
    End Sub

End Class
