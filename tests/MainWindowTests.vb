''' <summary>
''' The jobs the main window starts, worked through its menus and the editors' own controls.
''' </summary>
Public Class MainWindowTests
    Inherits TestData

    ' Feb 29 would make the contacts editor show its leap-day message.
    Private ReadOnly mdtBirthday As Date = If(Today.Month = 2 AndAlso Today.Day = 29, Today.AddDays(1), Today)

    ''' <summary>
    ''' Opens the events editor through the main window's Events button and saves a weekly "Team
    ''' meeting". The week combo's index is taken straight from Today.DayOfWeek (Sunday 0 through
    ''' Saturday 6), which puts the event on today's weekday, as callers check with Listed(Today).
    ''' The editor is left open for the caller.
    ''' </summary>
    Private Sub AddWeeklyEvent(ByVal frmMain As frmEvents)
        frmMain.cmdEdit.PerformClick()
        Dim frm As frmEditEvents = OpenForm(Of frmEditEvents)()
        frm.cmdAddNew.PerformClick()
        frm.txtEvent.Text = "Team meeting"
        frm.cboEvType.Text = "week"
        frm.cboWeek.SelectedIndex = Today.DayOfWeek
        frm.cmdSave.PerformClick()
    End Sub

    ''' <summary>
    ''' Saves the contact "Ann Lee" with birthday mdtBirthday through the Contacts menu. The month
    ''' combo takes the month number, 1 to 12, unchanged as its index, and the day combo takes the
    ''' day as text. Unlike AddWeeklyEvent it closes the editor, so a caller that needs it must open
    ''' it again.
    ''' </summary>
    Private Sub AddBirthday(ByVal frmMain As frmEvents)
        frmMain.ContactsToolStripMenuItem.PerformClick()
        Dim frm As frmEditContacts = OpenForm(Of frmEditContacts)()
        frm.txtName.Text = "Ann Lee"
        frm.cboMth.SelectedIndex = mdtBirthday.Month
        frm.cboDate.Text = mdtBirthday.Day.ToString
        frm.cmdSave.PerformClick()
        frm.Close()
    End Sub

    <Fact>
    Public Sub EventsEditorAddsAWeeklyEventToTheWeekAndClosesFromTheMainButton()
        ' Two daily events saved first make the new weekly event the third entry, which the later
        ' Add step depends on.
        clsXMLDataBase.InsertNode("Recurring", "Description,Occurs", Vals("Book club|day"))
        clsXMLDataBase.InsertNode("Recurring", "Description,Occurs", Vals("Piano lesson|day"))
        Dim frmMain As frmEvents = StartMain("Home")
        AddWeeklyEvent(frmMain)

        Assert.Contains(">Team meeting<", Listed(Today))
        Assert.DoesNotContain("Team meeting", Listed(Today.AddDays(1)))
        ' Cancel puts back the saved event's unchecked notify box.
        Dim frm As frmEditEvents = OpenForm(Of frmEditEvents)()
        frm.cmdEdit.PerformClick()
        frm.chkStartTime.Checked = True
        frm.cmdCancel.PerformClick()
        Assert.False(frm.chkStartTime.Checked)
        ' Add from the last of three entries gives an empty form with nothing selected.
        frm.cmdAddNew.PerformClick()
        Assert.Equal(-1, frm.lstSel.SelectedIndex)
        Assert.Equal("", frm.txtEvent.Text)
        ' While the editor is open, the main button's caption starts with Close and the Events
        ' menu item is disabled; a second click on the button closes the editor and restores both.
        Assert.StartsWith("Close", frmMain.cmdEdit.Text)
        Assert.False(frmMain.EventsToolStripMenuItem.Enabled)
        frmMain.cmdEdit.PerformClick()
        Assert.Equal("&Events...", frmMain.cmdEdit.Text)
        Assert.True(frmMain.EventsToolStripMenuItem.Enabled)
    End Sub

    <Fact>
    Public Sub ContactsEditorAddsABirthdayThatShowsInTheWeekAndTheMonthView()
        Dim frmMain As frmEvents = StartMain("Home")
        AddBirthday(frmMain)
        ' The apostrophe is HTML-encoded as &#39; in the listed text, so the plain "Ann Lee's
        ' birthday" would not match.
        Assert.Contains(">Ann Lee&#39;s birthday<", Listed(mdtBirthday))

        frmMain.MonthToolStripMenuItem.PerformClick()
        Dim frm As frmQuikMonth = OpenForm(Of frmQuikMonth)()
        ' Month-view day controls are named month/day/year with no leading zeros, for example
        ' 3/1/2027, and a highlighted day has a DarkRed background.
        Assert.Equal(Color.DarkRed, frm.Controls(mdtBirthday.Month & "/" & mdtBirthday.Day & "/" & mdtBirthday.Year).BackColor)
        ' The event box is checked only when the birthday really is today, not when mdtBirthday
        ' was moved off Feb 29.
        If mdtBirthday = Today Then Assert.Contains("Ann Lee's birthday", frm.txtEvnt.Text)
        ' A second MouseEnter on the hovered day keeps its window, and a click lists its week.
        Dim dtNext As Date = Today.AddDays(1)
        Dim lbl As Control = frm.Controls(dtNext.Month & "/" & dtNext.Day & "/" & dtNext.Year)
        Dim intFlags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' OnMouseEnter and OnMouseClick are protected, so they are reached by reflection with the
        ' NonPublic and Instance flags; reading Handle between the two enters creates the handle
        ' if it does not exist yet, giving a value to compare.
        GetType(Control).GetMethod("OnMouseEnter", intFlags).Invoke(lbl, {EventArgs.Empty})
        Dim hWnd As IntPtr = lbl.Handle
        GetType(Control).GetMethod("OnMouseEnter", intFlags).Invoke(lbl, {EventArgs.Empty})
        Assert.Equal(hWnd, lbl.Handle)
        GetType(Control).GetMethod("OnMouseClick", intFlags).Invoke(lbl, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
        Assert.Equal("Week of " & Format(dtNext, "MMM d, yyyy"), frmMain.Text)
    End Sub

    <Fact>
    Public Sub ContactsEditorSavesAFirstContactWithNoBirthday()
        StartMain("Home").ContactsToolStripMenuItem.PerformClick()
        Dim frm As frmEditContacts = OpenForm(Of frmEditContacts)()
        frm.txtName.Text = "Carol Jones"
        frm.cmdSave.PerformClick()
        ' The list puts the surname first, so "Carol Jones" shows as "Jones Carol", while the name
        ' box keeps it as typed.
        Assert.Equal("Jones Carol", frm.lstSel.Text)
        Assert.Equal("Carol Jones", frm.txtName.Text)
    End Sub

    <Fact>
    Public Sub ContactsEditorListsALongNameAndKeepsAFeb29Birthday()
        clsXMLDataBase.InsertNode("Contact", "Name,Birthday", Vals("Maximilianus-Featherstonehaugh-Jones|Feb29"))
        StartMain("Home").ContactsToolStripMenuItem.PerformClick()
        Dim frm As frmEditContacts = OpenForm(Of frmEditContacts)()
        ' The 36-character name is cut to its first 30 characters,
        ' "Maximilianus-Featherstonehaugh", followed by "...".
        Assert.Equal("Maximilianus-Featherstonehaugh...", frm.lstSel.Text)
        Assert.Equal("29", frm.cboDate.Text)
        frm.cmdEdit.PerformClick()
        frm.txtAddress.Text = "1 Main St"
        frm.cmdSave.PerformClick()
        ' Saving after an edit writes "Feb29" back unchanged, even in a year with no Feb 29.
        Assert.Equal("Feb29", clsXMLDataBase.SelectQuery("Contact", "ID", "1", "Birthday")(0, 0))
    End Sub

    <Fact>
    Public Sub ContactsSearchBoxShowsTheContactItHighlights()
        AddBirthday(StartMain("Home"))
        ' Carl Adams goes straight into the XML, so the editor opened next must load it from the
        ' file.
        clsXMLDataBase.InsertNode("Contact", "Name,Birthday", Vals("Carl Adams|N/A"))
        clsShared.EventForm.ContactsToolStripMenuItem.PerformClick()
        Dim frm As frmEditContacts = OpenForm(Of frmEditContacts)()
        frm.cmdAddNew.PerformClick()
        frm.txtName.Text = "Bob Smith"
        frm.cmdSave.PerformClick()
        ' Add from the last of three contacts gives an empty form with nothing selected.
        frm.cmdAddNew.PerformClick()
        Assert.Equal(-1, frm.lstSel.SelectedIndex)
        Assert.Equal("", frm.txtName.Text)
        ' Lowercase "ann" still finds "Ann Lee" and loads it into the form fields.
        frm.txtSearch.Text = "ann"
        Assert.Equal("Ann Lee", frm.txtName.Text)
    End Sub

    <Fact>
    Public Sub EventsAndContactsSurviveARestart()
        AddWeeklyEvent(StartMain("Home"))
        AddBirthday(clsShared.EventForm)
        ' Closing the main form and calling Dispose before a second StartMain plays a restart, so
        ' both entries must come back from what the first run saved.
        clsShared.EventForm.Close()
        Dispose()

        StartMain("Home")
        Assert.Contains("Team meeting", Listed(Today))
        Assert.Contains("Ann Lee&#39;s birthday", Listed(mdtBirthday))
    End Sub

    <Fact>
    Public Sub NamesComboSwitchesTheDataSetAndKeepsTheDaysBackup()
        clsXMLDataBase.InsertNode("Recurring", "Description,Occurs", Vals("Home chore|day"))
        Dim frmMain As frmEvents = StartMain("Home", "Work")
        Assert.True(IO.File.Exists(clsShared.DataDirectory & "\Home " & Format(Today, "yyyy-MM-dd") & ".bak"))

        ' Picking Work repoints EventXmlFile to Work.xml and records SelectedName in the config,
        ' and Home's daily chore drops out of today's list.
        frmMain.cboNames.SelectedItem = "Work"
        Assert.Equal(clsShared.DataDirectory & "\Work.xml", clsShared.EventXmlFile)
        Assert.Equal("Work", New clsXMLCfgFile(clsShared.ConfigXmlFile).GetSingleItem("SelectedName"))
        Assert.DoesNotContain("Home chore", Listed(Today))

        Dim frm As New frmRestore
        frm.EventsName = "Home"
        frm.Show()
        ' The first backup listed for Home is today's, its entry ending in " - Home " and the
        ' date.
        Assert.EndsWith(" - Home " & Format(Today, "yyyy-MM-dd") & ".bak", frm.cboFiles.Items(0))

        Dim frmAsk As New frmName
        frmAsk.Show()
        frmAsk.txtName.Text = "Office"
        frmAsk.OK_Button.PerformClick()
        Assert.Equal("Office", frmAsk.EventsName)
    End Sub

    <Fact>
    Public Sub TipsShowTheirText()
        StartMain("Home").TipsToolStripMenuItem.PerformClick()
        Assert.Contains("Things You Should Know", OpenForm(Of frmTips)().RichTextBox1.Text)
    End Sub

    <Fact>
    Public Sub IceBlueOptionIsSavedAndColoursTheButtons()
        Dim frmMain As frmEvents = StartMain("Home")
        frmMain.IceBlueToolStripMenuItem.PerformClick()

        ' The option is stored as the text "True" or "False" and each click flips it; while it is
        ' on, the main button is AliceBlue.
        Assert.Equal("True", New clsXMLCfgFile(clsShared.ConfigXmlFile).GetSingleItem("IceBlue"))
        Assert.Equal(Color.AliceBlue, frmMain.cmdEdit.BackColor)
        frmMain.IceBlueToolStripMenuItem.PerformClick()
        Assert.Equal("False", New clsXMLCfgFile(clsShared.ConfigXmlFile).GetSingleItem("IceBlue"))
    End Sub

End Class
