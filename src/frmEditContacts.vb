' A Windows Forms editor for contact records kept in an XML store: a list box of contacts drives
' the detail fields below it, and the add, repeat, edit, save, cancel and remove buttons move the
' form between browsing, adding and editing. Two flags hold the mode, and EnableDisableCtls turns
' controls on or off from them. mstrCtlValues is a snapshot of the fields that CheckForChanges
' compares against, which decides whether Save is offered and whether leaving a contact prompts.
' gblnIsAutoClick marks selection and field changes made by code, so the handlers skip prompts and
' change checks while it is set. Saving refills the list, reselects the saved contact by its
' display text, and calls the event form's DoList.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

Public Class frmEditContacts

#Region " Private Members ... "

	''' <summary>
	''' Editing and adding are meant to be exclusive; when both are False the form is only browsing.
	''' </summary>
	Private mblnIsEditing As Boolean = False
	Private mblnIsAdding As Boolean = False
	''' <summary>
	''' While True, DoSelection keeps the fields as they are when nothing is selected, and the list
	''' handler skips the save prompt. It starts True so the first load does not prompt.
	''' </summary>
	Private mblnIsStarting As Boolean = True
	Private mstrCtlValues As String = String.Empty
	''' <summary>
	''' ID of the contact last loaded; DoSave passes it as the key for updates.
	''' </summary>
	Private mstrSelVal As String = String.Empty
	''' <summary>
	''' Index of the contact last loaded; cancel and a failed save prompt go back to it.
	''' </summary>
	Private mintSelIdx As Integer = 0
	''' <summary>
	''' Set True by DoFillSel when the config item SortFname is "True". While False, names are shown
	''' surname first.
	''' </summary>
	Private mblnSortFname As Boolean = False
	Public gblnIsAutoClick As Boolean = False

	''' <summary>
	''' Compares the same field concatenation that SetSaveValues stores, so both must list the
	''' fields in the same order.
	''' </summary>
	Private Function CheckForChanges () As Boolean

		Dim strTmp As String = txtName.Text & txtAddress.Text & txtContact.Text _
		 & txtRelation.Text & cboMth.Text & cboDate.Text
		Return Not (strTmp = mstrCtlValues)

	End Function

	Private Sub DoSave ()

		Dim strRet As String
		Dim strFlds As String = "Name,Address,Contact,Connection,Birthday"
		' The fields are joined with vbCtrlA in the order of strFlds. The birthday is the month
		' text directly followed by the day, e.g. "Mar" and "7" give "Mar7", which DoSelection
		' splits after three characters.
		Dim strVals As String = txtName.Text & vbCtrlA & txtAddress.Text _
						 & vbCtrlA & txtContact.Text & vbCtrlA & txtRelation.Text _
						 & vbCtrlA & cboMth.Text & cboDate.Text

		' With neither flag set, nothing is written, but the list is still refilled and reselected
		' below.
		If mblnIsEditing Then
			clsXMLDataBase.UpdateNode("Contact", mstrSelVal, strFlds, strVals)
		ElseIf mblnIsAdding Then
			clsXMLDataBase.InsertNode("Contact", strFlds, strVals)
		End If

		strRet = txtName.Text
		' Rebuilds the display text as DoFillSel does: "Mary Ann Smith" becomes "Smith Mary Ann".
		' A leading space (IndexOf 0) leaves the name unchanged.
		If Not mblnSortFname Then
			If strRet.IndexOf(" ") > 0 Then
				strRet = strRet.Substring(strRet.LastIndexOf(" ") + 1) & " " & strRet.Substring(0, strRet.LastIndexOf(" "))
			End If
		End If

		' Names over 30 characters are cut to 30, then back to the last space if there is one,
		' then "..." is added. This must match DoFillSel or the lookup below finds nothing.
		If Len(strRet) > 30 Then
			strRet = strRet.Substring(0, 30)
			strRet = strRet.Substring(0, If(strRet.LastIndexOf(" ") < 0, 30, strRet.LastIndexOf(" "))) & "..."
		End If

		DoFillSel()

		' Each item is selected by code with the flag set, so the list handler returns at once.
		' The first item whose text matches is loaded, so among duplicate names the first wins.
		gblnIsAutoClick = True

		For intCtr As Integer = 0 To lstSel.Items.Count - 1
			lstSel.SelectedIndex = intCtr
			If lstSel.Text = strRet Then
				DoSelection()
				Exit For
			End If
		Next

		gblnIsAutoClick = False

		clsShared.EventForm.DoList(0)


		mblnIsAdding = False
		mblnIsEditing = False

		' The snapshot is taken after the flags are cleared, so the saved values count as
		' unchanged and Save turns off.
		SetSaveValues()

		EnableDisableCtls()

	End Sub

	''' <summary>
	''' Loads the selected contact's fields from the store by ID. With nothing selected, it clears
	''' the fields unless mblnIsStarting is set.
	''' </summary>
	Private Sub DoSelection ()

		If lstSel.SelectedIndex < 0 Then
			cmdRemove.Enabled = False
			If mblnIsStarting Then
				Exit Sub
			End If
			txtName.Text = String.Empty
			txtAddress.Text = String.Empty
			txtContact.Text = String.Empty
			txtRelation.Text = String.Empty
			cboMth.SelectedIndex = 0

		Else

			Dim strArr(,) As String = clsXMLDataBase.SelectQuery("Contact", "ID", _
			 lstSel.SelectedValue.ToString, "Name,Address,Contact,Connection,Birthday")

			' Keeps the text and combo handlers from rechecking Save while fields are filled.
			gblnIsAutoClick = True
			If Not strArr Is Nothing Then
				txtName.Text = strArr(0, 0)
				txtAddress.Text = strArr(0, 1)
				txtContact.Text = strArr(0, 2)
				txtRelation.Text = strArr(0, 3)
				If Len(strArr(0, 4)) > 0 Then
					' Setting the month first fires its handler, which refills the day list; only
					' then can the day text be set.
					cboMth.Text = strArr(0, 4).Substring(0, 3)
					cboDate.Text = strArr(0, 4).Substring(3)
				Else
					cboMth.SelectedIndex = 0
				End If
			End If

			' During startup the mode flags are left as they are.
			If Not mblnIsStarting Then
				mblnIsAdding = False
				mblnIsEditing = False
			End If
			mintSelIdx = lstSel.SelectedIndex
			mstrSelVal = lstSel.SelectedValue
			gblnIsAutoClick = False

			' Snapshot after loading, so the loaded values count as unchanged.
			SetSaveValues()
			EnableDisableCtls()

		End If

	End Sub

	Private Sub EnableDisableCtls ()

		' Non-button controls in the data panel are usable only while adding or editing.
		For Each ctl As System.Windows.Forms.Control In pnlData.Controls
			If Not TypeOf ctl Is Button Then
				ctl.Enabled = mblnIsEditing Or mblnIsAdding
			End If
		Next

		cmdAddNew.Enabled = Not mblnIsAdding And Not mblnIsEditing
		cmdRepeat.Enabled = lstSel.SelectedIndex >= 0 And Not mblnIsAdding And Not mblnIsEditing
		cmdEdit.Enabled = lstSel.SelectedIndex >= 0 And Not mblnIsEditing And Not mblnIsAdding
		cmdRemove.Enabled = lstSel.SelectedIndex >= 0
		' Cancel needs a list item to go back to.
		cmdCancel.Enabled = (mblnIsEditing Or mblnIsAdding) And lstSel.Items.Count > 0

		txtSearch.Enabled = lstSel.Items.Count > 1
		lblSearch.Enabled = lstSel.Items.Count > 1

		' While code is changing fields, the Save state is left as it is.
		If Not gblnIsAutoClick Then
			cmdSave.Enabled = (mblnIsEditing Or mblnIsAdding) And CheckForChanges ()
		End If

	End Sub

	''' <summary>
	''' Returns False only when the user chooses to save but the name is empty, so the caller stays.
	''' It returns True when nothing changed, the user declined, or the save ran.
	''' </summary>
	Private Function SavePrompt () As Boolean

		If CheckForChanges Then
			' The event form is restored from minimized before the message box is shown.
			If clsShared.EventForm.WindowState = FormWindowState.Minimized Then
				clsShared.EventForm.Visible = True
				clsShared.EventForm.WindowState = FormWindowState.Normal
			End If

			If MsgBox("Save Contact Changes", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
				If Len(txtName.Text) = 0 Then
					MsgBox("Please enter a Name")
					txtName.Focus()
					Return False
				End If
				DoSave()
			End If
		End If

		Return True

	End Function

	''' <summary>
	''' Builds the lines passed to the print job: six entries, or eight when a month other than
	''' "N/A" is picked. The vbCrLf prefixes put a blank line before each section.
	''' </summary>
	Private Function GetContactString() As String()
		Dim strArr(5) As String
		strArr(0) = txtName.Text
		strArr(1) = vbCrLf & txtAddress.Text
		strArr(2) = vbCrLf & "Contact & Additional Information:"
		strArr(3) = txtContact.Text
		strArr(4) = vbCrLf & "Relationship or Connection:"
		strArr(5) = txtRelation.Text

		If cboMth.SelectedIndex > 0 Then
			ReDim Preserve strArr(7)
			strArr(6) = vbCrLf & "Birthday:"
			strArr(7) = cboMth.Text & " " & cboDate.Text
		End If

		GetContactString = strArr
	End Function

	Private Sub SetSaveValues ()
		mstrCtlValues = txtName.Text & txtAddress.Text & txtContact.Text _
		 & txtRelation.Text & cboMth.Text & cboDate.Text
	End Sub

#End Region

#Region " Event Handlers ... "

	''' <summary>
	''' At first show with nothing selected, DoSelection exits early, so an add started in Load
	''' keeps its state.
	''' </summary>
	Private Sub frmEditContacts_Shown ( ByVal sender As System.Object, ByVal e As System.EventArgs ) Handles Me.Shown
		DoSelection()
	End Sub

	Private Sub frmEditContacts_FormClosing ( ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs ) Handles Me.FormClosing
		e.Cancel = Not SavePrompt()
		' When the owner is closing, the event form's gblnCantClose takes the cancel result.
		If e.CloseReason = CloseReason.FormOwnerClosing Then
			clsShared.EventForm.gblnCantClose = e.Cancel
		End If
	End Sub

	Private Sub frmEditContacts_Load ( ByVal sender As System.Object, ByVal e As System.EventArgs ) Handles MyBase.Load

		cmdMin.Visible = False
		clsShared.SetTheme(Me)

		cboMth.DropDownStyle = ComboBoxStyle.DropDownList
		cboDate.DropDownStyle = ComboBoxStyle.DropDownList
		' "N/A" at index 0 makes each month's index equal its calendar month.
		cboMth.Items.AddRange(New Object () {"N/A", "Jan", "Feb", "Mar", "Apr", "May", "Jun", _
	   "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"})

		' An empty list puts the form straight into add mode.
		If lstSel.Items.Count < 1 Then
			cmdAddNew_Click(sender, e)
		End If

	End Sub

	Private Sub Buttons_EnabledChanged ( ByVal sender As System.Object, ByVal e As System.EventArgs ) _
	 Handles cmdEdit.EnabledChanged, cmdSave.EnabledChanged, cmdRemove.EnabledChanged, _
	  cmdCancel.EnabledChanged, cmdAddNew.EnabledChanged, cmdRepeat.EnabledChanged

		' Button colours follow the enabled state only when the gblnIceBlue theme flag is set.
		If clsShared.gblnIceBlue Then
			Dim btn As System.Windows.Forms.Button = CType(sender, Button)
			If btn.Enabled Then
				btn.BackColor = System.Drawing.Color.AliceBlue
				btn.ForeColor = System.Drawing.Color.Navy
			Else
				btn.BackColor = System.Drawing.Color.WhiteSmoke
				btn.ForeColor = System.Drawing.Color.Gray
			End If
		End If

	End Sub

	Private Sub cboDate_SelectedIndexChanged ( ByVal sender As System.Object, ByVal e As System.EventArgs ) Handles cboDate.SelectedIndexChanged

		If Not gblnIsAutoClick Then

			' Only a warning; the day stays selected.
			If cboMth.Text = "Feb" AndAlso cboDate.Text = "29" Then
				MsgBox("Feb 29 comes once every four years only")
			End If


			cmdSave.Enabled = CheckForChanges()
		End If

	End Sub

	Private Sub cboMth_SelectedIndexChanged ( ByVal sender As System.Object, ByVal e As System.EventArgs ) Handles cboMth.SelectedIndexChanged

		' Cleared first, so "N/A" leaves no days to pick.
		cboDate.Items.Clear()
		If cboMth.SelectedIndex > 0 Then
			' The day count uses a leap year, so February always lists 29 days: a birthday recurs
			' every year. This works because the month index equals the calendar month, with 0
			' being "N/A".
			For i As Integer = 1 To Date.DaysInMonth(2000, cboMth.SelectedIndex)
				cboDate.Items.Add(i.ToString)
			Next
			' Picking day 1 by code is not treated as a user change; a caller's own flag is kept.
			Dim blnAutoClick As Boolean = gblnIsAutoClick
			gblnIsAutoClick = True
			cboDate.SelectedIndex = 0
			gblnIsAutoClick = blnAutoClick
		End If

		If Not gblnIsAutoClick Then
			cmdSave.Enabled = CheckForChanges()
		End If

	End Sub

	Private Sub cmdAddNew_Click ( ByVal sender As System.Object, ByVal e As System.EventArgs ) Handles cmdAddNew.Click
		ClearCtls()
	End Sub

	''' <summary>
	''' Reloads the selected contact, dropping edits. After an add there is no selection, so the
	''' last loaded index is restored and loaded.
	''' </summary>
	Private Sub cmdCancel_Click ( ByVal sender As System.Object, ByVal e As System.EventArgs ) Handles cmdCancel.Click
		DoSelection()
		If lstSel.SelectedIndex < 0 Then
			lstSel.SelectedIndex = mintSelIdx
			DoSelection()
		End If
	End Sub

	Private Sub cmdEdit_Click ( ByVal sender As System.Object, ByVal e As System.EventArgs ) Handles cmdEdit.Click

		mblnIsAdding = False
		' The snapshot is kept, so Save stays off until a field differs.
		mblnIsEditing = True

		EnableDisableCtls()
		txtName.Focus()

	End Sub

	Private Sub cmdSave_Click ( ByVal sender As System.Object, ByVal e As System.EventArgs ) Handles cmdSave.Click

		If Len(txtName.Text) = 0 Then
			MsgBox("Please enter a Name")
			txtName.Focus()
			Exit Sub
		End If

		DoSave()

	End Sub

	Private Sub cmdRemove_Click ( ByVal sender As System.Object, ByVal e As System.EventArgs ) Handles cmdRemove.Click
		If MsgBox("Delete " & txtName.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
			clsShared.Log("Deleted " & txtName.Text, False)
			' Removal is by the selected ID. If the list ends up empty, the form goes into add
			' mode.
			clsXMLDataBase.RemoveNode("Contact", lstSel.SelectedValue.ToString, False)
			DoFillSel()
			clsShared.EventForm.DoList(0)
		End If
		If lstSel.Items.Count < 1 Then
			cmdAddNew_Click(sender, e)
		End If
	End Sub

	Private Sub cmdRepeat_Click ( ByVal sender As System.Object, ByVal e As System.EventArgs ) Handles cmdRepeat.Click

		' Adds a new contact starting from the current fields. Clearing the snapshot makes any
		' non-empty field count as a change, so Save is on at once.
		mblnIsAdding = True
		mblnIsEditing = False
		mstrCtlValues = ""

		EnableDisableCtls()
		txtName.Focus()

	End Sub

	Private Sub lstSel_SelectedIndexChanged ( ByVal sender As System.Object, ByVal e As System.EventArgs ) Handles lstSel.SelectedIndexChanged

		If gblnIsAutoClick Then
			Exit Sub
		End If

		' The clicked value is captured before SavePrompt, because a save refills the list and
		' reselects the saved contact.
		Dim objClicked As Object = If(lstSel.SelectedIndex < 0, Nothing, lstSel.SelectedValue)
		If Not mblnIsStarting AndAlso Not SavePrompt() Then
			' The selection is put back by code with mblnIsStarting set, so the event this raises
			' skips the prompt. While adding, it goes back to no selection; otherwise it goes to
			' the last loaded index.
			mblnIsStarting = True
			If mblnIsAdding Then
				clsShared.ClearSelection(lstSel, AddressOf lstSel_SelectedIndexChanged)
			Else
				lstSel.SelectedIndex = mintSelIdx
			End If
			mblnIsStarting = False
			Exit Sub
		End If

		' Saving selects the saved contact, so the clicked one is selected again.
		gblnIsAutoClick = True
		If objClicked IsNot Nothing Then lstSel.SelectedValue = objClicked
		gblnIsAutoClick = False
		DoSelection()

	End Sub

	Private Sub PrintFontToolStripMenuItem_Click ( ByVal sender As System.Object, ByVal e As System.EventArgs ) Handles PrintFontToolStripMenuItem.Click
		Dim xmlCfg As New clsXMLCfgFile(clsShared.ConfigXmlFile)
		Dim strTmp As String = xmlCfg.GetSingleItem("FontName")

		If Len(strTmp) > 0 Then
			Dim fntTmp As New Font(strTmp, CSng(xmlCfg.GetSingleItem("FontSize")), _
			  CInt(xmlCfg.GetSingleItem("FontStyle")), CInt(xmlCfg.GetSingleItem("FontUnit")))
			clsShared.EventForm.FontDialog1.Font = fntTmp
		End If

		If clsShared.EventForm.FontDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
			xmlCfg.SaveSingleItem("FontName", clsShared.EventForm.FontDialog1.Font.Name)
			xmlCfg.SaveSingleItem("FontStyle", CStr(CInt(clsShared.EventForm.FontDialog1.Font.Style)))
			xmlCfg.SaveSingleItem("FontSize", clsShared.EventForm.FontDialog1.Font.Size.ToString)
			xmlCfg.SaveSingleItem("FontUnit", CStr(CInt(clsShared.EventForm.FontDialog1.Font.Unit)))
		End If
	End Sub

	Private Sub PrintPreviewToolStripMenuItem_Click ( ByVal sender As System.Object, ByVal e As System.EventArgs ) Handles PrintPreviewToolStripMenuItem.Click
		Dim prntJob As New clsPrint
		prntJob.DoPrintJob("preview", GetContactString)
	End Sub

	Private Sub PrintSetupToolStripMenuItem_Click ( ByVal sender As System.Object, ByVal e As System.EventArgs ) Handles PrintSetupToolStripMenuItem.Click
		Dim prntJob As New clsPrint
		prntJob.DoPrintJob("setup", GetContactString)
	End Sub

	Private Sub PrintToolStripMenuItem_Click ( ByVal sender As System.Object, ByVal e As System.EventArgs ) Handles PrintToolStripMenuItem.Click
		Dim prntJob As New clsPrint
		prntJob.DoPrintJob("print", GetContactString)
	End Sub

	Private Sub TextBoxes_TextChanged ( ByVal sender As System.Object, ByVal e As System.EventArgs ) Handles txtAddress.TextChanged, txtName.TextChanged, txtContact.TextChanged, txtRelation.TextChanged
		If Not gblnIsAutoClick Then
			cmdSave.Enabled = CheckForChanges()
		End If
	End Sub

	Private Sub txtSearch_TextChanged ( ByVal sender As System.Object, ByVal e As System.EventArgs ) Handles txtSearch.TextChanged
		'find first 
		If gblnIsAutoClick Then
			Exit Sub
		End If

		If lstSel.Items.Count < 1 Then
			Exit Sub
		End If

		Dim intCtr As Integer
		gblnIsAutoClick = True
		For intCtr = 0 To lstSel.Items.Count - 1
			lstSel.SelectedIndex = intCtr
			' Case-insensitive substring match on the display text; an empty search matches the
			' first item. After a match, DoSelection clears the flag on its way out.
			Dim intSearch As Integer = lstSel.Text.IndexOf(txtSearch.Text, StringComparison.OrdinalIgnoreCase)
			If intSearch >= 0 Then
				DoSelection()
				Exit Sub
			End If
		Next
		gblnIsAutoClick = False
		' With no match, the flag is cleared first, so selecting item 0 runs the normal list
		' handler, prompt included.
		lstSel.SelectedIndex = 0

	End Sub

#End Region

#Region " Public Members to fire from other objects ... "

	''' <summary>
	''' Enters add mode with no selection; the snapshot holds whatever the fields contain
	''' afterwards, so Save stays off until something is typed.
	''' </summary>
	Public Sub ClearCtls ()

		clsShared.ClearSelection(lstSel, AddressOf lstSel_SelectedIndexChanged)
		mblnIsAdding = True
		mblnIsEditing = False

		SetSaveValues()

		EnableDisableCtls()

		txtName.Focus()

	End Sub

	Public Sub DoFillSel ()

		Dim strArr(,) As String = clsXMLDataBase.SelectAllQuery("Contact", "ID,Name")
		If strArr Is Nothing Then
			' The binding must be dropped before Items.Clear, which a data-bound list box does not
			' allow.
			lstSel.DataSource = Nothing
			lstSel.Items.Clear()
		Else
			Dim strNames(strArr.GetUpperBound(0)) As String
			Dim strIDs(strArr.GetUpperBound(0)) As String
			Dim xmlCfg As New clsXMLCfgFile(clsShared.ConfigXmlFile)
			If xmlCfg.GetSingleItem("SortFname") = "True" Then
				mblnSortFname = True
			End If
			For intCtr As Integer = 0 To UBound(strArr, 1)
				Dim strTmp As String = strArr(intCtr, 1)
				If Not mblnSortFname Then
					If strArr(intCtr, 1).IndexOf(" ") > 0 Then
						strTmp = strArr(intCtr, 1).Substring(strArr(intCtr, 1).LastIndexOf(" ") + 1) & " " & _
						 strArr(intCtr, 1).Substring(0, strArr(intCtr, 1).LastIndexOf(" "))
					End If
				End If

				' E.g. "Smith Alexandra Elizabeth Marguerite" (36 characters) is cut to "Smith
				' Alexandra Elizabeth Marg", then back to its last space: "Smith Alexandra
				' Elizabeth...".
				If Len(strTmp) > 30 Then
					Dim strTmp1 As String = strTmp.Substring(0, 30)
					strNames(intCtr) = strTmp1.Substring(0, If(strTmp1.LastIndexOf(" ") < 0, 30, strTmp1.LastIndexOf(" "))) & "..."
				Else
					strNames(intCtr) = strTmp
				End If

				strIDs(intCtr) = strArr(intCtr, 0)
			Next

			' Sorts the names and reorders the IDs with them, so each pair stays together.
			Array.Sort(strNames, strIDs)
			Dim ar As New ArrayList
			For intCtr As Integer = 0 To UBound(strArr, 1)
				ar.Add(New clsRecurringEvent(strNames(intCtr), strIDs(intCtr)))
			Next

			' Rebinding raises selection events; the flag keeps them from prompting or clearing
			' fields.
			mblnIsStarting = True
			Dim curSel As Integer = lstSel.SelectedIndex
			lstSel.ValueMember = "EventID"
			lstSel.DisplayMember = "EventDesc"
			lstSel.DataSource = ar
			' The old selection is restored by position, not by ID, so after an insert or removal
			' it may point at another contact.
			If curSel >= 0 AndAlso curSel < lstSel.Items.Count Then
				lstSel.SelectedIndex = curSel
			End If
			mblnIsStarting = False

		End If

	End Sub

#End Region


End Class
