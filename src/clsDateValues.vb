Option Strict On
Option Explicit On 

''' <summary>
''' Builds one day's reminder list as an HTML fragment from the birthday and recurring-reminder
''' rows.
''' </summary>
Public Class clsDateValues

    ''' <summary>
    ''' The first call, with an empty message, writes the bold heading and opens the ordered list.
    ''' Every later call appends one list item, so the heading must be passed first.
    ''' </summary>
    Private Sub FormatText(ByRef rstrMsg As String, ByVal vstrText As String)

        If Len(rstrMsg) > 0 Then
            Dim lstrTmp As String = vstrText
            ' Only a marker found after the first character is cut. Text that starts with the
            ' marker keeps it whole in the link target.
            If lstrTmp.IndexOf(", notify me at ") > 0 Then
                lstrTmp = lstrTmp.Substring(0, lstrTmp.IndexOf(", notify me at "))
            End If
            If lstrTmp.IndexOf("'s birthday") > 0 Then
                lstrTmp = lstrTmp.Substring(0, lstrTmp.IndexOf("'s birthday"))
            End If
            lstrTmp = clsShared.SafeString(lstrTmp)
            ' The link target holds only the shortened name or description, while the visible text
            ' keeps the full entry, encoded as HTML text.
            rstrMsg = rstrMsg + "<li><a href='about:" & lstrTmp & "'>" & System.Net.WebUtility.HtmlEncode(vstrText) & "</a></li>"
        Else
            rstrMsg = "<b>" + vstrText + "</b><ol>"
        End If

    End Sub

    ''' <summary>
    ''' Categories are queried in a fixed order, and that order is the order of the list items. A
    ''' blank or non-numeric field hit by CInt, or a Period of 0, throws into the Catch below. That
    ''' skips all later categories.
    ''' </summary>
    Public Function GetDates(ByVal searchDay As DateTime) As String

        Dim I As Integer
        Dim TestStr(,) As String = Nothing  ' String holding data from database
        Dim Cols As String
        Dim onDate As DateTime

        ' Formatted date heading
        Dim lstrDate As String = Format(searchDay, "ddd  MMM d, yyyy")

        ' Save and return value
        Dim rstrMsg As String

        Dim recWeek As Integer
        Dim recWeekAdjust As Integer
        Dim lrecWeekDay As Integer

        ' Blank if empty
        rstrMsg = String.Empty

        Try
            ' See if searchDay is today
            If searchDay = Today Then
                lstrDate = "TODAY (" & lstrDate & ")"
            End If
            ' Must be the first FormatText call so the date becomes the heading rather than a list
            ' item.
            FormatText(rstrMsg, lstrDate)
            If searchDay = Today Then
                ' The downloaded text is added only to today's list.
                If Len(clsShared.Download) > 0 Then
                    FormatText(rstrMsg, clsShared.Download)
                End If
            End If

            ' GET BIRTHDAY DATA
            Cols = "Name"

            ' Birthdays are matched on the abbreviated month followed by the unpadded day. Under
            ' an English culture, 5 March gives "Mar5".
            TestStr = clsXMLDataBase.SelectQuery("Contact", "Birthday", Format(searchDay, "MMMd"), Cols)

            ' Process Birthday Values
            If TestStr IsNot Nothing Then
                For I = 0 To UBound(TestStr, 1)
                    FormatText(rstrMsg, TestStr(I, 0) + "'s birthday")
                Next
            End If

            '   *** ONCE ONLY ***
            Cols = "Description,Month1,Date1,Year1,Time"

            TestStr = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "once only", Cols)

            ' Process 'once only' type recurrences
            If TestStr IsNot Nothing Then
                ' The comparison is DateTime equality including the time of day, so a searchDay
                ' with a time part never matches.
                For I = 0 To UBound(TestStr, 1)
                    ' The 'once only' date is File Date value, not a DateTime
                    If searchDay = clsShared.ConvertEn_US_ToDate(TestStr(I, 1) + "," + TestStr(I, 2) + "," + TestStr(I, 3)) Then
                        If Len(TestStr(I, 4)) > 0 Then
                            FormatText(rstrMsg, TestStr(I, 0) & ", notify me at " & TestStr(I, 4))
                        Else
                            FormatText(rstrMsg, TestStr(I, 0))
                        End If
                    End If
                Next
            End If

            ' *** YEARLY ***
            Cols = "Description,Month1,Date1,Time"

            TestStr = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "year", Cols)

            ' Process Yearly Values
            If TestStr IsNot Nothing Then
                For I = 0 To UBound(TestStr, 1)
                    ' The yearly date is File Date value, not a DateTime
                    ' Add handling for short months

                    If CInt(TestStr(I, 1)) = searchDay.Month And CInt(TestStr(I, 2)) = searchDay.Day Then
                        If Len(TestStr(I, 3)) > 0 Then
                            FormatText(rstrMsg, TestStr(I, 0) & ", notify me at " & TestStr(I, 3))
                        Else
                            FormatText(rstrMsg, TestStr(I, 0))
                        End If
                    End If
                    ' Display if month is shorter than event day
                    If searchDay.Day = DateTime.DaysInMonth(searchDay.Year, searchDay.Month) Then
                        ' Strictly greater than today's day, so an entry already listed by the
                        ' exact-day check is not listed twice. For example, a February 29 entry
                        ' shows on February 28 in a non-leap year.
                        If CInt(TestStr(I, 1)) = searchDay.Month And CInt(TestStr(I, 2)) > searchDay.Day Then
                            If Len(TestStr(I, 3)) > 0 Then
                                FormatText(rstrMsg, TestStr(I, 0) & ", notify me at " & TestStr(I, 3))
                            Else
                                FormatText(rstrMsg, TestStr(I, 0))
                            End If
                        End If
                    End If

                Next
            End If

            ' *** 2,3,4,etc. Months ***

            Cols = "Description,Month1,Date1,Year1,Period,Time"

            ' Shows only on the exact day number, with no month-end fallback. Start 15 Jan 2023
            ' with period 3, searched 15 Oct 2023: (0*12 + 10 - 1) Mod 3 = 0, so it is shown.
            TestStr = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "2,3,4,etc. months", Cols)

            ' Process 2,3,4,... type recurrences
            If TestStr IsNot Nothing Then
                ' Rows whose start date equals the default DateTime (#12:00:00 AM#) are skipped.
                ' So are rows that start after searchDay.
                For I = 0 To UBound(TestStr, 1)
                    ' Compare date with month and day for recurrence
                    If CInt(TestStr(I, 2)) = searchDay.Day Then

                        ' See if this month is in the recurrence period

                        ' Create a DateTime from Month1, Date1, and Year1
                        onDate = clsShared.ConvertEn_US_ToDate(TestStr(I, 1) + "," + TestStr(I, 2) + "," + TestStr(I, 3))

                        ' Make sure onDate is between beginning of recurrence and current date, first time though.
                        If onDate <> #12:00:00 AM# AndAlso onDate <= searchDay Then

                            ' If the month is in the period then entry should be displayed.
                            If (((searchDay.Year - onDate.Year) * 12 + searchDay.Month - onDate.Month) Mod CInt(TestStr(I, 4))) = 0 Then
                                If Len(TestStr(I, 5)) > 0 Then
                                    FormatText(rstrMsg, TestStr(I, 0) & ", notify me at " & TestStr(I, 5))
                                Else
                                    FormatText(rstrMsg, TestStr(I, 0))
                                End If
                            End If
                        End If
                    End If

                Next
            End If

            ' *** Monthly ***
            Cols = "Description,Date1,Time"

            TestStr = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "month", Cols)

            ' Process monthly recurrences
            If TestStr IsNot Nothing Then
                ' On the last day of a month, entries whose day number is past the month's end are
                ' also shown. A Date1 of 31 shows on 30 April.
                For I = 0 To UBound(TestStr, 1)
                    ' Compare date with month and day for recurrence
                    If CInt(TestStr(I, 1)) = searchDay.Day Then
                        If Len(TestStr(I, 2)) > 0 Then
                            FormatText(rstrMsg, TestStr(I, 0) & ", notify me at " & TestStr(I, 2))
                        Else
                            FormatText(rstrMsg, TestStr(I, 0))
                        End If
                    End If

                    ' Display if day is later than days in month. (searchDay.Day = 'days in month')
                    If searchDay.Day = DateTime.DaysInMonth(searchDay.Year, searchDay.Month) Then
                        ' Here searchDay.Day equals the month length, so an exact-day match above
                        ' can't satisfy this too.
                        If CInt(TestStr(I, 1)) > DateTime.DaysInMonth(searchDay.Year, searchDay.Month) Then
                            If Len(TestStr(I, 2)) > 0 Then
                                FormatText(rstrMsg, TestStr(I, 0) & ", notify me at " & TestStr(I, 2))
                            Else
                                FormatText(rstrMsg, TestStr(I, 0))
                            End If
                        End If
                    End If
                Next
            End If

            ' *** 1-4 week day of month ***
            Cols = "Description,Month1,Date1,DayNum,Time"

            TestStr = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "1-4 week day of month", Cols)

            ' Process 1-4 week day type recurrences
            If TestStr IsNot Nothing Then
                ' DayNum runs 1-7 with Sunday = 1, matching DayOfWeek + 1. Date1 holds the week
                ' number, and week n covers days (n-1)*7+1 through n*7. The 2nd week, for example,
                ' is days 8-14.
                For I = 0 To UBound(TestStr, 1)
                    ' Compare day of week with recurrence
                    If CInt(TestStr(I, 3)) = CInt(searchDay.DayOfWeek) + 1 Then
                        recWeek = CInt(TestStr(I, 2))
                        recWeekAdjust = 0

                        ' If multiple days in the month meet criteria (like, 'day in 5th week')
                        ' only show last one.
                        If recWeek > 4 Then
                            ' A week past 4 means the last occurrence in the month. The range
                            ' shifts by the month length Mod 7. For a 31-day month the shift is 3,
                            ' giving days 25-31; for a 28-day February it is 0, giving days 22-28.
                            recWeek = 4
                            ' How far from the 28 day we we
                            recWeekAdjust = DateTime.DaysInMonth(searchDay.Year, searchDay.Month) Mod 7
                        End If

                        ' Calculate the range of days that should be shown in this week
                        If searchDay.Day > (recWeek - 1) * 7 + recWeekAdjust AndAlso searchDay.Day <= recWeek * 7 + recWeekAdjust Then

                            ' Compare month with recurrence
                            If CInt(TestStr(I, 1)) = searchDay.Month OrElse CInt(TestStr(I, 1)) > 12 Then
                                If Len(TestStr(I, 4)) > 0 Then
                                    FormatText(rstrMsg, TestStr(I, 0) & ", notify me at " & TestStr(I, 4))
                                Else
                                    FormatText(rstrMsg, TestStr(I, 0))
                                End If
                            End If
                        End If

                    End If

                Next
            End If

            ' *** A last week day of month ***
            Cols = "Description,Month1,Date1,DayNum,Time"

            TestStr = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "a last week day", Cols)

            ' Process last week day recurrences
            If TestStr IsNot Nothing Then
                For I = 0 To UBound(TestStr, 1)

                    ' Set length of February to 29 days for Leap Years
                    If Val(TestStr(I, 1)) = 2 AndAlso Val(TestStr(I, 2)) = 29 Then
                        TestStr(I, 2) = DateTime.DaysInMonth(searchDay.Year, 2).ToString
                    End If

                    ' Built with the searched year, so the entry repeats every year.
                    onDate = clsShared.ConvertEn_US_ToDate(TestStr(I, 1) + "," + TestStr(I, 2) + "," + searchDay.Year.ToString)
                    ' Checks onDate and the six days before it, nearest first, as the events
                    ' editor does, so a target on the wanted weekday is the day itself.
                    For lrecWeekDay = 0 To -6 Step -1
                        ' Find the last week day of the month 
                        If (CInt(onDate.AddDays(lrecWeekDay).DayOfWeek) + 1) = CInt(TestStr(I, 3)) Then

                            ' Compare actual searchDay with calculated last week day of the month
                            If searchDay <> onDate.AddDays(lrecWeekDay) Then
                                ' The matching weekday falls on another date, so no later offset
                                ' can match.
                                Exit For
                            End If

                            If Len(TestStr(I, 4)) > 0 Then
                                FormatText(rstrMsg, TestStr(I, 0) & ", notify me at " & TestStr(I, 4))
                            Else
                                FormatText(rstrMsg, TestStr(I, 0))
                            End If
                            Exit For
                        End If
                    Next lrecWeekDay

                Next
            End If

            ' *** 2,3,4,etc. weeks
            Cols = "Description,Month1,Date1,Year1,DayNum,Period,Time"

            TestStr = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "2,3,4,etc. weeks", Cols)

            ' Process 2,3,4,... week type recurrences
            If TestStr IsNot Nothing Then
                ' Start Monday 6 Jan with period 2, searched Monday 20 Jan: 14 Mod 14 = 0, so it
                ' is shown.
                For I = 0 To UBound(TestStr, 1)
                    ' Compare date with recurrence
                    If CInt(TestStr(I, 4)) = CInt(searchDay.DayOfWeek) + 1 Then
                        ' Create a DateTime from Month1, Date1, and Year1
                        onDate = clsShared.ConvertEn_US_ToDate(TestStr(I, 1) + "," + TestStr(I, 2) + "," + TestStr(I, 3))

                        ' Make sure onDate is between beginning of recurrence and current date, first time though.
                        If onDate <> #12:00:00 AM# AndAlso onDate <= searchDay Then

                            ' If the week is in the period then entry should be displayed.
                            If ((searchDay.Subtract(onDate.Date)).Days Mod (CInt(TestStr(I, 5)) * 7)) = 0 Then
                                If Len(TestStr(I, 6)) > 0 Then
                                    FormatText(rstrMsg, TestStr(I, 0) & ", notify me at " & TestStr(I, 6))
                                Else
                                    FormatText(rstrMsg, TestStr(I, 0))
                                End If
                            End If
                        End If

                    End If

                Next
            End If

            ' *** Weekly ***
            Cols = "Description,DayNum,Time"

            TestStr = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "week", Cols)

            'REM Process weekly recurrences
            If Not TestStr Is Nothing Then
                For I = 0 To UBound(TestStr, 1)
                    ' Compare date with recurrence
                    If CInt(TestStr(I, 1)) = CInt(searchDay.DayOfWeek) + 1 Then
                        If Len(TestStr(I, 2)) > 0 Then
                            FormatText(rstrMsg, TestStr(I, 0) & ", notify me at " & TestStr(I, 2))
                        Else
                            FormatText(rstrMsg, TestStr(I, 0))
                        End If
                    End If
                Next
            End If

            ' *** 2,3,4,etc. days
            Cols = "Description,Month1,Date1,Year1,Period,Time"

            TestStr = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "2,3,4,etc. days", Cols)

            ' Process 2,3,4,... day type recurrences
            If TestStr IsNot Nothing Then
                ' The start day counts as day 0. Start 1 Mar with period 3 shows on 1, 4, 7 Mar
                ' and so on.
                For I = 0 To UBound(TestStr, 1)
                    ' No need to compare a day number, we're doing every _ days

                    ' Create a DateTime from Month1, Date1, and Year1
                    onDate = clsShared.ConvertEn_US_ToDate(TestStr(I, 1) + "," + TestStr(I, 2) + "," + TestStr(I, 3))

                    ' Make sure onDate is between beginning of recurrence and current date, first time though.
                    If onDate <> #12:00:00 AM# AndAlso onDate <= searchDay Then
                        ' If the number of days is divisible by our increment value then show it.
                        If (searchDay.Subtract(onDate.Date)).Days Mod CInt(TestStr(I, 4)) = 0 Then
                            If Len(TestStr(I, 5)) > 0 Then
                                FormatText(rstrMsg, TestStr(I, 0) & ", notify me at " & TestStr(I, 5))
                            Else
                                FormatText(rstrMsg, TestStr(I, 0))
                            End If
                        End If
                    End If
                Next
            End If

            ' *** Day for a period (starting on date for so many days)
            Cols = "Description,Month1,Date1,Year1,Period,Time"

            TestStr = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "day for a period", Cols)

            ' Process 'day for a period' type recurrences
            If TestStr IsNot Nothing Then
                ' Shows on Period days counting the start day. Start 1 Mar with period 3 shows on
                ' 1-3 Mar. A period of 0 or less never shows.
                For I = 0 To UBound(TestStr, 1)
                    ' No need to compare a day number, we're doing every _ days

                    ' Create a DateTime from Month1, Date1, and Year1
                    onDate = clsShared.ConvertEn_US_ToDate(TestStr(I, 1) + "," + TestStr(I, 2) + "," + TestStr(I, 3))

                    ' Make sure onDate is between beginning of recurrence and current date, first time though.
                    If onDate <> #12:00:00 AM# AndAlso onDate <= searchDay Then
                        ' If the number of days is less than the period, then show it.
                        If (searchDay.Subtract(onDate.Date).Days) < CInt(TestStr(I, 4)) Then
                            If Len(TestStr(I, 5)) > 0 Then
                                FormatText(rstrMsg, TestStr(I, 0) & ", notify me at " & TestStr(I, 5))
                            Else
                                FormatText(rstrMsg, TestStr(I, 0))
                            End If
                        End If
                    End If
                Next
            End If

            ' *** Every Day ***
            Cols = "Description,Time"

            TestStr = clsXMLDataBase.SelectQuery("Recurring", "Occurs", "day", Cols)

            ' REM Process every day recurrences.
            If TestStr IsNot Nothing Then
                For I = 0 To UBound(TestStr, 1)
                    ' Every day, every month, every year
                    If Len(TestStr(I, 1)) > 0 Then
                        FormatText(rstrMsg, TestStr(I, 0) & ", notify me at " & TestStr(I, 1))
                    Else
                        FormatText(rstrMsg, TestStr(I, 0))
                    End If
                Next
            End If

        Catch ex As Exception
            ' Whatever was built before the error is still returned.
            MsgBox("GetDates: " & ex.Message)
            clsShared.Log("GetDates: " & ex.Message, True)
        End Try

        Return rstrMsg

    End Function

End Class
