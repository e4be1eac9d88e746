''' <summary>
''' The rules the week list, the month view and the data files rest on.
''' </summary>
Public Class RuleTests
    Inherits TestData

    ''' <summary>
    ''' Each row gives the Occurs text, the columns set, their pipe-separated values, a day in en-US
    ''' form and whether the event is listed on it. The rows show DayNum counting Sunday as 1: for
    ''' "1-4 week day of month", Date1 2 with DayNum 3 is the second Tuesday, 12 Jan 2027, and 5
    ''' with 6 the fifth Friday, 29 Jan; Month1 13 hits January while 3 does not. "a last week day"
    ''' takes the last such weekday on or before Date1: Sunday 25 Dec 2022 itself, and Monday 22 Feb
    ''' 2027 when Date1 29 passes February's end.
    ''' </summary>
    <Theory>
    <InlineData("once only", "Month1,Date1,Year1", "3|5|2027", "3/5/2027", True)>
    <InlineData("once only", "Month1,Date1,Year1", "3|5|2027", "3/5/2028", False)>
    <InlineData("year", "Month1,Date1", "2|29", "2/28/2027", True)>
    <InlineData("year", "Month1,Date1", "2|29", "2/28/2028", False)>
    <InlineData("year", "Month1,Date1", "2|29", "2/29/2028", True)>
    <InlineData("2,3,4,etc. months", "Month1,Date1,Year1,Period", "1|15|2027|3", "4/15/2027", True)>
    <InlineData("2,3,4,etc. months", "Month1,Date1,Year1,Period", "1|15|2027|3", "3/15/2027", False)>
    <InlineData("2,3,4,etc. months", "Month1,Date1,Year1,Period", "1|15|2027|3", "10/15/2026", False)>
    <InlineData("month", "Date1", "31", "4/30/2027", True)>
    <InlineData("month", "Date1", "31", "4/29/2027", False)>
    <InlineData("1-4 week day of month", "Month1,Date1,DayNum", "13|2|3", "1/12/2027", True)>
    <InlineData("1-4 week day of month", "Month1,Date1,DayNum", "13|2|3", "1/5/2027", False)>
    <InlineData("1-4 week day of month", "Month1,Date1,DayNum", "13|5|6", "1/29/2027", True)>
    <InlineData("1-4 week day of month", "Month1,Date1,DayNum", "13|5|6", "1/22/2027", False)>
    <InlineData("1-4 week day of month", "Month1,Date1,DayNum", "3|2|3", "1/12/2027", False)>
    <InlineData("a last week day", "Month1,Date1,DayNum", "12|25|1", "12/25/2022", True)>
    <InlineData("a last week day", "Month1,Date1,DayNum", "12|25|1", "12/18/2022", False)>
    <InlineData("a last week day", "Month1,Date1,DayNum", "2|29|2", "2/22/2027", True)>
    <InlineData("2,3,4,etc. weeks", "Month1,Date1,Year1,DayNum,Period", "1|4|2027|2|2", "1/18/2027", True)>
    <InlineData("2,3,4,etc. weeks", "Month1,Date1,Year1,DayNum,Period", "1|4|2027|2|2", "1/11/2027", False)>
    <InlineData("week", "DayNum", "4", "12/16/2026", True)>
    <InlineData("week", "DayNum", "4", "12/17/2026", False)>
    <InlineData("2,3,4,etc. days", "Month1,Date1,Year1,Period", "3|1|2027|3", "3/4/2027", True)>
    <InlineData("2,3,4,etc. days", "Month1,Date1,Year1,Period", "3|1|2027|3", "3/3/2027", False)>
    <InlineData("2,3,4,etc. days", "Month1,Date1,Year1,Period", "3|1|2027|3", "2/26/2027", False)>
    <InlineData("day for a period", "Month1,Date1,Year1,Period", "3|1|2027|3", "3/3/2027", True)>
    <InlineData("day for a period", "Month1,Date1,Year1,Period", "3|1|2027|3", "3/4/2027", False)>
    <InlineData("day", "Time", "", "5/5/2030", True)>
    Public Sub WeekListShowsEachEventTypeOnItsDays(ByVal strOccurs As String, ByVal strCols As String, ByVal strVals As String, ByVal strDay As String, ByVal blnShown As Boolean)
        clsXMLDataBase.InsertNode("Recurring", "Description,Occurs," & strCols, Vals("Reminder|" & strOccurs & "|" & strVals))
        ' In the rows, a yearly Feb 29 falls on Feb 28 in 2027 but not in 2028; "month" on the
        ' 31st falls on 30 April; every 3 months from 15 Jan 2027 gives 15 April but not 15 March,
        ' nor 15 October 2026 before the start; every 3 days from 1 March gives 4 March; "day for
        ' a period" of 3 covers 1 to 3 March only.
        Assert.Equal(blnShown, Listed(clsShared.ConvertEn_US_ToDate(strDay)).Contains(">Reminder<"))
    End Sub

    <Fact>
    Public Sub DayListHeadsTodayAndLinksEachEntryByItsNameAlone()
        ' A time adds ", notify me at" and the time to the entry text. Each link's about: target
        ' carries the name alone, percent-escaped (space %20, apostrophe %27), while the shown
        ' text is HTML-encoded, so markup in a description shows as text.
        clsXMLDataBase.InsertNode("Recurring", "Description,Occurs,Time", Vals("Call Bob's mum|day|9:05 PM"))
        clsXMLDataBase.InsertNode("Contact", "Name,Birthday", Vals("Ann Lee|" & Format(Today, "MMMd")))
        clsXMLDataBase.InsertNode("Recurring", "Description,Occurs", Vals("<i>Pay</i> & file|day"))
        Dim strHtml As String = Listed(Today)

        ' Today's heading wraps the date, which has two spaces after the weekday, in "TODAY
        ' (...)"; other days show the bare date.
        Assert.StartsWith("<b>TODAY (" & Format(Today, "ddd  MMM d, yyyy") & ")</b><ol>", strHtml)
        Assert.Contains("<a href='about:Ann%20Lee'>Ann Lee&#39;s birthday</a>", strHtml)
        Assert.Contains("<a href='about:Call%20Bob%27s%20mum'>Call Bob&#39;s mum, notify me at 9:05 PM</a>", strHtml)
        Assert.Contains("'>&lt;i&gt;Pay&lt;/i&gt; &amp; file</a>", strHtml)
        Assert.StartsWith("<b>" & Format(Today.AddDays(1), "ddd  MMM d, yyyy") & "</b>", Listed(Today.AddDays(1)))
    End Sub

    <Fact>
    Public Sub MonthViewHighlightsOnceOnlyPeriodLastWeekDayAndBirthdays()
        ' Next month keeps every tested day after today. Expected highlights: 3 for the once-only
        ' event, 10 and 11 for the two-day period from the 10th (not 12 or 13), 20 for the last
        ' weekday whose DayNum is the 20th's own weekday plus 1, and 25 for the birthday at the
        ' 1st plus 24 days.
        Dim dtMonth As Date = New Date(Today.Year, Today.Month, 1).AddMonths(1)
        Dim strMY As String = dtMonth.Month & "|{0}|" & dtMonth.Year
        clsXMLDataBase.InsertNode("Recurring", "Description,Occurs,Month1,Date1,Year1", Vals("Once|once only|" & String.Format(strMY, 3)))
        clsXMLDataBase.InsertNode("Recurring", "Description,Occurs,Month1,Date1,Year1,Period", Vals("Trip|day for a period|" & String.Format(strMY, 10) & "|2"))
        clsXMLDataBase.InsertNode("Recurring", "Description,Occurs,Month1,Date1,DayNum", Vals("Last|a last week day|" & dtMonth.Month & "|20|" & dtMonth.AddDays(19).DayOfWeek + 1))
        clsXMLDataBase.InsertNode("Contact", "Name,Birthday", Vals("Ann|" & Format(dtMonth.AddDays(24), "MMMd")))
        Dim frm As New frmQuikMonth
        frm.Show()

        For Each intDay As Integer In New Integer() {3, 10, 11, 20, 25}
            Assert.Equal(Color.DarkRed, frm.Controls(dtMonth.Month & "/" & intDay & "/" & dtMonth.Year).BackColor)
        Next
        For Each intDay As Integer In New Integer() {4, 12, 13}
            Assert.NotEqual(Color.DarkRed, frm.Controls(dtMonth.Month & "/" & intDay & "/" & dtMonth.Year).BackColor)
        Next
    End Sub

    <Fact>
    Public Sub InsertNodeNumbersEachTableAndStampsModified()
        ' IDs count per table: A gets 1, B keeps the given 7, C then gets 8, one above the
        ' highest, D gets 9, and contact E starts again at 1.
        clsXMLDataBase.InsertNode("Recurring", "Description", "A")
        clsXMLDataBase.InsertNode("Recurring", "ID,Description", Vals("7|B"))
        clsXMLDataBase.InsertNode("Recurring", "Description", "C")
        clsXMLDataBase.InsertNodeAtEnd("Recurring", "Description", "D")
        clsXMLDataBase.InsertNode("Contact", "Name", "E")

        Dim strRows(,) As String = clsXMLDataBase.SelectAllQuery("Recurring", "ID,Description,Modified")
        Assert.Equal({"1", "7", "8", "9"}, Enumerable.Range(0, 4).Select(Function(i) strRows(i, 0)))
        ' C carries a Modified stamp of two-digit month, day, hours, minutes and seconds with a
        ' four-digit year, while D from InsertNodeAtEnd has none.
        Assert.Matches("^\d\d/\d\d/\d{4} \d\d:\d\d:\d\d$", strRows(2, 2))
        Assert.Null(strRows(3, 2))
        Assert.Equal("1", clsXMLDataBase.SelectQuery("Contact", "Name", "E", "ID")(0, 0))
    End Sub

    <Fact>
    Public Sub UpdateNodeStampsUnlessGivenAndRemoveNodeDeletesOnlyThatRecord()
        clsXMLDataBase.InsertNode("Recurring", "Description,Modified", Vals("A|01/02/2020 10:00:00"))
        clsXMLDataBase.InsertNode("Recurring", "Description,Modified", Vals("B|01/02/2020 10:00:00"))
        clsXMLDataBase.UpdateNode("Recurring", "1", "Description", "A2")
        clsXMLDataBase.UpdateNode("Recurring", "2", "Modified", "03/04/2021 11:00:00")

        ' Changing only Description restamps Modified with today's date, whereas passing Modified
        ' itself stores the value given.
        Assert.Equal(Format(Now, "MM/dd/yyyy"), clsXMLDataBase.SelectQuery("Recurring", "ID", "1", "Description,Modified")(0, 1).Substring(0, 10))
        Assert.Equal("A2", clsXMLDataBase.SelectQuery("Recurring", "ID", "1", "Description")(0, 0))
        Assert.Equal("03/04/2021 11:00:00", clsXMLDataBase.SelectQuery("Recurring", "ID", "2", "Modified")(0, 0))
        clsXMLDataBase.RemoveNode("Recurring", "1", False)
        Assert.Null(clsXMLDataBase.SelectQuery("Recurring", "ID", "1", "ID"))
        Assert.NotNull(clsXMLDataBase.SelectQuery("Recurring", "ID", "2", "ID"))
    End Sub

    <Fact>
    Public Sub ConvertEn_US_ToDateReadsBothFormsAndGivesNothingForNoDate()
        ' The comma and slash forms both give 5 March 2027; an impossible day such as 29 Feb 2027,
        ' or text like "Mar 5", gives Nothing, which as a Date is its default, 1 Jan 0001 at
        ' midnight.
        Assert.Equal(New Date(2027, 3, 5), clsShared.ConvertEn_US_ToDate("3,5,2027"))
        Assert.Equal(New Date(2027, 3, 5), clsShared.ConvertEn_US_ToDate("03/05/2027"))
        Assert.Equal(Nothing, clsShared.ConvertEn_US_ToDate("2/29/2027"))
        Assert.Equal(Nothing, clsShared.ConvertEn_US_ToDate("Mar 5"))
    End Sub

    <Fact>
    Public Sub ConfigItemsKeepOrderSkipDuplicatesAndRemoveOne()
        Dim cfg As New clsXMLCfgFile(clsShared.ConfigXmlFile)
        ' SaveItems appends a value only when it is not already present, so the second "Home" is
        ' skipped and the order stays Home, Work.
        cfg.SaveItems("Name", "Home")
        cfg.SaveItems("Name", "Work")
        cfg.SaveItems("Name", "Home")
        Assert.Equal({"Home", "Work"}, cfg.GetItems("Name"))
        cfg.RemoveItem("Name", "Home")
        Assert.Equal({"Work"}, cfg.GetItems("Name"))
        ' A list never saved gives Nothing from GetItems, whereas a missing single item gives an
        ' empty string from GetSingleItem; SaveSingleItem replaces the earlier value.
        Assert.Null(New clsXMLCfgFile(clsShared.ConfigXmlFile).GetItems("Nothing"))

        cfg.SaveSingleItem("SelectedName", "Home")
        cfg.SaveSingleItem("SelectedName", "Work")
        Assert.Equal("Work", cfg.GetSingleItem("SelectedName"))
        Assert.Equal(String.Empty, cfg.GetSingleItem("Missing"))
    End Sub

End Class
