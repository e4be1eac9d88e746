''' <summary>
''' Lets the user browse, add, copy, edit and delete the recurring events held in the Recurring
''' table of clsXMLDataBase, and works out each event's next date for the main event form. DoFillSel
''' loads lstSel with sorted, shortened descriptions. A selection runs DoSelection, which reads the
''' record, lets the event-type handler lay out the controls, fills them in SetCtlsValues and
''' records a baseline with SetSaveValues. CheckForChanges rebuilds the same string from the
''' controls to decide whether Save is enabled, and DoSave writes the record, reloads the list and
''' reselects the event. The gblnIsAutoClick and mblnIsStarting flags keep the handlers quiet while
''' code changes controls, and mblnIsAdding and mblnIsEditing hold the current mode.
''' </summary>
Public Class frmEditEvents

    ''' <summary>
    ''' Baseline string built by SetSaveValues and compared by CheckForChanges. It is emptied when
    ''' adding, so any entered content counts as a change.
    ''' </summary>
    Private mstrCtlValues As String = String.Empty
    ''' <summary>
    ''' Last type handled by cboEvType_SelectedIndexChanged. It is used to tell a real type change
    ''' from a repeat, and DoDates checks it.
    ''' </summary>
    Private mstrEventType As String = String.Empty
    ''' <summary>
    ''' List index of the event last loaded by DoSelection, used to go back to it.
    ''' </summary>
    Private mintSelIdx As Integer = 0
    ''' <summary>
    ''' ID of the loaded event, and the key DoSave passes to UpdateNode.
    ''' </summary>
    Private mstrSelVal As String = String.Empty
    ''' <summary>
    ''' True while the list is being rebound or a selection reverted. It makes Dates_Changed return
    ''' at once, skips the save prompt in the list handler and stops DoSelection from blanking
    ''' fields or resetting the mode.
    ''' </summary>
    Private mblnIsStarting As Boolean = True
    ''' <summary>
    ''' The handlers shown set these two so that at most one is True; DoSelection and DoSave clear
    ''' both.
    ''' </summary>
    Private mblnIsEditing As Boolean = False
    Private mblnIsAdding As Boolean = False
    ''' <summary>
    ''' Stays False until the form is shown, so SetCtlsValues does not call the main form's DoList
    ''' during the first load.
    ''' </summary>
    Private mblnDoList As Boolean = False
    ''' <summary>
    ''' Days from today to the computed occurrence, sent to the main form's DoList. It is kept so
    ''' DoList is called only when the value changes.
    ''' </summary>
    Private mintDayDiff As Integer = 0
    ''' <summary>
    ''' Public flag that is True while code fills or steps through controls, so the change handlers
    ''' leave Save and the selection alone. It starts True and the Load handler clears it.
    ''' </summary>
    Public gblnIsAutoClick As Boolean = True

    ''' <summary>
    ''' Builds a fingerprint from the controls that matter for the current type and compares it with
    ''' mstrCtlValues. SetSaveValues must append the same pieces in the same order. Example:
    ''' description Dentist, type week, time 9:05 AM checked and Tuesday chosen gives
    ''' DentistweekChecked905AM3, because Tuesday is index 2 and VB adds before it concatenates.
    ''' </summary>
    Private Function CheckForChanges() As Boolean
        'This function determines if the save button should be enabled or disabled based on changes to data
        Dim strNewCtlVal As String = String.Empty
        Dim strEventType As String = cboEvType.Text

        strNewCtlVal = txtEvent.Text & strEventType
        ' With no description and no type the fingerprint stays empty, so a blank form matches the
        ' empty baseline that ClearCtls sets.
        If Len(strNewCtlVal) > 0 Then
            If chkStartTime.Checked Then
                strNewCtlVal = strNewCtlVal & chkStartTime.CheckState.ToString() & cboHour.Text & cboMin.Text & cboAmPm.Text
            End If
            ' These four types use no start-date combos, so the date is left out. The year and a
            ' last week day types use month and day but no year.
            If strEventType <> "day" AndAlso strEventType <> "week" AndAlso strEventType <> "month" AndAlso strEventType <> "1-4 week day of month" Then
                If strEventType = "year" OrElse strEventType = "a last week day" Then
                    strNewCtlVal = strNewCtlVal & cboMth.Text & cboDate1.Text
                Else
                    strNewCtlVal = strNewCtlVal & cboMth.Text & cboDate1.Text & cboYear.Text
                End If
            End If
            Select Case strEventType
                Case "2,3,4,etc. days", "day for a period", "2,3,4,etc. months"
                    strNewCtlVal = strNewCtlVal & txtNum.Text
                Case "week"
                    strNewCtlVal = strNewCtlVal & cboWeek.SelectedIndex + 1
                Case "2,3,4,etc. weeks"
                    strNewCtlVal = strNewCtlVal & txtNum.Text
                    strNewCtlVal = strNewCtlVal & cboWeek.SelectedIndex + 1
                Case "month"
                    strNewCtlVal = strNewCtlVal & cboDate2.Text
                Case "1-4 week day of month"
                    strNewCtlVal = strNewCtlVal & cboMth.Text
                    strNewCtlVal = strNewCtlVal & cboDate3.SelectedIndex + 1
                    strNewCtlVal = strNewCtlVal & cboWeek.SelectedIndex + 1
                Case "a last week day"
                    strNewCtlVal = strNewCtlVal & cboWeek.SelectedIndex + 1
            End Select
        End If
        ' Callers use True to enable cmdSave, and SavePrompt uses it to decide whether to ask at
        ' all.
        If strNewCtlVal <> mstrCtlValues Then Return True Else Return False
    End Function
    ''' <summary>
    ''' Needs month, day and year all selected. Month index 12 is the extra all entry that only the
    ''' 1-4 week day of month type adds; for it the date work is skipped and lblDays is shown.
    ''' </summary>
    Private Sub DoDates()
        'This routine checks a new date - used for month and year times
        Dim dtDateTst As Date
        If cboMth.SelectedIndex >= 0 AndAlso cboDate1.SelectedIndex >= 0 AndAlso cboYear.SelectedIndex >= 0 Then
            If cboMth.SelectedIndex < 12 Then
                ' Clamps the day to the month's length, so February 30 in a non-leap year becomes
                ' 28, index 27. Setting cboDate1 raises Dates_Changed, which runs DoDates again
                ' with the clamped day before this call continues.
                If cboDate1.SelectedIndex + 1 > Date.DaysInMonth(CType(cboYear.Text, Integer), cboMth.SelectedIndex + 1) Then
                    cboDate1.SelectedIndex = Date.DaysInMonth(CType(cboYear.Text, Integer), cboMth.SelectedIndex + 1) - 1
                End If
                dtDateTst = clsShared.ConvertEn_US_ToDate((cboMth.SelectedIndex + 1).ToString & "/" & cboDate1.Text & "/" & cboYear.Text)
                Dim intDiff As Integer
                ' The main list is moved only while adding and only for user changes, and only
                ' when the day offset differs. Example: a start date three days ahead sends 3.
                If mblnIsAdding AndAlso Not gblnIsAutoClick Then
                    intDiff = dtDateTst.Subtract(Today).Days
                    If mintDayDiff <> intDiff Then
                        mintDayDiff = intDiff
                        clsShared.EventForm.DoList(mintDayDiff)
                    End If
                End If
                ' For the 2,3,4,etc. weeks type cboWeek is disabled, so its weekday follows the
                ' start date. cboWeek indexes equal DayOfWeek values, with Sunday as 0.
                If mstrEventType = "2,3,4,etc. weeks" Then
                    cboWeek.SelectedIndex = dtDateTst.DayOfWeek
                End If
                If mstrEventType = "1-4 week day of month" Then
                    If cboMth.SelectedIndex < 12 Then
                        lblDays.Visible = False
                    End If
                End If
            Else
                lblDays.Visible = True
            End If
            If Not gblnIsAutoClick Then cmdSave.Enabled = CheckForChanges()
        End If
    End Sub
    ''' <summary>
    ''' Builds a comma-separated field list and a value list in the same order from the controls
    ''' shown for the current type. It updates the record keyed by mstrSelVal when editing or
    ''' inserts one when adding. It then reloads lstSel, reselects the saved event by its display
    ''' text, refreshes the main form and resets the mode and the baseline.
    ''' </summary>
    Private Sub DoSave()
        'This code saves a recurring event to the database
        Dim strFieldList As String
        Dim strEventType As String = cboEvType.Text
        Dim strFieldVals As String

        strFieldList = "Description,Occurs,Time"
        strFieldVals = txtEvent.Text & vbCtrlA & cboEvType.Text
        If chkStartTime.Checked Then
            ' The time is stored as h:mm AM/PM, for example 9:05 PM, and SetCtlsValues splits it
            ' at the colon and the space. An unchecked box stores an empty time.
            strFieldVals = strFieldVals & vbCtrlA & cboHour.Text & ":" & cboMin.Text & " " & cboAmPm.Text
        Else
            strFieldVals = strFieldVals & vbCtrlA & String.Empty
        End If
        ' Types with no start date write no Month1, Date1 or Year1 here. The 1-4 week day of month
        ' type writes its own Month1 below.
        If strEventType <> "day" AndAlso strEventType <> "week" AndAlso strEventType <> "month" AndAlso strEventType <> "1-4 week day of month" Then
            If strEventType = "year" OrElse strEventType = "a last week day" Then
                strFieldList = strFieldList & ",Month1,Date1"
                ' Month and day are stored 1-based from the combo indexes, and the year as its
                ' text. Names in strFieldList and values in strFieldVals must stay in the same
                ' order, with values separated by vbCtrlA.
                strFieldVals = strFieldVals & vbCtrlA & cboMth.SelectedIndex + 1 & vbCtrlA & cboDate1.SelectedIndex + 1
            Else
                strFieldList = strFieldList & ",Month1,Date1,Year1"
                strFieldVals = strFieldVals & vbCtrlA & cboMth.SelectedIndex + 1 & vbCtrlA & cboDate1.SelectedIndex + 1 & vbCtrlA & cboYear.Text
            End If
        End If
        Select Case strEventType
            Case "2,3,4,etc. days", "day for a period", "2,3,4,etc. months"
                strFieldList = strFieldList & ",Period"
                strFieldVals = strFieldVals & vbCtrlA & txtNum.Text
            Case "week"
                strFieldList = strFieldList & ",DayNum"
                strFieldVals = strFieldVals & vbCtrlA & cboWeek.SelectedIndex + 1
            Case "2,3,4,etc. weeks"
                strFieldList = strFieldList & ",Period,DayNum"
                strFieldVals = strFieldVals & vbCtrlA & txtNum.Text & vbCtrlA & cboWeek.SelectedIndex + 1
            Case "month"
                strFieldList = strFieldList & ",Date1"
                ' Day of month from cboDate2, 1 to 31. SetCtlsValues reads it back into both
                ' cboDate2 and cboDate1.
                strFieldVals = strFieldVals & vbCtrlA & cboDate2.SelectedIndex + 1
            Case "1-4 week day of month"
                strFieldList = strFieldList & ",Month1,Date1,DayNum"
                ' Month1 is 13 when the all entry at index 12 is chosen. Date1 holds the week
                ' position, 1 to 4, or 5 for Last. DayNum holds the weekday plus one.
                strFieldVals = strFieldVals & vbCtrlA & cboMth.SelectedIndex + 1 & vbCtrlA & cboDate3.SelectedIndex + 1 & vbCtrlA & cboWeek.SelectedIndex + 1
            Case "a last week day"
                strFieldList = strFieldList & ",DayNum"
                strFieldVals = strFieldVals & vbCtrlA & cboWeek.SelectedIndex + 1
        End Select
        ' With neither flag set nothing is written, but the list is still reloaded below.
        If mblnIsEditing Then
            clsXMLDataBase.UpdateNode("Recurring", mstrSelVal, strFieldList, strFieldVals)
        ElseIf mblnIsAdding Then
            clsXMLDataBase.InsertNode("Recurring", strFieldList, strFieldVals)
        End If
        ' Shortens the text exactly as DoFillSel does so it can be found in lstSel. Over 25
        ' characters, it is cut at the last space after position 15, or else at 22 characters, and
        ' ... is added. Example: Pay the electricity bill today becomes Pay the electricity
        ' bill...
        Dim strEventDesc As String = Replace(txtEvent.Text, vbCrLf, " ")
        If Len(strEventDesc) > 25 Then
            strEventDesc = strEventDesc.Substring(0, 25)
            If strEventDesc.LastIndexOf(" ") > 15 Then
                strEventDesc = strEventDesc.Substring(0, strEventDesc.LastIndexOf(" ")) & "..."
            Else
                strEventDesc = strEventDesc.Substring(0, 22) & "..."
            End If
        End If
        DoFillSel()
        ' The flag keeps lstSel_SelectedIndexChanged quiet while each item is selected in turn.
        ' The first matching item is loaded, so two events with the same shortened text resolve to
        ' the earlier one. With no match the last item stays selected but is not loaded.
        gblnIsAutoClick = True
        For i As Integer = 0 To lstSel.Items.Count() - 1
            lstSel.SelectedIndex = i
            If lstSel.Text = strEventDesc Then
                DoSelection()
                Exit For
            End If
        Next
        gblnIsAutoClick = False
        ' Sends the offset last set by DoDates or SetCtlsValues.
        clsShared.EventForm.DoList(mintDayDiff)
        mblnIsAdding = False
        mblnIsEditing = False
        ' The baseline is taken after the reload, so the saved values read as unchanged and
        ' EnableDisableCtls turns Save off.
        SetSaveValues()
        EnableDisableCtls()
    End Sub
    ''' <summary>
    ''' Sets control availability from the mode flags and the list. Browsing allows Add, Repeat and
    ''' Edit, and adding or editing unlocks the entry controls. Cancel needs at least one item to
    ''' fall back on, and search needs at least two.
    ''' </summary>
    Private Sub EnableDisableCtls()
        cmdAddNew.Enabled = (Not mblnIsAdding) And (Not mblnIsEditing)
        cmdRepeat.Enabled = (lstSel.SelectedIndex >= 0) And (Not mblnIsAdding) And (Not mblnIsEditing)
        cmdEdit.Enabled = (lstSel.SelectedIndex >= 0) And (Not mblnIsEditing) And (Not mblnIsAdding)
        ' Remove depends only on a selection, so it stays available during an edit.
        cmdRemove.Enabled = (lstSel.SelectedIndex >= 0)
        cmdCancel.Enabled = (mblnIsEditing Or mblnIsAdding) And (lstSel.Items.Count > 0)
        txtSearch.Enabled = lstSel.Items.Count > 1
        lblSearch.Enabled = lstSel.Items.Count > 1
        txtEvent.Enabled = (mblnIsEditing Or mblnIsAdding)
        lblEventType.Enabled = (mblnIsEditing Or mblnIsAdding)
        cboEvType.Enabled = (mblnIsEditing Or mblnIsAdding)
        pnlCtl.Enabled = (mblnIsEditing Or mblnIsAdding)
        ' Save is left as it is while code fills the controls. Otherwise it needs an active mode
        ' and a real change.
        If Not gblnIsAutoClick Then cmdSave.Enabled = ((mblnIsEditing Or mblnIsAdding) And CheckForChanges())
    End Sub
    Private Sub InitializeCtls()
        'This code set up the comboboxes and textboxes on the form - it should be called once when the form is loaded.
        Dim i As Integer

        ' DropDownList lets the user pick only listed entries, so a user choice always maps to a
        ' SelectedIndex.
        cboHour.DropDownStyle = ComboBoxStyle.DropDownList
        cboMin.DropDownStyle = ComboBoxStyle.DropDownList
        cboAmPm.DropDownStyle = ComboBoxStyle.DropDownList
        cboMth.DropDownStyle = ComboBoxStyle.DropDownList
        cboDate1.DropDownStyle = ComboBoxStyle.DropDownList
        cboDate2.DropDownStyle = ComboBoxStyle.DropDownList
        cboDate3.DropDownStyle = ComboBoxStyle.DropDownList
        cboYear.DropDownStyle = ComboBoxStyle.DropDownList
        cboWeek.DropDownStyle = ComboBoxStyle.DropDownList

        ' 12 comes first so the list reads 12, 1 to 11 like a clock. Hours are set and compared by
        ' text, not by index.
        cboHour.Items.Add("12")
        For i = 1 To 11
            cboHour.Items.Add(i.ToString())
        Next
        For i = 0 To 59
            cboMin.Items.Add(Format(i, "00"))
        Next
        cboAmPm.Items.Add("AM")
        cboAmPm.Items.Add("PM")
        cboMth.Items.AddRange(New Object() {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"})
        ' The weekdays start with Sunday so each index equals its DayOfWeek value, which
        ' SetCtlsValues and DoDates compare directly.
        cboWeek.Items.AddRange(New Object() {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday"})
        ' Last sits at index 4, and SetCtlsValues and the a last week day layout rely on that
        ' position.
        cboDate3.Items.AddRange(New Object() {"First", "Second", "Third", "Fourth", "Last"})
        ' These strings are stored as the Occurs value and matched literally in every Select Case
        ' on the form, so the list, the handlers and the stored data must agree.
        cboEvType.Items.AddRange(New Object() {"once only", "day", "2,3,4,etc. days", "day for a period", "week", "2,3,4,etc. weeks", "month", "1-4 week day of month", "a last week day", "2,3,4,etc. months", "year"})
        ' Days 1 to 31 are offered for every month. DoDates and lblCal_Click clamp the day to the
        ' real month length.
        For i = 1 To 31
            cboDate1.Items.Add(i)
            cboDate2.Items.Add(i)
        Next
        ' Eleven years from the current one. SetCtlsValues inserts a stored year at the top when
        ' it is not in the list.
        For i = 0 To 10
            cboYear.Items.Add(Today.Year + i)
        Next
        'Set text boxes
        txtNum.Text = "2"
        ' Position and text for the unchecked state, matching chkStartTime_CheckedChanged.
        chkStartTime.Left = 244
        chkStartTime.Text = "and I need to be notified"
        cboDate2.SelectedIndex = 0
        cboDate3.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Fills the date, weekday, period and time controls for the current type, from a record or
    ''' with defaults when vstrVals is Nothing. It then moves the start date to the next occurrence
    ''' and sends the day offset to the main form. Columns follow the SelectQuery order in
    ''' DoSelection: 0 Description, 1 Occurs, 2 Month1, 3 Date1, 4 Year1, 5 DayNum, 6 Period, 7
    ''' Time.
    ''' </summary>
    Private Sub SetCtlsValues(ByVal vstrVals(,) As String)
        'this routine sets the control values for the recurring event being worked on
        Dim dtWork As Date
        Dim strHour As String
        Dim strEventType As String = cboEvType.Text
        If Not vstrVals Is Nothing Then
            ' DoSave stores the time as "h:mm AM". The hour is the text before the colon, the
            ' minutes are the two characters after it, and AM/PM follows the space, so "9:05 PM"
            ' gives 9, 05 and PM. With no stored time the current time fills the boxes and the
            ' notify box is cleared.
            strHour = vstrVals(0, 7)
            If Len(strHour) > 0 Then
                chkStartTime.Checked = True
                cboHour.Text = strHour.Substring(0, strHour.IndexOf(":"))
                cboMin.Text = strHour.Substring(strHour.IndexOf(":") + 1, 2)
                cboAmPm.Text = strHour.Substring(strHour.IndexOf(" ") + 1)
            Else
                chkStartTime.Checked = False
                strHour = Format(Now, "h:mm tt")
                cboHour.Text = strHour.Substring(0, strHour.IndexOf(":"))
                cboMin.Text = strHour.Substring(strHour.IndexOf(":") + 1, 2)
                cboAmPm.Text = strHour.Substring(strHour.IndexOf(" ") + 1)
            End If
        End If
        Select Case strEventType
            ' These types store no year, so they start from today's date. The second Select
            ' overrides month or day where the type stores them.
            Case "day", "week", "month", "1-4 week day of month", "year", "a last week day"
                cboMth.SelectedIndex = Today.Month - 1
                cboDate1.SelectedIndex = Today.Day - 1
                cboYear.SelectedIndex = cboYear.Items.IndexOf(Today.Year)
            Case Else
                If Not vstrVals Is Nothing Then
                    cboMth.SelectedIndex = CType(vstrVals(0, 2), Integer) - 1
                    cboDate1.SelectedIndex = CType(vstrVals(0, 3), Integer) - 1
                    ' A stored year outside the eleven listed ones is inserted at the top and
                    ' selected, so older start dates still show.
                    cboYear.SelectedIndex = cboYear.Items.IndexOf(CType(vstrVals(0, 4), Integer))
                    If cboYear.SelectedIndex = -1 Then
                        cboYear.Items.Insert(0, CType(vstrVals(0, 4), Integer))
                        cboYear.SelectedIndex = 0
                    End If
                Else
                    cboMth.SelectedIndex = Today.Month - 1
                    cboDate1.SelectedIndex = Today.Day - 1
                    cboYear.SelectedIndex = cboYear.Items.IndexOf(Today.Year)
                End If
        End Select
        dtWork = Today()
        Select Case strEventType
            Case "2,3,4,etc. days", "day for a period", "2,3,4,etc. months"
                If Not vstrVals Is Nothing Then
                    txtNum.Text = vstrVals(0, 6)
                Else
                    txtNum.Text = "2"
                End If
            Case "week"
                If Not vstrVals Is Nothing Then
                    cboWeek.SelectedIndex = CType(vstrVals(0, 5), Integer) - 1
                Else
                    cboWeek.SelectedIndex = Today.DayOfWeek
                End If
            Case "2,3,4,etc. weeks"
                If Not vstrVals Is Nothing Then
                    txtNum.Text = vstrVals(0, 6)
                    cboWeek.SelectedIndex = CType(vstrVals(0, 5), Integer) - 1
                Else
                    txtNum.Text = "2"
                    cboWeek.SelectedIndex = Today.DayOfWeek
                End If
            Case "month"
                If Not vstrVals Is Nothing Then
                    ' The stored day goes into both combos, so the date built below for the month
                    ' type uses it.
                    Dim ptDay As Integer = CType(vstrVals(0, 3), Integer) - 1
                    cboDate2.SelectedIndex = ptDay
                    cboDate1.SelectedIndex = ptDay
                End If
            Case "1-4 week day of month"
                If Not vstrVals Is Nothing Then
                    cboMth.SelectedIndex = CType(vstrVals(0, 2), Integer) - 1
                    cboDate3.SelectedIndex = CType(vstrVals(0, 3), Integer) - 1
                    cboWeek.SelectedIndex = CType(vstrVals(0, 5), Integer) - 1
                Else
                    cboWeek.SelectedIndex = Today.DayOfWeek
                End If
            Case "a last week day"
                If Not vstrVals Is Nothing Then
                    cboMth.SelectedIndex = CType(vstrVals(0, 2), Integer) - 1
                    cboDate1.SelectedIndex = CType(vstrVals(0, 3), Integer) - 1
                    cboWeek.SelectedIndex = CType(vstrVals(0, 5), Integer) - 1
                Else
                    cboWeek.SelectedIndex = Today.DayOfWeek
                End If
            Case "year"
                If Not vstrVals Is Nothing Then
                    cboMth.SelectedIndex = CType(vstrVals(0, 2), Integer) - 1
                    cboDate1.SelectedIndex = CType(vstrVals(0, 3), Integer) - 1
                End If

        End Select
        ' When the all month (index 12) is chosen, today's month stands in. The date is then moved
        ' forward by the type-specific rules below.
        If cboMth.SelectedIndex < 12 Then
            dtWork = clsShared.ConvertEn_US_ToDate((cboMth.SelectedIndex + 1).ToString & "/" & cboDate1.Text & "/" & cboYear.Text)
        Else
            dtWork = clsShared.ConvertEn_US_ToDate(Today.Month.ToString & "/" & cboDate1.Text & "/" & cboYear.Text)
        End If
        ' A date after today is kept for every type except the two weekday rules, which still have
        ' to find their weekday.
        If dtWork > Today() AndAlso strEventType <> "1-4 week day of month" AndAlso strEventType <> "a last week day" Then
            'the start date is already in the future
        ElseIf strEventType = "year" Then
            ' Example: on 10 June, a yearly event on 5 March gets 5 March of the current year,
            ' which has passed, so it becomes 5 March next year.
            If dtWork < Today Then dtWork = dtWork.AddYears(1)
        ElseIf strEventType = "2,3,4,etc. months" Then
            ' Steps forward by the period until the date is today or later. Example: a start of 15
            ' Jan, every 3 months, with today 1 May gives 15 Apr and then 15 Jul.
            Do Until dtWork >= Today()
                dtWork = dtWork.AddMonths(Val(txtNum.Text))
            Loop
        ElseIf strEventType = "1-4 week day of month" Then
            ' cboDate3 index 0 to 3 picks the first to fourth weekday by scanning from seven times
            ' that index past the 1st. Index 4 (Last) scans the month's final days instead.
            Dim intWkNum As Integer = cboDate3.SelectedIndex
            Dim blnDone As Boolean = False
            Dim dtMonth As Date
            If cboMth.SelectedIndex < 12 Then
                dtMonth = clsShared.ConvertEn_US_ToDate((cboMth.SelectedIndex + 1).ToString & "/1/" & cboYear.Text)
            Else
                dtMonth = clsShared.ConvertEn_US_ToDate(Today.Month.ToString & "/1/" & cboYear.Text)
            End If

            Do Until blnDone
                Dim intExtra As Integer = 0 'Use for last day # in the month
                Dim intFirst As Integer
                Dim intLast As Integer
                If cboDate3.SelectedIndex = 4 Then
                    ' For Last, the window is shifted by the month length mod 7. Example: a 31-day
                    ' month gives 3, so offsets 24 to 31 are scanned, and the first hit lies on
                    ' days 25 to 31.
                    intExtra = Date.DaysInMonth(dtMonth.Year, dtMonth.Month) Mod 7
                    intWkNum = 3
                End If
                intFirst = intWkNum * 7 + intExtra
                intLast = (intWkNum + 1) * 7 + intExtra
                ' The window spans eight days, so it holds every weekday, and the first match
                ' wins. Example: the first Monday scans offsets 0 to 7, days 1 to 8.
                For i As Integer = intFirst To intLast
                    If dtMonth.AddDays(i).DayOfWeek = cboWeek.SelectedIndex Then
                        dtMonth = dtMonth.AddDays(i)
                        Exit For
                    End If
                Next
                ' A past result moves to the 1st of the next month for all, or of the same month a
                ' year later for a chosen month, and the search runs again.
                If dtMonth < Today Then
                    If cboMth.SelectedIndex < 12 Then
                        dtMonth = dtMonth.AddYears(1) 'if user selected a month it is always a year from the previous occurance
                    Else
                        dtMonth = dtMonth.AddMonths(1) 'if user selected all then it is a repeat every month
                    End If
                    dtMonth = clsShared.ConvertEn_US_ToDate(dtMonth.Month & "/1/" & dtMonth.Year)
                Else
                    blnDone = True
                    dtWork = dtMonth
                End If
            Loop
        ElseIf strEventType = "a last week day" Then
            'Back up from the selected date to the desired week day - a year later if that day has passed
            Dim dtWorkTry As Date = dtWork
            Dim blnDone As Boolean = False

            Do Until blnDone
                ' Looks back from the date itself up to seven days for the chosen weekday. If that
                ' day has passed, the next pass starts from the found day one year later.
                For i As Integer = 0 To -7 Step -1
                    If dtWorkTry.AddDays(i).DayOfWeek = cboWeek.SelectedIndex Then
                        dtWorkTry = dtWorkTry.AddDays(i)
                        If dtWorkTry >= Today Then
                            dtWork = dtWorkTry
                            blnDone = True
                        Else
                            dtWorkTry = dtWorkTry.AddYears(1)
                        End If
                        Exit For
                    End If
                Next
            Loop
        ElseIf strEventType = "month" Then
            ' A monthly day already past in this month moves to next month.
            If dtWork < Today Then dtWork = dtWork.AddMonths(1)
        ElseIf strEventType = "2,3,4,etc. weeks" Then
            Do Until dtWork >= Today
                ' Steps by the period in weeks. Example: txtNum 2 adds 14 days each pass until the
                ' date is today or later.
                dtWork = dtWork.AddDays(CInt(Val(txtNum.Text)) * 7)
            Loop
        ElseIf strEventType = "week" Then
            ' Exactly one of the seven days starting today has the chosen weekday, and today
            ' itself counts.
            For i As Integer = 0 To 6
                If Today.AddDays(i).DayOfWeek = cboWeek.SelectedIndex Then
                    dtWork = Today.AddDays(i)
                End If
            Next
        ElseIf strEventType = "day for a period" Then
            dtWork = Today
        ElseIf strEventType = "2,3,4,etc. days" Then
            Do Until dtWork >= Today
                dtWork = dtWork.AddDays(CInt(Val(txtNum.Text)))
            Loop
        ElseIf strEventType = "once only" Then
            dtWork = Today
        End If
        ' The main form is told only after the form is shown, and only when the offset differs
        ' from the last one sent.
        If mblnDoList Then
            Dim intDiff As Integer = dtWork.Subtract(Today).Days
            If mintDayDiff <> intDiff Then
                mintDayDiff = intDiff
                clsShared.EventForm.DoList(mintDayDiff)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Must mirror CheckForChanges piece for piece. It runs after a record is loaded or saved, so
    ''' the current controls become the unchanged state.
    ''' </summary>
    Private Sub SetSaveValues()
        'This code sets the new value to compare with future changes
        Dim strEventType As String = cboEvType.Text
        mstrCtlValues = txtEvent.Text & strEventType
        If Len(mstrCtlValues) > 0 Then
            If chkStartTime.Checked Then
                mstrCtlValues = mstrCtlValues & chkStartTime.CheckState.ToString() & cboHour.Text & cboMin.Text & cboAmPm.Text
            End If
            If strEventType <> "day" AndAlso strEventType <> "week" AndAlso strEventType <> "month" AndAlso strEventType <> "1-4 week day of month" Then
                If strEventType = "year" OrElse strEventType = "a last week day" Then
                    mstrCtlValues = mstrCtlValues & cboMth.Text & cboDate1.Text
                Else
                    mstrCtlValues = mstrCtlValues & cboMth.Text & cboDate1.Text & cboYear.Text
                End If
            End If
            Select Case strEventType
                Case "2,3,4,etc. days", "day for a period", "2,3,4,etc. months"
                    mstrCtlValues = mstrCtlValues & txtNum.Text
                Case "week"
                    mstrCtlValues = mstrCtlValues & cboWeek.SelectedIndex + 1
                Case "2,3,4,etc. weeks"
                    mstrCtlValues = mstrCtlValues & txtNum.Text
                    mstrCtlValues = mstrCtlValues & cboWeek.SelectedIndex + 1
                Case "month"
                    mstrCtlValues = mstrCtlValues & cboDate2.Text
                Case "1-4 week day of month"
                    mstrCtlValues = mstrCtlValues & cboMth.Text
                    mstrCtlValues = mstrCtlValues & cboDate3.SelectedIndex + 1
                    mstrCtlValues = mstrCtlValues & cboWeek.SelectedIndex + 1
                Case "a last week day"
                    mstrCtlValues = mstrCtlValues & cboWeek.SelectedIndex + 1
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Loads the selected event once the form is visible. mblnDoList is set afterwards, so this
    ''' first load does not call the main form's DoList.
    ''' </summary>
    Private Sub frmEditEvents_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        DoSelection()
        mblnDoList = True
    End Sub

    Private Sub frmEditEvents_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' SavePrompt returns False only when the user chose to save and a check failed, and that
        ' cancels the close.
        e.Cancel = Not SavePrompt()
        ' When the owner is closing, the result is passed to it through gblnCantClose instead of
        ' restoring the main form.
        If e.CloseReason = CloseReason.FormOwnerClosing Then
            clsShared.EventForm.gblnCantClose = e.Cancel
        ElseIf Not e.Cancel Then
            ' Reloads the selected event from the database, dropping unsaved edits, then resets
            ' the main form's button, menu and list.
            DoSelection()
            clsShared.EventForm.cmdEdit.Text = "&Events..."
            clsShared.EventForm.EventsToolStripMenuItem.Enabled = True
            If clsShared.EventForm.WindowState = FormWindowState.Normal Then clsShared.EventForm.DoList(0)
        End If
    End Sub

    Private Sub frmEditEvents_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Handlers stay quiet until here because gblnIsAutoClick starts True, and InitializeCtls
        ' then fills the combos.
        gblnIsAutoClick = False
        cmdMin.Visible = False
        clsShared.SetTheme(Me)
        InitializeCtls()
    End Sub


    ''' <summary>
    ''' In the ice blue theme each button's colors follow its enabled state. The sender is always
    ''' one of the six listed buttons.
    ''' </summary>
    Private Sub Buttons_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddNew.EnabledChanged, cmdCancel.EnabledChanged, cmdEdit.EnabledChanged, cmdRemove.EnabledChanged, cmdRepeat.EnabledChanged, cmdSave.EnabledChanged
        If clsShared.gblnIceBlue Then
            Dim cmd As Button
            cmd = sender
            If cmd.Enabled Then
                cmd.BackColor = Color.AliceBlue
                cmd.ForeColor = Color.Navy
            Else
                cmd.BackColor = Color.WhiteSmoke
                cmd.ForeColor = Color.Gray
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs for code and user changes alike. A user change of type first loads default values; then
    ''' every optional control is hidden and reset, and the Select shows and positions only those
    ''' the type uses.
    ''' </summary>
    Private Sub cboEvType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboEvType.SelectedIndexChanged
        If mstrEventType <> cboEvType.Text AndAlso Not gblnIsAutoClick Then
            ' SetCtlsValues runs before mstrEventType is updated and reads the new type from
            ' cboEvType.Text.
            SetCtlsValues(Nothing)
            cmdSave.Enabled = CheckForChanges()
        End If
        mstrEventType = cboEvType.Text
        chkStartTime.Visible = False
        ' Because this unchecks the box, the type must be set before SetCtlsValues restores the
        ' box from the stored time, as DoSelection does.
        chkStartTime.Checked = False
        cboHour.Visible = False
        lblColon.Visible = False
        cboMin.Visible = False
        cboAmPm.Visible = False
        lblDate.Visible = False
        cboMth.Visible = False
        ' The all entry belongs only to the 1-4 week day of month type, and removing it first
        ' keeps it from being added twice.
        cboMth.Items.Remove("all")
        lblDays.Left = 287
        cboDate1.Visible = False
        cboYear.Visible = False
        lblCal.Visible = False
        lblDayNum.Visible = False
        txtNum.Visible = False
        lblDays.Visible = False
        cboWeek.Visible = False
        cboWeek.Enabled = True
        cboDate2.Visible = False
        cboDate3.Visible = False

        Select Case mstrEventType
            Case "day"
                lblEventType.Text = "The event above occurs every"
                chkStartTime.Top = 3
                cboHour.Top = 1
                lblColon.Top = 4
                cboMin.Top = 1
                cboAmPm.Top = 1
                chkStartTime.Visible = True
            Case "2,3,4,etc. days", "day for a period"
                lblEventType.Text = "The event above occurs every"
                chkStartTime.Top = 63
                cboHour.Top = 61
                lblColon.Top = 64
                cboMin.Top = 61
                cboAmPm.Top = 61
                lblDate.Top = 5
                cboMth.Top = 1
                cboDate1.Top = 1
                cboYear.Top = 1
                lblCal.Top = 4
                lblDayNum.Top = 35
                txtNum.Top = 32
                lblDays.Top = 35
                lblDate.Text = "and starts on"
                If mstrEventType = "2,3,4,etc. days" Then
                    lblDayNum.Text = "and happens every"
                    lblDays.Text = "days from then on"
                Else
                    lblDayNum.Text = "and continues for"
                    lblDays.Text = "days"
                End If

                lblDate.Visible = True
                cboMth.Visible = True
                cboDate1.Visible = True
                cboYear.Visible = True
                lblCal.Visible = True
                lblDayNum.Visible = True
                txtNum.Visible = True
                lblDays.Visible = True
                chkStartTime.Visible = True
            Case "week"
                lblEventType.Text = "The event above occurs every"
                cboWeek.Top = 1
                cboWeek.Left = 244
                lblDate.Text = "on"
                chkStartTime.Top = 33
                cboHour.Top = 31
                lblColon.Top = 34
                cboMin.Top = 31
                cboAmPm.Top = 31
                lblDate.Top = 5
                lblDate.Visible = True
                cboWeek.Visible = True
                chkStartTime.Visible = True
            Case "2,3,4,etc. weeks"
                lblEventType.Text = "The event above occurs every"
                ' The weekday follows the start date through DoDates, so the user cannot pick it.
                cboWeek.Enabled = False
                cboWeek.Top = 1
                cboWeek.Left = 244
                chkStartTime.Top = 93
                cboHour.Top = 91
                lblColon.Top = 94
                cboMin.Top = 91
                cboAmPm.Top = 91
                lblDate.Top = 5
                cboMth.Top = 31
                cboDate1.Top = 31
                cboYear.Top = 31
                lblCal.Top = 34
                lblDayNum.Top = 65
                txtNum.Top = 62
                lblDays.Top = 65
                lblDate.Text = "and starts on"
                lblDayNum.Text = "and happens every"
                lblDays.Text = "weeks from then on"
                lblDate.Visible = True
                cboMth.Visible = True
                cboDate1.Visible = True
                cboYear.Visible = True
                lblCal.Visible = True
                lblDayNum.Visible = True
                txtNum.Visible = True
                lblDays.Visible = True
                cboWeek.Visible = True
                chkStartTime.Visible = True
            Case "month"
                lblEventType.Text = "The event above occurs every"
                chkStartTime.Top = 33
                cboHour.Top = 31
                lblColon.Top = 34
                cboMin.Top = 31
                cboAmPm.Top = 31
                cboDate2.Top = 1
                lblDate.Top = 5
                lblDays.Top = 5
                lblDate.Text = "on day"
                lblDays.Text = "31 is ok for last day"
                lblDate.Visible = True
                lblDays.Visible = True
                cboDate2.Visible = True
                chkStartTime.Visible = True
            Case "1-4 week day of month"
                ' Adds all at index 12. DoSave stores it as 13, and the date code treats it as
                ' every month.
                cboMth.Items.Add("all")
                lblEventType.Text = "The event above occurs every"
                cboWeek.Top = 1
                cboWeek.Left = 321
                cboMth.Top = 31
                chkStartTime.Top = 63
                cboHour.Top = 61
                lblColon.Top = 64
                cboMin.Top = 61
                cboAmPm.Top = 61
                lblDate.Top = 5
                lblDayNum.Top = 35
                lblDays.Top = 35
                lblDays.Left = 302
                lblDate.Text = "on the"
                lblDayNum.Text = "of"
                lblDays.Text = "months"
                cboDate3.Enabled = True
                cboDate3.Visible = True
                cboMth.Visible = True
                lblDate.Visible = True
                lblDayNum.Visible = True
                cboWeek.Visible = True
                chkStartTime.Visible = True
            Case "a last week day"
                lblEventType.Text = "The event above occurs on"
                cboWeek.Top = 1
                cboWeek.Left = 321
                cboMth.Top = 31
                cboDate1.Top = 31
                chkStartTime.Top = 63
                cboHour.Top = 61
                lblColon.Top = 64
                cboMin.Top = 61
                cboAmPm.Top = 61
                lblDate.Top = 5
                lblDayNum.Top = 35
                lblDate.Text = "the"
                lblDayNum.Text = "before"
                ' The week position is fixed to Last, index 4, and shown disabled.
                cboDate3.Enabled = False
                cboDate3.Visible = True
                cboDate3.SelectedIndex = 4
                cboMth.Visible = True
                cboDate1.Visible = True
                lblDate.Visible = True
                lblDayNum.Visible = True
                cboWeek.Visible = True
                chkStartTime.Visible = True
            Case "2,3,4,etc. months"
                lblEventType.Text = "The event above occurs every"
                chkStartTime.Top = 63
                cboHour.Top = 61
                lblColon.Top = 64
                cboMin.Top = 61
                cboAmPm.Top = 61
                lblDate.Top = 5
                cboMth.Top = 1
                cboDate1.Top = 1
                cboYear.Top = 1
                lblCal.Top = 4
                lblDayNum.Top = 35
                txtNum.Top = 32
                lblDays.Top = 35
                lblDate.Text = "and starts on"
                lblDayNum.Text = "and happens every"
                lblDays.Text = "months from then on"
                lblDate.Visible = True
                cboMth.Visible = True
                cboDate1.Visible = True
                cboYear.Visible = True
                lblCal.Visible = True
                lblDayNum.Visible = True
                txtNum.Visible = True
                lblDays.Visible = True
                chkStartTime.Visible = True
            Case "year"
                lblEventType.Text = "The event above occurs every"
                chkStartTime.Top = 33
                cboHour.Top = 31
                lblColon.Top = 34
                cboMin.Top = 31
                cboAmPm.Top = 31
                lblDate.Top = 5
                cboMth.Top = 1
                cboDate1.Top = 1
                lblDate.Text = "on"
                lblDate.Visible = True
                cboMth.Visible = True
                cboDate1.Visible = True
                chkStartTime.Visible = True
            Case "once only"
                lblEventType.Text = "The event above occurs"
                chkStartTime.Top = 33
                cboHour.Top = 31
                lblColon.Top = 34
                cboMin.Top = 31
                cboAmPm.Top = 31
                lblDate.Top = 5
                cboMth.Top = 1
                cboDate1.Top = 1
                cboYear.Top = 1
                lblCal.Top = 4
                lblDate.Text = "on"
                lblDate.Visible = True
                cboMth.Visible = True
                cboDate1.Visible = True
                cboYear.Visible = True
                lblCal.Visible = True
                chkStartTime.Visible = True
        End Select
    End Sub

    Private Sub cmdAddNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddNew.Click
        ' Starts a blank entry through ClearCtls.
        ClearCtls()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Reloads the selected event and drops the edits. If Add New left nothing selected, the
        ' last loaded index is selected again, and that raises the list handler, which loads it.
        DoSelection()
        If lstSel.SelectedIndex < 0 AndAlso mintSelIdx >= 0 Then lstSel.SelectedIndex = mintSelIdx
    End Sub

    Private Sub cmdRepeat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRepeat.Click
        ' Copies the shown event: adding mode with an empty baseline, so the unchanged fields
        ' already count as a change and Save inserts a new record.
        mblnIsAdding = True
        mblnIsEditing = False
        mstrCtlValues = ""
        EnableDisableCtls()
        txtEvent.Focus()    'Set focus to description first
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        ' Editing keeps the loaded baseline, so Save turns on only after a change, and DoSave then
        ' updates the record keyed by mstrSelVal.
        mblnIsAdding = False
        mblnIsEditing = True
        EnableDisableCtls()
        txtEvent.Focus()    'Set focus to description first
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        'This code saves a recurring event to the database
        Dim blnIsValid As Boolean = True
        If Len(txtEvent.Text) = 0 Then
            blnIsValid = False
            MsgBox("Please enter a description of the event")
            txtEvent.Focus()
        ElseIf cboEvType.SelectedIndex < 0 Then
            blnIsValid = False
            MsgBox("Please select an event type")
            cboEvType.Focus()
        ElseIf CInt(Val(txtNum.Text)) < 2 Then
            If cboEvType.Text = "day for a period" Then
                blnIsValid = False
                MsgBox("This event occurs for a period of two or more days." & vbCrLf & "There are event selections for a particular day if that is desired.")
            Else
                Dim strEvent As String = "periods"
                If cboEvType.Text = "2,3,4,etc. days" Then
                    blnIsValid = False
                    strEvent = "day"
                ElseIf cboEvType.Text = "2,3,4,etc. weeks" Then
                    blnIsValid = False
                    strEvent = "week"
                ElseIf cboEvType.Text = "2,3,4,etc. months" Then
                    blnIsValid = False
                    strEvent = "month"
                End If
                If Not blnIsValid Then MsgBox("This event occurs once every 2, 3, or 4 " & strEvent & "s and so on." & vbCrLf & "There is an event selection for every " & strEvent & " if that is desired.")
            End If
            txtNum.Text = "2"
            txtNum.Focus()
        End If
        If blnIsValid Then DoSave()
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        'Do a little pre-screening before removing
        If lstSel.Items.Count <= 1 Then
            MsgBox("You should keep at least one item in this list. You can either ""Edit This Event"" to change it or remove this data totally by using the ""Edit - Remove Selected Name"" menu on the ""Week of"" form")
            Exit Sub
        End If
        ' The prompt shows at most 50 characters plus ..., while the log gets the full text.
        Dim strDesc As String = txtEvent.Text
        If Len(strDesc) > 50 Then
            strDesc = strDesc.Substring(0, 50) & "..."
        End If
        Dim udtAns As MsgBoxResult
        udtAns = MsgBox("Delete " & strDesc & "?", vbYesNo)
        If udtAns = MsgBoxResult.Yes Then
            clsShared.Log("Deleted " & txtEvent.Text, False)
            ' Removes by the ID held as the list value, then rebuilds the list, which keeps the
            ' same index if it still exists.
            clsXMLDataBase.RemoveNode("Recurring", lstSel.SelectedValue.ToString, False)
            DoFillSel()
        End If
    End Sub

    Private Sub chkStartTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStartTime.CheckedChanged
        ' Shows the time combos with the box and moves it left to make room. The unchecked
        ' position matches InitializeCtls.
        Dim blnIsVis As Boolean = chkStartTime.Checked
        cboHour.Visible = blnIsVis
        cboMin.Visible = blnIsVis
        cboAmPm.Visible = blnIsVis
        lblColon.Visible = blnIsVis
        If blnIsVis Then
            chkStartTime.Left = 86
            chkStartTime.Text = "and I need to be notified at"

        Else
            chkStartTime.Left = 244
            chkStartTime.Text = "and I need to be notified"
        End If
        If Not gblnIsAutoClick Then cmdSave.Enabled = CheckForChanges()
    End Sub

    ''' <summary>
    ''' Opens frmCal on the date in the combos, after clamping the day to the month length, or on
    ''' today when all is chosen. On OK the combos are written back, which raises Dates_Changed and
    ''' so DoDates unless the list is being refilled.
    ''' </summary>
    Private Sub lblCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCal.Click
        Dim dtWork As Date
        Dim frm As New frmCal
        If cboMth.SelectedIndex < 12 Then
            If cboDate1.SelectedIndex + 1 > Date.DaysInMonth(CType(cboYear.Text, Integer), cboMth.SelectedIndex + 1) Then
                cboDate1.SelectedIndex = Date.DaysInMonth(CType(cboYear.Text, Integer), cboMth.SelectedIndex + 1) - 1
            End If
            Dim strInp As String = (cboMth.SelectedIndex + 1).ToString & "/" & cboDate1.Text & "/" & cboYear.Text
            dtWork = clsShared.ConvertEn_US_ToDate(strInp)
        Else
            dtWork = Today.Date
        End If
        frm.StartDate = dtWork
        frm.ShowDialog(Me)
        If frm.DialogResult = Windows.Forms.DialogResult.OK Then
            dtWork = frm.StartDate
            cboMth.SelectedIndex = dtWork.Month - 1
            cboDate1.Text = dtWork.Day.ToString
            cboYear.Text = dtWork.Year.ToString
        End If
        frm.Dispose()
    End Sub

    Private Sub lstSel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSel.SelectedIndexChanged
        ' Ignored while code changes the selection. Otherwise SavePrompt is offered for the event
        ' being left. If the user wanted to save but a check failed, the old selection is put back
        ' with mblnIsStarting raised, so the re-raised event skips the prompt.
        If gblnIsAutoClick Then Exit Sub
        Dim objClicked As Object = If(lstSel.SelectedIndex < 0, Nothing, lstSel.SelectedValue)
        If Not mblnIsStarting AndAlso Not SavePrompt() Then
            mblnIsStarting = True
            If mblnIsAdding Then
                clsShared.ClearSelection(lstSel, AddressOf lstSel_SelectedIndexChanged)
            Else
                lstSel.SelectedIndex = mintSelIdx
            End If
            mblnIsStarting = False
            Exit Sub
        End If
        ' Saving selects the saved event, so the clicked one is selected again.
        gblnIsAutoClick = True
        If objClicked IsNot Nothing Then lstSel.SelectedValue = objClicked
        gblnIsAutoClick = False
        ' Picking the same event again only rechecks the dates. When the type combo still shows
        ' the last handled type, its handler runs directly, so the layout is reset even if the
        ' next event has the same type and setting cboEvType.Text raises no change.
        If Not mblnIsStarting And mintSelIdx = lstSel.SelectedIndex Then
            DoDates()
        ElseIf mstrEventType = cboEvType.Text Then
            cboEvType_SelectedIndexChanged(sender, e)
        End If
        DoSelection()
    End Sub

    Private Sub Dates_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboYear.SelectedIndexChanged, cboMth.SelectedIndexChanged, cboDate3.SelectedIndexChanged, cboDate2.SelectedIndexChanged, cboDate1.SelectedIndexChanged, cboWeek.SelectedIndexChanged
        ' Ignored while the list is being filled or a selection reverted.
        If mblnIsStarting Then Exit Sub
        DoDates()
    End Sub

    Private Sub Times_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboHour.SelectedIndexChanged, cboMin.SelectedIndexChanged, cboAmPm.SelectedIndexChanged
        ' Re-evaluates Save for user time changes only.
        If Not gblnIsAutoClick Then cmdSave.Enabled = CheckForChanges()
    End Sub

    Private Sub txtEvent_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEvent.TextChanged
        ' An empty description leaves Save as it is.
        If Len(txtEvent.Text) > 0 AndAlso Not gblnIsAutoClick Then
            cmdSave.Enabled = CheckForChanges()
        End If
    End Sub

    Private Sub txtNum_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNum.Leave
        ' Rejects periods below 2 with the same messages as cmdSave_Click, then puts 2 back and
        ' keeps the focus in the box. Non-numeric text counts as 0 through Val.
        If CInt(Val(txtNum.Text)) < 2 Then
            If cboEvType.Text = "day for a period" Then
                MsgBox("This event occurs for a period of two or more days." & vbCrLf & "There are event selections for a particular day if that is desired.")
            Else
                Dim strEvent As String = "periods"
                If cboEvType.Text = "2,3,4,etc. days" Then
                    strEvent = "day"
                ElseIf cboEvType.Text = "2,3,4,etc. weeks" Then
                    strEvent = "week"
                ElseIf cboEvType.Text = "2,3,4,etc. months" Then
                    strEvent = "month"
                End If
                MsgBox("This event occurs once every 2, 3, or 4 " & strEvent & "s and so on." & vbCrLf & "There is an event selection for every " & strEvent & " if that is desired.")
            End If
            txtNum.Text = "2"
            txtNum.Focus()
        End If
    End Sub

    Private Sub txtNum_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNum.TextChanged
        ' Keeps only the digits before the first non-digit, since Val of a single non-digit
        ' character is 0 and that character is not 0. Example: 12a3 becomes 12 with the caret at
        ' the end, and that assignment raises this handler again, which then finds only digits.
        If Len(txtNum.Text) > 0 Then
            Dim strWork As String = String.Empty
            Dim strTemp As String = txtNum.Text
            For i As Integer = 0 To Len(strTemp) - 1
                If CInt(Val(strTemp.Substring(i, 1))) = 0 AndAlso strTemp.Substring(i, 1) <> "0" Then
                    txtNum.Text = strWork
                    txtNum.SelectionStart = Len(txtNum.Text)
                    Exit Sub
                Else
                    strWork = strWork & strTemp.Substring(i, 1)
                End If
            Next
            If Not gblnIsAutoClick Then cmdSave.Enabled = CheckForChanges()
        End If
    End Sub

    Private Sub txtSearch_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        'This procedure searches the available names as typed into the textbox
        If gblnIsAutoClick Then Exit Sub
        If lstSel.Items.Count() < 1 Then Exit Sub
        gblnIsAutoClick = True
        Dim intPos As Integer
        For i As Integer = 0 To lstSel.Items.Count() - 1
            lstSel.SelectedIndex = i
            intPos = lstSel.Text.IndexOf(txtSearch.Text, StringComparison.OrdinalIgnoreCase)
            If intPos >= 0 Then
                DoSelection()
                Exit Sub
            End If
        Next
        gblnIsAutoClick = False
        lstSel.SelectedIndex = 0
    End Sub

    Public Sub ClearCtls()
        'This routine clears the selection and readies the form for a new event
        clsShared.ClearSelection(lstSel, AddressOf lstSel_SelectedIndexChanged)
        mblnIsAdding = True
        mblnIsEditing = False
        mstrCtlValues = ""
        EnableDisableCtls()
        txtEvent.Focus()    'Set focus to description first
    End Sub

    Private Sub DoSelection()
        'This event runs when a user selects a particular event to edit from the list
        'It sets the controls on the form so the user can view this existing event,
        'start a new one, or remove this event from the database

        If lstSel.SelectedIndex < 0 Then
            cmdRemove.Enabled = False
            If Not mblnIsStarting Then
                txtEvent.Text = String.Empty
                cboEvType.SelectedIndex = -1
            End If
        Else
            ' Columns come back in this field order, and SetCtlsValues reads them by position.
            Dim vstrVals(,) As String = clsXMLDataBase.SelectQuery("Recurring", "ID", lstSel.SelectedValue.ToString, _
                "Description,Occurs,Month1,Date1,Year1,DayNum,Period,Time")
            ' The flag keeps the change handlers from touching Save, and the type handler from
            ' loading defaults, while the record fills the controls.
            gblnIsAutoClick = True
            If Not vstrVals Is Nothing Then
                txtEvent.Text = vstrVals(0, 0)
                cboEvType.Text = vstrVals(0, 1)
            End If
            If Not mblnIsStarting Then
                mblnIsAdding = False
                mblnIsEditing = False
            End If
            ' The index lets cmdCancel_Click and lstSel_SelectedIndexChanged go back. The ID is
            ' the key DoSave updates.
            mintSelIdx = lstSel.SelectedIndex
            mstrSelVal = lstSel.SelectedValue
            SetCtlsValues(vstrVals)
            gblnIsAutoClick = False
            ' The baseline is taken only after every control is filled, so the loaded event reads
            ' as unchanged.
            SetSaveValues()
            EnableDisableCtls()
        End If
    End Sub

    'doFillSel - Data has been changed - reposition list to display new sort order
    Public Sub DoFillSel()
        ' Reads every ID and description, shortens the descriptions as DoSave does and sorts by
        ' the shortened text. Array.Sort with two arrays moves each ID along with its description.
        ' A Nothing result returns early and leaves the list as it is.
        Dim strvRecs(,) As String
        strvRecs = clsXMLDataBase.SelectAllQuery("Recurring", "ID,Description")
        If strvRecs Is Nothing Then Exit Sub
        Dim intSelIdx As Integer

        Dim strF(strvRecs.GetUpperBound(0)) As String
        Dim strV(strvRecs.GetUpperBound(0)) As String
        For i As Integer = 0 To UBound(strvRecs, 1)
            strvRecs(i, 1) = Replace(strvRecs(i, 1), vbCrLf, " ")
            If Len(strvRecs(i, 1)) > 25 Then
                Dim strT As String
                strT = strvRecs(i, 1).Substring(0, 25)
                If strT.LastIndexOf(" ") > 15 Then
                    strF(i) = strT.Substring(0, strT.LastIndexOf(" ")) & "..."
                Else
                    strF(i) = strT.Substring(0, 22) & "..."
                End If
            Else
                strF(i) = strvRecs(i, 1)
            End If
            strV(i) = strvRecs(i, 0)
        Next
        Array.Sort(strF, strV)
        Dim alstEvents As New ArrayList
        For i As Integer = 0 To UBound(strvRecs, 1)
            alstEvents.Add(New clsRecurringEvent(strF(i), strV(i)))
        Next
        ' Stays True while the list is rebound, so Dates_Changed and the list handler's save
        ' prompt are skipped.
        mblnIsStarting = True
        intSelIdx = lstSel.SelectedIndex
        lstSel.ValueMember = "EventID"
        lstSel.DisplayMember = "EventDesc"
        lstSel.DataSource = alstEvents
        ' The old position is selected again if it still exists, not the old event, so after a
        ' sort another event may sit there.
        If intSelIdx >= 0 AndAlso intSelIdx < lstSel.Items.Count Then lstSel.SelectedIndex = intSelIdx
        mblnIsStarting = False
    End Sub

    ''' <summary>
    ''' Returns True when nothing changed, the user declined, or the save went through. It returns
    ''' False only when the user chose to save and a check failed, so callers keep the form or
    ''' selection as it is.
    ''' </summary>
    Public Function SavePrompt() As Boolean
        'This code checks for unsaved changes and alerts the user that they should save their changes
        If CheckForChanges() Then
            If clsShared.EventForm.WindowState = FormWindowState.Minimized Then
                'added to solve a minimized/not saved and reopen problem
                clsShared.EventForm.Visible = True
                clsShared.EventForm.WindowState = FormWindowState.Normal
            End If
            If MsgBox("Save Recurring Event Changes", vbYesNo) = MsgBoxResult.Yes Then
                'code to save to datafile
                If Len(txtEvent.Text) = 0 Then
                    MsgBox("Please enter a description of the event")
                    txtEvent.Focus()
                    Return False
                ElseIf cboEvType.SelectedIndex < 0 Then
                    MsgBox("Please select an event type")
                    cboEvType.Focus()
                    Return False
                ElseIf CInt(Val(txtNum.Text)) < 2 Then
                    If cboEvType.Text = "day for a period" Then
                        MsgBox("This event occurs for a period of two or more days." & vbCrLf & "There are event selections for a particular day if that is desired.")
                        txtNum.Text = "2"
                        txtNum.Focus()
                        Return False
                    Else
                        Dim strEvent As String = "periods"
                        If cboEvType.Text = "2,3,4,etc. days" Then
                            strEvent = "day"
                        ElseIf cboEvType.Text = "2,3,4,etc. weeks" Then
                            strEvent = "week"
                        ElseIf cboEvType.Text = "2,3,4,etc. months" Then
                            strEvent = "month"
                        End If
                        ' Other types pass this check, since DoSave writes no period for them.
                        If strEvent <> "periods" Then
                            MsgBox("This event occurs once every 2, 3, or 4 " & strEvent & "s and so on." & vbCrLf & "There is an event selection for every " & strEvent & " if that is desired.")
                            txtNum.Text = "2"
                            txtNum.Focus()
                            Return False
                        End If
                    End If
                End If
                DoSave()
            Else
                ' Declining drops the mode but leaves the edited values in the controls until the
                ' next load.
                mblnIsAdding = False
                mblnIsEditing = False
            End If
        End If
        Return True
    End Function

End Class
