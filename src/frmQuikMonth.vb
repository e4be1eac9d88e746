''' <summary>
''' Draws the current month and the next as a grid of day labels, marks each day that has an event,
''' and shows the events of the day under the mouse pointer. GetEvents runs first at load and caches
''' event rows in the class arrays. CheckDates then reads those arrays, plus a live birthday query,
''' to colour each day label as it is created. GetDescription builds the text for a day from fresh
''' database queries, and it runs for today at load and for a day on each mouse enter. Clicking a
''' day, or closing the form, passes a day offset from today to clsShared.EventForm.DoList.
''' </summary>
Public Class frmQuikMonth

    ''' <summary>
    ''' Each array holds the SelectQuery rows for one Occurs category, with columns in the order
    ''' listed in GetEvents. An array is Nothing when its category has no rows, and then that
    ''' category is skipped. GetEvents fills them once at load, so they keep the load-time events
    ''' for the life of the form.
    ''' </summary>
    Private myOnce(,), myPeriod(,), myYear(,), myMonths(,), myMonth(,), myDayMonth(,), myLastBefore(,) As String

    ''' <summary>
    ''' Takes a date as the "M/D/YYYY" text that Load puts in label names and returns True at the
    ''' first category that matches. It tests only once, period, yearly, every-N-months, monthly,
    ''' Nth-weekday and last-weekday rows from the cache, plus birthdays.
    ''' </summary>
    Private Function CheckDates(ByVal strDate As String) As Boolean

        Dim i As Integer
        Dim eventDay, onceEvent, monthEvent As Date
        Dim aCount As Integer
        Dim bCount As Integer
        Dim eventL As Date

        'once
        If myOnce IsNot Nothing Then
            For i = 0 To UBound(myOnce)
                ' Once-only rows are compared as text, so the stored parts must be written as the
                ' label names are, with no leading zeros: a stored "03" never equals the "3" in a
                ' label name.
                If strDate = myOnce(i, 0) & "/" & myOnce(i, 1) & "/" & myOnce(i, 2) Then
                    Return True
                End If
            Next
        End If

        eventDay = clsShared.ConvertEn_US_ToDate(strDate)

        'for a period
        If myPeriod IsNot Nothing Then
            For i = 0 To UBound(myPeriod)
                ' Start date of the period, built from the row's Month1, Date1 and Year1.
                onceEvent = clsShared.ConvertEn_US_ToDate(myPeriod(i, 0) & "," & myPeriod(i, 1) & "," & myPeriod(i, 2))
                Select Case eventDay.CompareTo(onceEvent)
                    Case Is >= 0
                        ' Period counts days from the start date itself: a start of Jan 5 with
                        ' Period 3 covers Jan 5, 6 and 7, while Jan 8 has a difference of 3 and
                        ' fails.
                        If eventDay.Subtract(onceEvent.Date).Days < CInt(myPeriod(i, 3)) Then
                            Return True
                        End If
                End Select
            Next
        End If

        'year
        If myYear IsNot Nothing Then
            For i = 0 To UBound(myYear)
                If CInt(myYear(i, 0)) = eventDay.Month And CInt(myYear(i, 1)) = eventDay.Day Then
                    Return True
                ElseIf eventDay.Day = Date.DaysInMonth(eventDay.Year, eventDay.Month) Then
                    If CInt(myYear(i, 0)) = eventDay.Month And CInt(myYear(i, 1)) > eventDay.Day Then
                        Return True
                    End If
                End If
            Next
        End If

        'months
        If myMonths IsNot Nothing Then
            For i = 0 To UBound(myMonths)
                ' Every-N-months rows match only on their exact day of the month; this category
                ' has no last-day fallback.
                If CInt(myMonths(i, 1)) = eventDay.Day Then
                    monthEvent = clsShared.ConvertEn_US_ToDate(myMonths(i, 0) & "," & myMonths(i, 1) & "," & myMonths(i, 2))
                    ' Rows whose built date equals the default Date value are skipped.
                    If monthEvent <> Nothing Then
                        Select Case monthEvent.CompareTo(eventDay)
                            Case Is <= 0
                                ' Counts whole months from the start. For a start of Jan 15 2024
                                ' with Period 3, Apr 15 2024 gives 4-1=3 and 3 Mod 3=0, so it
                                ' matches. May 15 gives 4 Mod 3=1, so it does not. Jan 15 2025
                                ' gives 12+1-1=12 and matches.
                                If ((eventDay.Year - monthEvent.Year) * 12 + eventDay.Month - monthEvent.Month) Mod CInt(myMonths(i, 3)) = 0 Then
                                    Return True
                                End If
                        End Select
                    End If
                End If
            Next
        End If

        'month
        If myMonth IsNot Nothing Then
            For i = 0 To UBound(myMonth)
                If CInt(myMonth(i, 0)) = eventDay.Day Then
                    Return True
                ElseIf eventDay.Day = Date.DaysInMonth(eventDay.Year, eventDay.Month) Then
                    If CInt(myMonth(i, 0)) > Date.DaysInMonth(eventDay.Year, eventDay.Month) Then
                        Return True
                    End If
                End If
            Next
        End If

        'N-day of month
        If myDayMonth IsNot Nothing Then
            For i = 0 To UBound(myDayMonth)
                ' DayNum runs from 1 for Sunday to 7 for Saturday, because DayOfWeek counts Sunday
                ' as 0.
                If CInt(myDayMonth(i, 2)) = eventDay.DayOfWeek + 1 Then
                    aCount = CInt(myDayMonth(i, 1))
                    bCount = 0
                    ' An ordinal above 4 means the last such weekday. The fourth-week window is
                    ' shifted by DaysInMonth Mod 7, so it always covers the month's last seven
                    ' days. For a 31-day month b=3 gives days 25 to 31, a 30-day month gives 24 to
                    ' 30, and a 28-day February gives 22 to 28.
                    If aCount > 4 Then
                        aCount = 4
                        bCount = Date.DaysInMonth(eventDay.Year, eventDay.Month) Mod 7
                    End If
                    ' Ordinal n covers days 7n-6 to 7n: for example, the second weekday of the
                    ' month falls on day 8 to 14.
                    If eventDay.Day > ((aCount - 1) * 7) + bCount AndAlso eventDay.Day <= (aCount * 7) + bCount Then
                        ' A Month1 above 12 makes the row apply in every month.
                        If CInt(myDayMonth(i, 0)) = eventDay.Month OrElse CInt(myDayMonth(i, 0)) > 12 Then
                            Return True
                        End If
                    End If
                End If
            Next
        End If

        'last before 
        If myLastBefore IsNot Nothing Then
            For i = 0 To UBound(myLastBefore)
                ' Each February row with a day of 29 or more is rewritten, to 28 or 29 for the
                ' shown year, so that the date built below exists. The write goes into the
                ' cached array, so the changed day stays for every later call on this form.
                If Val(myLastBefore(i, 1)) >= 29 AndAlso Val(myLastBefore(i, 0)) = 2 Then
                    'look here
                    myLastBefore(i, 1) = Date.DaysInMonth(eventDay.Year, 2).ToString
                End If
                'If last target day is different in different year it will be in the list once or twice in a four-year period
                eventL = clsShared.ConvertEn_US_ToDate(myLastBefore(i, 0) & "," & myLastBefore(i, 1) & "," & eventDay.Year.ToString)
                ' A hit is the given weekday on the target date or up to 6 days before it, as the
                ' events editor has it. For example, a Friday target with DayNum 6 (Friday) gives
                ' that Friday.
                For j As Integer = 0 To -6 Step -1
                    ' The seven days tried here all have different weekdays, so at most one of
                    ' them passes the weekday test. That gives the same result as the early exit
                    ' in GetDescription.
                    If eventL.AddDays(j).DayOfWeek + 1 = CInt(myLastBefore(i, 2)) AndAlso eventDay.CompareTo(eventL.AddDays(j)) = 0 Then
                        Return True
                    End If
                Next
            Next
        End If

        ' The birthday key is the abbreviated month name followed by the unpadded day, in the
        ' current culture's format. Any returned rows count as a hit.
        If clsXMLDataBase.SelectQuery("Contact", "Birthday", Format(eventDay, "MMMd"), "Name") IsNot Nothing Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Builds a comma-separated list of every event on searchDay, adding ", notify me at" and the
    ''' Time when Time is not empty. Each category is queried fresh, so edits made after load show
    ''' here but not in the day colours. Items appear in the order the categories are queried.
    ''' Weekly, every-N-weeks, every-N-days and daily rows are listed here but are not tested by
    ''' CheckDates, so their days stay uncoloured.
    ''' </summary>
    Private Function GetDescription(ByVal searchDay As Date) As String

        Dim results(,) As String
        Dim strAns As String = String.Empty
        Dim strDays As String
        Dim i As Integer
        Dim periodEvent As Date
        Dim aCount As Integer
        Dim bCount As Integer
        Dim eventL As Date


        'Please don't touch this!
        Try

            ' strDays lists the columns to return; results(i, k) follows this order.
            strDays = "Name"
            results = clsXMLDataBase.SelectQuery("Contact", "Birthday", Format(searchDay, "MMMd"), strDays)
            If results IsNot Nothing Then
                For i = 0 To UBound(results)
                    ' Every item gets a leading ", ", and the first one is cut off before
                    ' returning.
                    strAns &= ", " & results(i, 0) & "'s birthday"
                Next
            End If

            strDays = "Description,Month1,Date1,Year1,Time"
            results = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "once only", strDays)
            If results IsNot Nothing Then
                For i = 0 To UBound(results)
                    ' Once-only rows are compared as dates here, not as text as in CheckDates, so
                    ' padding in stored parts does not matter.
                    If searchDay = clsShared.ConvertEn_US_ToDate(results(i, 1) & "," & results(i, 2) & "," & results(i, 3)) Then
                        If Len(results(i, 4)) > 0 Then
                            strAns &= ", " & results(i, 0) & ", notify me at " & results(i, 4)
                        Else
                            strAns &= ", " & results(i, 0)
                        End If
                    End If
                Next
            End If

            strDays = "Description,Month1,Date1,Time"
            results = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "year", strDays)
            If results IsNot Nothing Then
                For i = 0 To UBound(results)
                    ' Uses the same yearly rules as CheckDates. The two Ifs never both add a row,
                    ' since one needs the same day and the other a larger day.
                    If CInt(results(i, 1)) = searchDay.Month And CInt(results(i, 2)) = searchDay.Day Then
                        If Len(results(i, 3)) > 0 Then
                            strAns &= ", " & results(i, 0) & ", notify me at " & results(i, 3)
                        Else
                            strAns &= ", " & results(i, 0)
                        End If
                    End If
                    If searchDay.Day = Date.DaysInMonth(searchDay.Year, searchDay.Month) Then
                        If CInt(results(i, 1)) = searchDay.Month And CInt(results(i, 2)) > searchDay.Day Then
                            If Len(results(i, 3)) > 0 Then
                                strAns &= ", " & results(i, 0) & ", notify me at " & results(i, 3)
                            Else
                                strAns &= ", " & results(i, 0)
                            End If
                        End If
                    End If
                Next
            End If

            strDays = "Description,Month1,Date1,Year1,Period,Time"
            results = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "2,3,4,etc. months", strDays)
            If results IsNot Nothing Then
                For i = 0 To UBound(results)
                    ' Uses the same every-N-months rule as CheckDates.
                    If CInt(results(i, 2)) = searchDay.Day Then
                        periodEvent = clsShared.ConvertEn_US_ToDate(results(i, 1) & "," & results(i, 2) & "," & results(i, 3))
                        If periodEvent <> Nothing Then
                            Select Case periodEvent.CompareTo(searchDay)
                                Case Is <= 0
                                    ' A Period of 0 makes the Integer Mod throw
                                    ' DivideByZeroException. The Catch below handles it, and the
                                    ' text gathered so far is kept.
                                    If ((searchDay.Year - periodEvent.Year) * 12 + searchDay.Month - periodEvent.Month) Mod CInt(results(i, 4)) = 0 Then
                                        If Len(results(i, 5)) > 0 Then
                                            strAns &= ", " & results(i, 0) & ", notify me at " & results(i, 5)
                                        Else
                                            strAns &= ", " & results(i, 0)
                                        End If
                                    End If
                            End Select

                        End If
                    End If
                Next
            End If
            strDays = "Description,Date1,Time"
            results = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "month", strDays)
            If results IsNot Nothing Then
                For i = 0 To UBound(results)
                    ' Uses the same monthly rule and last-day fallback as CheckDates.
                    If CInt(results(i, 1)) = searchDay.Day Then
                        If Len(results(i, 2)) > 0 Then
                            strAns &= ", " & results(i, 0) & ", notify me at " & results(i, 2)
                        Else
                            strAns &= ", " & results(i, 0)
                        End If
                    End If
                    If searchDay.Day = Date.DaysInMonth(searchDay.Year, searchDay.Month) Then
                        If CInt(results(i, 1)) > Date.DaysInMonth(searchDay.Year, searchDay.Month) Then
                            If Len(results(i, 2)) > 0 Then
                                strAns &= ", " & results(i, 0) & ", notify me at " & results(i, 2)
                            Else
                                strAns &= ", " & results(i, 0)
                            End If
                        End If
                    End If
                Next
            End If

            strDays = "Description,Month1,Date1,DayNum,Time"
            results = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "1-4 week day of month", strDays)
            If results IsNot Nothing Then
                For i = 0 To UBound(results)
                    ' Uses the same Nth-weekday and last-week window as CheckDates.
                    If CInt(results(i, 3)) = searchDay.DayOfWeek + 1 Then
                        aCount = CInt(results(i, 2))
                        bCount = 0
                        If aCount > 4 Then
                            aCount = 4
                            bCount = Date.DaysInMonth(searchDay.Year, searchDay.Month) Mod 7
                        End If
                        If searchDay.Day > ((aCount - 1) * 7) + bCount AndAlso searchDay.Day <= (aCount * 7) + bCount Then
                            If CInt(results(i, 1)) = searchDay.Month OrElse CInt(results(i, 1)) > 12 Then
                                If Len(results(i, 4)) > 0 Then
                                    strAns &= ", " & results(i, 0) & ", notify me at " & results(i, 4)
                                Else
                                    strAns &= ", " & results(i, 0)
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            strDays = "Description,Month1,Date1,DayNum,Time"
            results = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "a last week day", strDays)
            If results IsNot Nothing Then
                For i = 0 To UBound(results)
                    If Val(results(i, 2)) >= 29 AndAlso Val(results(i, 1)) = 2 Then
                        'look here
                        results(i, 2) = Date.DaysInMonth(searchDay.Year, 2).ToString
                    End If
                    'If last target day is different in different year it will be in the list once or twice in a four-year period
                    eventL = clsShared.ConvertEn_US_ToDate(results(i, 1) & "," & results(i, 2) & "," & searchDay.Year.ToString)
                    ' Only the nearest day, on or before the target, with the wanted weekday is
                    ' tested, then the loop exits, as in CheckDates.
                    For j As Integer = 0 To -6 Step -1
                        ' The first day going back from the target that has the wanted weekday is
                        ' the only candidate.
                        If eventL.AddDays(j).DayOfWeek + 1 = CInt(results(i, 3)) Then
                            If searchDay.CompareTo(eventL.AddDays(j)) = 0 Then
                                If Len(results(i, 4)) > 0 Then
                                    strAns &= ", " & results(i, 0) & ", notify me at " & results(i, 4)
                                Else
                                    strAns &= ", " & results(i, 0)
                                End If
                            End If
                            Exit For
                        End If
                    Next
                Next
            End If

            strDays = "Description,Month1,Date1,Year1,DayNum,Period,Time"
            results = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "2,3,4,etc. weeks", strDays)
            If results IsNot Nothing Then
                For i = 0 To UBound(results)
                    ' Because the day difference must be a multiple of 7, a row only ever matches
                    ' when DayNum is the weekday of its start date.
                    If CInt(results(i, 4)) = searchDay.DayOfWeek + 1 Then
                        periodEvent = clsShared.ConvertEn_US_ToDate(results(i, 1) & "," & results(i, 2) & "," & results(i, 3))
                        If periodEvent <> Nothing Then
                            Select Case periodEvent.CompareTo(searchDay)
                                Case Is <= 0
                                    ' For a start of Jan 1 2024 with Period 2, Jan 15 gives 14 Mod
                                    ' 14 = 0 and is listed, while Jan 8 gives 7 and is not. .Date
                                    ' drops any time of day so that whole days are counted.
                                    If searchDay.Subtract(periodEvent.Date).Days _
                                       Mod (CInt(results(i, 5)) * 7) = 0 Then
                                        If Len(results(i, 6)) > 0 Then
                                            strAns &= ", " & results(i, 0) & ", notify me at " & results(i, 6)
                                        Else
                                            strAns &= ", " & results(i, 0)
                                        End If
                                    End If
                            End Select
                        End If

                    End If
                Next
            End If

            strDays = "Description,DayNum,Time"
            results = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "week", strDays)
            If results IsNot Nothing Then
                For i = 0 To UBound(results)
                    ' Weekly rows match on their weekday alone.
                    If CInt(results(i, 1)) = searchDay.DayOfWeek + 1 Then
                        If Len(results(i, 2)) > 0 Then
                            strAns &= ", " & results(i, 0) & ", notify me at " & results(i, 2)
                        Else
                            strAns &= ", " & results(i, 0)
                        End If
                    End If
                Next
            End If

            strDays = "Description,Month1,Date1,Year1,Period,Time"
            results = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "2,3,4,etc. days", strDays)
            If results IsNot Nothing Then
                For i = 0 To UBound(results)
                    periodEvent = clsShared.ConvertEn_US_ToDate(results(i, 1) & "," & results(i, 2) & "," & results(i, 3))
                    If periodEvent <> Nothing Then
                        Select Case periodEvent.CompareTo(searchDay)
                            Case Is <= 0
                                ' Every-N-days rows match on days a multiple of Period from the
                                ' start: a start of Jan 1 with Period 3 gives Jan 1, 4, 7 and so
                                ' on.
                                If searchDay.Subtract(periodEvent.Date).Days _
                                   Mod CInt(results(i, 4)) = 0 Then
                                    If Len(results(i, 5)) > 0 Then
                                        strAns &= ", " & results(i, 0) & ", notify me at " & results(i, 5)
                                    Else
                                        strAns &= ", " & results(i, 0)
                                    End If
                                End If
                        End Select

                    End If

                Next
            End If
            strDays = "Description,Month1,Date1,Year1,Period,Time"
            results = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "day for a period", strDays)
            If results IsNot Nothing Then
                For i = 0 To UBound(results)
                    periodEvent = clsShared.ConvertEn_US_ToDate(results(i, 1) & "," & results(i, 2) & "," & results(i, 3))
                    If periodEvent <> Nothing Then
                        Select Case periodEvent.CompareTo(searchDay)
                            Case Is <= 0
                                ' Uses the same period rule as CheckDates: Period counts days from
                                ' the start day itself.
                                If searchDay.Subtract(periodEvent.Date).Days _
                                   < CInt(results(i, 4)) Then
                                    If Len(results(i, 5)) > 0 Then
                                        strAns &= ", " & results(i, 0) & ", notify me at " & results(i, 5)
                                    Else
                                        strAns &= ", " & results(i, 0)
                                    End If
                                End If
                        End Select

                    End If

                Next
            End If

            strDays = "Description,Time"
            results = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "day", strDays)
            If results IsNot Nothing Then
                ' Daily rows are added on every date, with no test.
                For i = 0 To UBound(results)
                    If Len(results(i, 1)) > 0 Then
                        strAns &= ", " & results(i, 0) & ", notify me at " & results(i, 1)
                    Else
                        strAns &= ", " & results(i, 0)
                    End If
                Next
            End If

        Catch ex As Exception
            ' Any exception in the queries or conversions is shown in a message box and logged,
            ' and the text built before it is still returned.
            MsgBox("GetDates: " & ex.Message)
            clsShared.Log("GetDates: " & ex.Message, True)

        End Try
        ' Removes the leading ", ". When nothing matched, the empty string is returned.
        If Len(strAns) > 2 Then
            Return strAns.Substring(2)
        Else
            Return strAns
        End If

    End Function

    ''' <summary>
    ''' Must run before CheckDates is called. Each field list fixes the column indexes CheckDates
    ''' reads; for example, the Period of myPeriod is column 3. Only Load calls it, so the cache is
    ''' never refreshed while the form is open.
    ''' </summary>
    Private Sub GetEvents()
        Dim strFields As String

        strFields = "Month1,Date1,Year1"
        myOnce = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "once only", strFields)

        strFields = "Month1,Date1,Year1,Period"
        myPeriod = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "day for a period", strFields)

        strFields = "Month1,Date1"
        myYear = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "year", strFields)

        strFields = "Month1,Date1,Year1,Period"
        myMonths = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "2,3,4,etc. months", strFields)

        strFields = "Date1"
        myMonth = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "month", strFields)

        strFields = "Month1,Date1,DayNum"
        myDayMonth = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "1-4 week day of month", strFields)

        strFields = "Month1,Date1,DayNum"
        myLastBefore = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "a last week day", strFields)

    End Sub

    Private Sub frmQuikMonth_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Passes 0, which by the offset meaning used in lbl_MouseClick stands for today.
        clsShared.EventForm.DoList(0)
    End Sub

    ''' <summary>
    ''' Lays out 84 labels, six rows of seven per month. Labels that hold a day are coloured from
    ''' CheckDates and given mouse handlers, and today's description is shown.
    ''' </summary>
    Private Sub frmQuikMonth_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim startDate As Date
        Dim startWeek As Integer
        Dim skipDays As Integer
        ' x and y are the pixel position of the next label, starting at (10, 58).
        Dim x As Integer = 10
        Dim y As Integer = 58

        lblMonth1.Text = Format(Today, "MMMM, yyyy")
        lblMonth2.Text = Format(Today.AddMonths(1), "MMMM, yyyy")

        cmdMin.Visible = False
        clsShared.SetTheme(Me)

        GetEvents()
        With Today
            ' First day of the current month, built as M/1/YYYY text.
            startDate = clsShared.ConvertEn_US_ToDate(.Month & "/1/" & Today.Year)
            'days in week starting on sunday
            skipDays = startDate.DayOfWeek
            startWeek = 0
            ' Six rows are enough for any month: a 31-day month that starts on a Saturday needs
            ' 6+31=37 of the 42 cells.
            For ii As Integer = 1 To 84
                Dim lbl As New Label
                lbl.Width = 28
                lbl.Height = 14
                lbl.Left = x
                lbl.Top = y
                lbl.TextAlign = ContentAlignment.TopRight
                ' Cell ii holds day ii-startWeek-skipDays when that falls in 1 to DaysInMonth.
                ' With skipDays 3, cells 1 to 3 are blank and cell 4 is day 1.
                If ii - startWeek > skipDays AndAlso ii - startWeek - skipDays < Date.DaysInMonth(startDate.Year, startDate.Month) + 1 Then
                    lbl.Text = ii - skipDays - startWeek
                    lbl.Cursor = Cursors.Hand
                    ' The label's Name carries its date, which CheckDates, lbl_MouseEnter and
                    ' lbl_MouseClick all read back.
                    lbl.Name = startDate.Month & "/" & ii - skipDays - startWeek & "/" & startDate.Year
                    If CheckDates(lbl.Name) Then
                        lbl.BackColor = Color.DarkRed
                        lbl.ForeColor = Color.White
                    End If
                    AddHandler lbl.MouseEnter, AddressOf lbl_MouseEnter
                    AddHandler lbl.MouseClick, AddressOf lbl_MouseClick
                Else
                    ' Filler cells get unique names, stay hidden and get no handlers, so only real
                    ' days react to the mouse.
                    lbl.Name = "lbl" & ii
                    lbl.Visible = False
                End If
                Controls.Add(lbl)
                ' After every 7th cell the next label goes back to the left edge on a new row. At
                ' cell 42 the gap is larger and the layout moves to next month, with startWeek 42
                ' so the day formula starts again.
                If ii Mod 7 = 0 Then
                    x = 10
                    If ii = 42 Then
                        y = y + 42
                        startDate = clsShared.ConvertEn_US_ToDate(Today.AddMonths(1).Month & "/1/" & Today.AddMonths(1).Year)
                        skipDays = startDate.DayOfWeek
                        startWeek = 42
                    Else
                        y = y + 14
                    End If
                Else
                    x = x + 30
                End If
            Next

            ' Shows today, for example "Jan 5," followed by two spaces, then the events.
            txtEvnt.Text = Format(Today, "MMM d, ") & " " & GetDescription(Today)

        End With
        
    End Sub

    ''' <summary>
    ''' Moves the single bordered highlight to the label under the pointer and shows that day's
    ''' events.
    ''' </summary>
    Private Sub lbl_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lbl As Label
        Dim bn As Date

        ' Under Mono, setting BorderStyle recreates the label's window, and the new window under
        ' the pointer raises MouseEnter again; the label that already has the border is left as it is.
        If CType(sender, Label).BorderStyle = BorderStyle.FixedSingle Then Exit Sub
        Dim ctl As Control
        ' Only one label carries the border at a time, so clearing the first one found is enough.
        For Each ctl In Me.Controls
            If TypeOf ctl Is Label AndAlso CType(ctl, Label).BorderStyle = BorderStyle.FixedSingle Then
                CType(ctl, Label).BorderStyle = BorderStyle.None
                Exit For
            End If
        Next
        lbl = CType(sender, Label)
        lbl.BorderStyle = BorderStyle.FixedSingle

        ' Only day labels have this handler, so Name always holds a date here.
        bn = clsShared.ConvertEn_US_ToDate(lbl.Name)
        txtEvnt.Text = Format(bn, "MMM d, ") & " " & GetDescription(bn)

    End Sub

    Private Sub lbl_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim lbl As Label

        lbl = CType(sender, Label)
        ' DoList gets the number of days from today, for example 1 for tomorrow and a negative
        ' number for an earlier day in the current month.
        clsShared.EventForm.DoList(clsShared.ConvertEn_US_ToDate(lbl.Name).Subtract(Today).Days)

    End Sub

End Class
