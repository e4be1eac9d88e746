Imports System.Xml
Imports System.Text
Imports System.Net
Public Class clsSynchronize

	Private mstrSyncFile As String = clsShared.DataDirectory & "\Synchronize.xml"

	Private mxmlSyncDoc As XmlDocument
	Private mdateFormat As New Globalization.CultureInfo("en-US")

	Public Event SyncComplete As EventHandler

	''' <summary>
	''' With startup False the file is not checked. If Load fails, the error is only shown and
	''' logged, and the document stays empty.
	''' </summary>
	Public Sub New(startup As Boolean)

		Try

			If startup Then
				' Check the synchronization file status
				Dim sf As New IO.FileInfo(mstrSyncFile)

				' CreateSyncFile writes 59 bytes (UTF-8 without BOM, CRLF line ends), so any file
				' under 60 holds at most an empty root and is rebuilt. Rebuilding also blanks
				' LastSync, so the next Connect fetches everything from 01/01/2008.
				If Not sf.Exists OrElse sf.Length < 60 Then
					' create the sync database file
					CreateSyncFile()
				End If
			End If

			' create document object and load it from file
			mxmlSyncDoc = New XmlDocument
			mxmlSyncDoc.Load(mstrSyncFile)

		Catch ex As Exception
			MsgBox("Error creating synchronization file: " &
				   ex.Message, vbSystemModal)

			clsShared.Log("Error creating synchronization file: " &
						  ex.Message, True)

		End Try


	End Sub

	Private Sub CreateSyncFile()
		' create the database file 
		Dim w As New IO.StreamWriter(IO.File.Open(mstrSyncFile,
			   IO.FileMode.Create))

		w.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
		w.WriteLine("<Vluke>")
		w.WriteLine("</Vluke>")
		w.Close()

		' average user will not know what this is and they have no need to
		' see it so hide it in the config file
		Dim cf As New clsXMLCfgFile(clsShared.ConfigXmlFile)
		' An empty LastSync makes Connect and InsertUpdate fall back to 01/01/2008 12:00:00, so
		' the new empty sync file is refilled from the full web history.
		cf.SaveSingleItem("LastSync", String.Empty)

	End Sub

	Private Sub InsertNodeSync(ByVal TableName As String, ByVal ID As String,
					ByVal Cols As String, ByVal Vals As String)

		Dim NewElement As XmlElement
		Dim saColumns() As String, RecordNode As XmlNode
		Dim saValues() As String

		saColumns = Split(Cols, ",")
		saValues = Split(Vals, vbCtrlA)

		RecordNode = mxmlSyncDoc.DocumentElement.SelectSingleNode("/Vluke")

		NewElement =
		  RecordNode.AppendChild(mxmlSyncDoc.CreateElement(TableName))

		NewElement.SetAttribute("ID", ID)

		' Vals needs at least one vbCtrlA-separated part per column, or this throws. vbCtrlA is the
		' separator so field values can hold commas.
		For n = 0 To UBound(saColumns)
			NewElement.SetAttribute(saColumns(n), saValues(n))
		Next

		' if Modified field not given use current date/time
		If Cols.IndexOf("Modified") < 0 OrElse
			Date.Parse(NewElement.GetAttribute("Modified"),
				mdateFormat) > Now Then

			' The stamp is also replaced when the given one is later than now, so the sync file
			' never holds a future time. The format always yields 19 characters
			' (2+1+2+1+4+1+2+1+2+1+2), which the length checks in Connect and InsertUpdate rely
			' on.
			NewElement.SetAttribute("Modified",
							Format(Now, "MM/dd/yyyy HH:mm:ss"))

		End If

		' save the new document
		mxmlSyncDoc.Save(mstrSyncFile)

	End Sub

	Private Sub UpdateNodeSync(ByVal TableName As String,
			ByVal ID As String, ByVal Cols As String, ByVal Vals As String)

		Dim UpdateNode As XmlElement, n As Integer, saColumns() As String
		Dim saValues() As String

		saColumns = Split(Cols, ",")
		saValues = Split(Vals, vbCtrlA)

		' Get the element matching the string ID
		UpdateNode = _
			mxmlSyncDoc.DocumentElement.SelectSingleNode(
			"/Vluke/" & TableName & "[@ID=" & XPathLiteral(ID) & "]")

		If Not UpdateNode Is Nothing Then
			For n = 0 To UBound(saColumns)
				If Not UpdateNode.Attributes.GetNamedItem(saColumns(n)) Is Nothing Then
					UpdateNode.Attributes.GetNamedItem(saColumns(n)).Value = saValues(n)
				Else
					UpdateNode.SetAttribute(saColumns(n), saValues(n))
				End If
			Next

			' if Modified field not given use current date/time
			If Cols.IndexOf("Modified") < 0 OrElse
				 Date.Parse(UpdateNode.GetAttribute("Modified"),
					 mdateFormat) > Now Then

				UpdateNode.SetAttribute("Modified",
								Format(Now, "MM/dd/yyyy HH:mm:ss"))

			End If

			' save the document now
			mxmlSyncDoc.Save(mstrSyncFile)
		Else
			' didn't find the contact in the syncfile
			' This would happen if manually contact was inserted
			' or replaced in the config.xml file
			InsertNodeSync(TableName, ID, Cols, Vals)
		End If

	End Sub

	Private Sub RemoveNodeSync(ByVal TableName As String, ByVal ID As String)

		Dim RemoveNode As XmlElement, RecordNode As XmlNode

		' find the record you wish to delete
		RecordNode = mxmlSyncDoc.DocumentElement.SelectSingleNode("/Vluke")

		' Get the element matching the string ID
		RemoveNode =
			mxmlSyncDoc.DocumentElement.SelectSingleNode(
			"/Vluke/" & TableName & "[@ID=" & XPathLiteral(ID) & "]")

		If Not RemoveNode Is Nothing Then
			' delete them
			RecordNode.RemoveChild(RemoveNode)
			' The file is saved only when something was removed.
			mxmlSyncDoc.Save(mstrSyncFile)
		End If

		' if not found, no matter as it was already a candidate for 
		' removal

	End Sub

	Private Sub RemoveAllNodesSync(ByVal TableName As String)

		Dim RemoveNodes As XmlNodeList, RecordNode As XmlNode, n As Integer

		' find the record you wish to delete
		RecordNode = mxmlSyncDoc.DocumentElement.SelectSingleNode("/Vluke")

		' Get the element matching the string ID
		RemoveNodes = mxmlSyncDoc.SelectNodes("/Vluke/" & TableName)

		' Item(0) is Nothing only when nothing matched, and then the file is not rewritten.
		If Not RemoveNodes.Item(0) Is Nothing Then

			For n = 0 To RemoveNodes.Count - 1
				' delete them
				RecordNode.RemoveChild(RemoveNodes(n))
			Next
			mxmlSyncDoc.Save(mstrSyncFile)

		End If

		' if not found, no matter issue as it was already a candidate for 
		' removal

	End Sub

	Public Sub Connect()

		Dim blnInsertUpdateCalendar As Boolean,
			blnInsertUpdateContacts As Boolean
		Dim oXML As clsXMLCfgFile
		Dim values As Specialized.NameValueCollection
		Dim data() As Byte, svals() As String, sresp, syncdate, UriPath As String
		Dim Myclient As WebClient, saValues(,) As String
		Dim name As String, x As String, m As Integer

		Try

			' gblnShowConnectError skips the version check for one call and is then cleared.
			' CheckVersion returns False only when its request throws, which ends the sync here.
			If Not clsShared.EventForm.gblnShowConnectError Then
				If Not CheckVersion() Then
					Exit Sub
				End If

			Else

				clsShared.EventForm.gblnShowConnectError = False

			End If


			UriPath =
				 clsShared.UriPrefix & "vlukeFetch.php"

			Myclient = New WebClient()
			Myclient.Headers.Add("user-agent", clsShared.UserAgent)

			values = New Specialized.NameValueCollection()

			oXML = New clsXMLCfgFile(clsShared.ConfigXmlFile)
			values.Add("uname", oXML.GetSingleItem("SyncUser"))
			values.Add("upass", oXML.GetSingleItem("SyncPass"))

			values.Add("Tbl", "recurring")

			syncdate = oXML.GetSingleItem("LastSync")
			If Len(syncdate) = 0 Then
				syncdate = "01/01/2008 12:00:00"
			End If
			' LatestSyncDate starts at the stored value and only the fetch loops below move it
			' forward.
			clsShared.LatestSyncDate = syncdate

			values.Add("InDate", syncdate)

			data = Myclient.UploadValues(UriPath, values)

			' The fields come back as UTF-8, as WebClient sent them.
			svals = Split(Encoding.UTF8.GetString(data), Chr(27))

			' At least one Chr(27) separator means record data. A reply without one is treated as
			' a message, and an empty reply leaves the table untouched.
			If UBound(svals) > 0 Then
				For m = 0 To UBound(svals)
					If svals(m).IndexOf("recurring") >= 0 Then

						' The sync file takes the server's version before the local decision
						' below, even when the user later declines the change.
						UpdateNodeSync("Recurring", svals(m + 1),
									   "Description,Occurs,Month1,Date1,Year1,DayNum,Period,Time,Modified",
									   svals(m + 2) & vbCtrlA & svals(m + 3) & vbCtrlA & svals(m + 4) & vbCtrlA & svals(m + 5) & vbCtrlA & svals(m + 6) & vbCtrlA & svals(m + 7) & vbCtrlA & svals(m + 8) & vbCtrlA & svals(m + 9) & vbCtrlA & svals(m + 10))

						name = svals(m + 2)
						If Len(name) > 50 Then name = name.Substring(0, 50) & "..."

						saValues = clsXMLDataBase.SelectQuery("Recurring", "ID", svals(m + 1), "Description,Modified")

						' Nothing means the ID is not in the local database. Otherwise the server
						' record is applied only when both stamps have the full 19 characters and
						' the server one is newer. A local stamp of any other non-zero length is
						' left as is.
						If Not saValues Is Nothing Then

							x = saValues(0, 0)
							If Len(x) > 50 Then x = x.Substring(0, 50) & "..."

							' there are two conditions we have to be careful of here
							' the first is somehow the id of a record has reset and even 
							' though this is a different calendar item this thinks it's
							' a new update and will write over the one originally
							' if it's been a while since they update 
							' (if this case happens we should still check the name)

							' the second condition is that with all the deletes etc on the web
							' a different record might now use the id and this record might have
							' been re-inserted using this id as on the web the delete table
							' does not delete id numbers forever

							If Len(saValues(0, 1)) = 19 AndAlso Len(svals(m + 10)) = 19 Then


								' first check the date stamps
								If Date.Parse(svals(m + 10), mdateFormat) > Date.Parse(saValues(0, 1), mdateFormat) Then
									' "***deleted***" in the Occurs field marks a record deleted
									' on the web; for contacts the marker is in the Address field.
									If svals(m + 3) = "***deleted***" Then
										' if good with name, do it
										If saValues(0, 0) = svals(m + 2) Then
											clsXMLDataBase.RemoveNode("Recurring", svals(m + 1), True)
											clsShared.Log(x & " removed", False)
										Else
											If MsgBox("DELETE " & x & "?", vbYesNo Or vbSystemModal) = vbYes Then
												clsShared.Log("Deleted " & x & " with delete record " & name, False)
												clsXMLDataBase.RemoveNode("Recurring", svals(m + 1), True)
												clsShared.Log(x & " removed", False)
											Else
												' Declining the delete stamps the local record with
												' now, so InsertUpdate later in this sync sends it
												' back to the server instead of losing it.
												clsXMLDataBase.UpdateNode("Recurring", svals(m + 1), "Modified", Format(Now, "MM/dd/yyyy HH:mm:ss"))
												clsShared.Log(x & " not removed, record not synchronized", False)
												DeleteDuplicate("Recurring", m, svals)
											End If
										End If

									Else
										If saValues(0, 0) <> svals(m + 2) Then
											If MsgBox("UPDATE " & x & " with " & name & "?", vbYesNo Or vbSystemModal) = vbYes Then
												clsShared.Log("Updated " & x & " with " & name, False)
												clsXMLDataBase.UpdateNode("Recurring", svals(m + 1),
														"Description,Occurs,Month1,Date1,Year1,DayNum,Period,Time,Modified",
														 svals(m + 2) & vbCtrlA & svals(m + 3) & vbCtrlA & svals(m + 4) & vbCtrlA & svals(m + 5) & vbCtrlA & svals(m + 6) & vbCtrlA & svals(m + 7) & vbCtrlA & svals(m + 8) & vbCtrlA & svals(m + 9) & vbCtrlA & svals(m + 10))
											Else
												clsShared.Log(x & " not modified, record inserted in a new location", False)
												' The local record is first copied to a new record,
												' then this ID takes the server's fields, so both
												' versions are kept.
												DoMerge("Recurring", m, svals)
												DeleteDuplicate("Recurring", m, svals)
											End If

										Else
											' names match so let it go straight through
											clsShared.Log("Updated " & x, False)
											clsXMLDataBase.UpdateNode("Recurring", svals(m + 1),
													  "Description,Occurs,Month1,Date1,Year1,DayNum,Period,Time,Modified",
													   svals(m + 2) & vbCtrlA & svals(m + 3) & vbCtrlA & svals(m + 4) & vbCtrlA & svals(m + 5) & vbCtrlA & svals(m + 6) & vbCtrlA & svals(m + 7) & vbCtrlA & svals(m + 8) & vbCtrlA & svals(m + 9) & vbCtrlA & svals(m + 10))
										End If
									End If
								End If

							Else
								' this happens for example when stuff was inserted into the 
								' sync file or in the config.xml file erased, then would begin
								' with the modification date was 01/01/2008 12:00:00 and 
								' the name is the same
								If Len(saValues(0, 1)) = 0 Then
									If saValues(0, 0) = svals(m + 2) Then
										' With no local stamp and the same name, only the server
										' stamp is adopted and the fields stay as they are.
										clsXMLDataBase.UpdateNode("Recurring", svals(m + 1), "Modified", svals(m + 10))
										clsShared.Log(x & " updated, synchronized", False)
									Else
										If svals(m + 3) <> "***deleted***" Then
											DoMerge("Recurring", m, svals)
											DeleteDuplicate("Recurring", m, svals)
										End If
									End If
								End If
							End If

						Else
							' didn't find element but still could have been deleted
							' in which case there are no modified date considerations
							If svals(m + 3) <> "***deleted***" Then
								clsXMLDataBase.InsertNode("Recurring",
										   "ID,Description,Occurs,Month1,Date1,Year1,DayNum,Period,Time,Modified",
										   svals(m + 1) & vbCtrlA &
										   svals(m + 2) & vbCtrlA &
										   svals(m + 3) & vbCtrlA &
										   svals(m + 4) & vbCtrlA &
										   svals(m + 5) & vbCtrlA &
										   svals(m + 6) & vbCtrlA &
										   svals(m + 7) & vbCtrlA &
										   svals(m + 8) & vbCtrlA &
										   svals(m + 9) & vbCtrlA &
										   svals(m + 10))
								clsShared.Log(name & " inserted, synchronized", False)
							End If

						End If

						' save the new latest sync date, but only if it is within
						' time limits
						If Len(svals(m + 10)) > 0 AndAlso
							Date.Parse(svals(m + 10), mdateFormat) >
							Date.Parse(clsShared.LatestSyncDate, mdateFormat) AndAlso
							Date.Parse(svals(m + 10), mdateFormat) < Now Then
							' The stamp moves only forward and never past now, so a server clock
							' ahead of the local one cannot push LastSync into the future and skip
							' later changes. A non-empty stamp that is not a valid en-US date
							' throws.
							clsShared.LatestSyncDate = svals(m + 10)
						End If

						' A recurring record is 11 tokens: the marker, ID, eight fields and
						' Modified. Adding 10 here plus the loop's own step lands on the next
						' marker. Fields are read by fixed offset, so a record cut short at the
						' end throws, and the outer Catch ends the sync without saving LastSync.
						m += 10

					End If
				Next m

			ElseIf data.Length > 0 Then
				' error message may be in repsonse, show it and log it
				sresp = Encoding.ASCII.GetString(data)
				clsShared.Log("Error web connect for recurring: " & sresp, False)

				' A "!" anywhere marks a server error: the message is shown, the licence flag is
				' cleared and the sync stops. Credentials are wiped only when "name / password"
				' appears after the first character.
				If sresp.IndexOf("!") >= 0 Then
					clsShared.NameLicensed = False
					MsgBox(sresp, vbSystemModal)

					If sresp.IndexOf("name / password") > 0 Then
						oXML.SaveSingleItem("SyncPass", String.Empty)
						oXML.SaveSingleItem("SyncUser", String.Empty)
					End If

					Exit Sub

				Else
					' Any other text without separators drops every recurring record from the sync
					' file, so local records newer than LastSync are posted as inserts by
					' InsertUpdate.
					RemoveAllNodesSync("Recurring")
				End If

			End If


			' do the same for contacts
			values.Set("Tbl", "contact")

			data = Myclient.UploadValues(UriPath, values)

			svals = Split(Encoding.UTF8.GetString(data), Chr(27))

			If UBound(svals) > 0 Then
				For m = 0 To UBound(svals)
					If svals(m).IndexOf("contact") >= 0 Then

						UpdateNodeSync("Contact", svals(m + 1),
									   "Name,Address,Contact,Connection,Birthday,Modified",
									   svals(m + 2) & vbCtrlA & svals(m + 3) & vbCtrlA & svals(m + 4) & vbCtrlA & svals(m + 5) & vbCtrlA & svals(m + 6) & vbCtrlA & svals(m + 7))

						saValues = clsXMLDataBase.SelectQuery("Contact", "ID", svals(m + 1), "Name,Modified")

						If Not saValues Is Nothing Then

							' there are two conditions we have to be careful of here
							' the first is somehow the id of a record has reset and even 
							' though this is a different calendar item this thinks it's
							' a new update and will write over the one originally
							' if it's been a while since they update 
							' (if this case happens we should still check the name)

							' the second condition is that with all the deletes etc on the web
							' a different record might now use the id and this record might have
							' been re-inserted using this id as on the web the delete table
							' does not delete id numbers forever

							If Len(saValues(0, 1)) = 19 AndAlso Len(svals(m + 7)) = 19 Then

								' first check the date stamps
								If Date.Parse(svals(m + 7), mdateFormat) > Date.Parse(saValues(0, 1), mdateFormat) Then
									If svals(m + 3) = "***deleted***" Then
										' if good with name, do it
										If saValues(0, 0) = svals(m + 2) Then
											clsXMLDataBase.RemoveNode("Contact", svals(m + 1), True)
											clsShared.Log(saValues(0, 0) & " removed", False)
										Else
											If MsgBox("DELETE " & saValues(0, 0) & "?", vbYesNo Or vbSystemModal) = vbYes Then
												clsShared.Log("Deleted " & saValues(0, 0) & " with delete record " & svals(m + 2), False)
												clsXMLDataBase.RemoveNode("Contact", svals(m + 1), True)
												clsShared.Log(saValues(0, 0) & " removed", False)
											Else
												clsXMLDataBase.UpdateNode("Contact", svals(m + 1), "Modified", Format(Now, "MM/dd/yyyy HH:mm:ss"))
												clsShared.Log(saValues(0, 0) & " not removed, record not synchronized", False)
												DeleteDuplicate("Contact", m, svals)
											End If
										End If

									Else
										If saValues(0, 0) <> svals(m + 2) Then
											If MsgBox("UPDATE " & saValues(0, 0) & " with " & svals(m + 2) & "?", vbYesNo Or vbSystemModal) = vbYes Then
												clsShared.Log("Updated " & saValues(0, 0) & " with " & svals(m + 2), False)
												clsXMLDataBase.UpdateNode("Contact", svals(m + 1),
														"Name,Address,Contact,Connection,Birthday,Modified",
														 svals(m + 2) & vbCtrlA & svals(m + 3) & vbCtrlA & svals(m + 4) & vbCtrlA & svals(m + 5) & vbCtrlA & svals(m + 6) & vbCtrlA & svals(m + 7))
											Else
												clsXMLDataBase.UpdateNode("Contact", svals(m + 1), "Modified", svals(m + 7))
												clsShared.Log(saValues(0, 0) & " not modified, record inserted in a new location", False)
												DoMerge("Contact", m, svals)
												DeleteDuplicate("Contact", m, svals)
											End If

										Else
											' names match so let it go straight through
											clsShared.Log("Updated " & saValues(0, 0), False)
											clsXMLDataBase.UpdateNode("Contact", svals(m + 1),
													   "Name,Address,Contact,Connection,Birthday,Modified",
														svals(m + 2) & vbCtrlA & svals(m + 3) & vbCtrlA & svals(m + 4) & vbCtrlA & svals(m + 5) & vbCtrlA & svals(m + 6) & vbCtrlA & svals(m + 7))
										End If
									End If
								End If

							Else
								' this happens for example when stuff was inserted into the 
								' sync file or in the config.xml file erased, then would begin
								' with the modification date was 01/01/2008 12:00:00 and 
								' the name is the same
								If Len(saValues(0, 1)) = 0 Then
									If saValues(0, 0) = svals(m + 2) Then
										clsXMLDataBase.UpdateNode("Contact", svals(m + 1), "Modified", svals(m + 7))
										clsShared.Log(saValues(0, 0) & " updated, synchronized", False)
									Else
										If svals(m + 3) <> "***deleted***" Then
											DoMerge("Contact", m, svals)
											DeleteDuplicate("Contact", m, svals)
										End If
									End If
								End If
							End If

						Else
							' didn't find element but still could have been deleted
							' in which case there are no modified date considerations
							If svals(m + 3) <> "***deleted***" Then
								clsXMLDataBase.InsertNode("Contact",
										   "ID,Name,Address,Contact,Connection,Birthday,Modified",
										   svals(m + 1) & vbCtrlA & svals(m + 2) & vbCtrlA & svals(m + 3) & vbCtrlA & svals(m + 4) & vbCtrlA & svals(m + 5) & vbCtrlA & svals(m + 6) & vbCtrlA & svals(m + 7))
								clsShared.Log(svals(m + 2) & " inserted, synchronized", False)
							End If
						End If

						' save the new latest sync date, but only if it is within
						' time limits
						If Len(svals(m + 7)) > 0 AndAlso
							Date.Parse(svals(m + 7), mdateFormat) >
							Date.Parse(clsShared.LatestSyncDate, mdateFormat) AndAlso
							Date.Parse(svals(m + 7), mdateFormat) < Now Then
							clsShared.LatestSyncDate = svals(m + 7)
						End If
						' A contact record is 8 tokens: the marker, ID, five fields and Modified.
						' Adding 7 plus the loop step reaches the next marker.
						m += 7

					End If
				Next m

			ElseIf data.Length > 0 Then
				' error message may be in repsonse, show it and log it
				sresp = Encoding.ASCII.GetString(data)
				clsShared.Log("Error web connect for contacts: " & sresp, False)

				If sresp.IndexOf("!") >= 0 Then
					clsShared.NameLicensed = False
					MsgBox(sresp, vbSystemModal)
					Exit Sub
				Else
					RemoveAllNodesSync("Contact")
				End If
			End If

			' at this point should have stuff to put in config
			blnInsertUpdateCalendar =
				InsertUpdate(clsXMLDataBase.SelectAllQuery("Recurring",
							"ID,Description,Occurs,Month1,Date1,Year1,DayNum,Period,Time,Modified"),
							"Recurring")

			' This runs even when the calendar upload failed; both results are checked only
			' afterwards.
			blnInsertUpdateContacts = InsertUpdate(clsXMLDataBase.SelectAllQuery("Contact",
							"ID,Name,Address,Contact,Connection,Birthday,Modified"),
							"Contact")

			' if those routines fail whatever change not saved correctly
			' so don't write the final time to config file
			If blnInsertUpdateCalendar AndAlso blnInsertUpdateContacts Then

				' The saved value is the newest server stamp accepted above, not the current time.
				' It is written only when both uploads succeeded. InsertUpdate returns False for
				' an empty table, so an empty calendar or contact list keeps LastSync unchanged.
				oXML.SaveSingleItem("LastSync",
						clsShared.LatestSyncDate)

			End If

		Catch ex As Exception
			MsgBox("Connect failed. Unable to synchronize with web: " &
				ex.Message, vbSystemModal)
			clsShared.Log("Connect failed. Unable to synchronize with web: " &
				ex.Message, True)
		Finally

			' when done then re-enable the controls
			If Not clsShared.EventForm Is Nothing AndAlso
				Not clsShared.EventForm.IsDisposed Then
				' This is raised from Finally, so the form hears about completion after errors and
				' early exits too, as long as it still exists.
				RaiseEvent SyncComplete(Me, EventArgs.Empty)
			End If

		End Try


	End Sub

	Public Function InsertUpdate(ByVal sa(,) As String,
		ByVal tabl As String, Optional ByVal blnNoMsgErr As Boolean = False) As Boolean

		' passed a two dimensional string array, does a web insert or update as necessary
		' and then synchronizes to database.xml file, returns true if succeeds
		Dim Myclient As WebClient, c As New clsXMLCfgFile(clsShared.ConfigXmlFile)
		Dim UriPath, syncdate As String
		Dim name As String, data() As Byte
		Dim x As Integer, values As Specialized.NameValueCollection, ModifiedCol As Integer
		Dim Updated As Boolean
		Dim vals(,) As String

		' An empty table or a blank first ID counts as failure, not as nothing to send.
		If sa Is Nothing OrElse Len(sa(0, 0)) = 0 Then
			clsShared.Log("Insert Update was called with an empty argument", False)
			Return False
		End If

		Myclient = New WebClient()
		Myclient.Headers.Add("user-agent", clsShared.UserAgent)

		values = New Specialized.NameValueCollection()

		Updated = False

		Try

			' by default we don't know what to do
			UriPath = String.Empty
			syncdate = c.GetSingleItem("LastSync")

			If Len(syncdate) = 0 Then syncdate = "01/01/2008 12:00:00"

			' ModifiedCol is the position of Modified in the column lists Connect passes: 9 of 10
			' for Recurring, 6 of 7 for Contact.
			If tabl = "Recurring" Then
				ModifiedCol = 9
			ElseIf tabl = "Contact" Then
				ModifiedCol = 6
			End If

			For x = 0 To sa.GetUpperBound(0)

				' Rows not changed since LastSync are skipped. A row with an empty Modified is
				' always sent, with the current time as its stamp.
				If Len(sa(x, ModifiedCol)) > 0 AndAlso
					Date.Parse(sa(x, ModifiedCol), mdateFormat) <=
						 Date.Parse(syncdate, mdateFormat) Then

					' don't need to web update or insert this one
					Continue For

				End If

				' A sync file stamp older than the local one means an update. An equal or newer
				' stamp means nothing to send, and no sync record means an insert. A missing
				' Modified attribute stays Nothing here, has length 0 and so takes the update
				' branch.
				vals = SelectQuerySync(tabl, "ID", sa(x, 0), "Modified")

				If Not vals Is Nothing Then
					If Len(sa(x, ModifiedCol)) = 19 AndAlso
						Len(vals(0, 0)) = 19 Then

						If Date.Parse(vals(0, 0), mdateFormat) <
							Date.Parse(sa(x, ModifiedCol),
							mdateFormat) Then
							' then send the modified date
							UriPath = clsShared.UriPrefix & "vlukeUpdate.php"
						Else
							' else there's nothing to do unless
							' the name has changed e.g. same
							' record num different item due to 
							' delete from server
							UriPath = String.Empty
						End If

					Else
						' one of the dates is missing so 
						' update without adding dates
						UriPath = clsShared.UriPrefix & "vlukeUpdate.php"

					End If
					vals = Nothing
				Else
					UriPath = clsShared.UriPrefix & "vlukeInsert.php"
				End If

				If Len(UriPath) > 0 Then

					values.Clear()

					values.Add("uname", c.GetSingleItem("SyncUser"))
					values.Add("upass", c.GetSingleItem("SyncPass"))

					Select Case tabl
						Case "Recurring"
							values.Add("Tbl", "recurring")
							values.Add("ID", sa(x, 0)) 'pkey
							values.Add("Description", sa(x, 1)) 'title
							values.Add("Occurs", sa(x, 2))

							values.Add("Month1", sa(x, 3))
							values.Add("Date1", sa(x, 4))
							values.Add("Year1", sa(x, 5))
							values.Add("DayNum", sa(x, 6))
							values.Add("Period", sa(x, 7))
							values.Add("Time", sa(x, 8))

						Case "Contact"
							values.Add("Tbl", "contact")
							values.Add("ID", sa(x, 0)) 'pkey
							values.Add("Name", sa(x, 1)) 'name
							values.Add("Address", sa(x, 2)) 'addy
							values.Add("Contact", sa(x, 3)) 'phone

							values.Add("Connection", sa(x, 4))
							values.Add("Birthday", sa(x, 5))
					End Select

					' The local record keeps its empty Modified; only the request carries the
					' current time.
					If Len(sa(x, ModifiedCol)) = 0 Then
						values.Add("Modified",
							Format(Now, "MM/dd/yyyy HH:mm:ss"))
					Else
						values.Add("Modified", sa(x, ModifiedCol))
					End If

					name = sa(x, 1)
					If Len(name) > 50 Then name = name.Substring(0, 50) & "..."

					clsShared.Log("Web Request Insert/Update: " & name, False)


					data = Myclient.UploadValues(UriPath, values)

					Dim sResp = Encoding.ASCII.GetString(data)
					If Len(sResp) > 0 Then
						clsShared.Log("Web Response Insert/Update: " & sResp, False)

						If sResp.IndexOf("Record not found") >= 0 AndAlso
							Not Updated Then
							Updated = True
							' means someone else deleted it from another unit since last update
							' get rid of it in our update table to avoid flipping back and 
							' forth between two units
							RemoveNodeSync(tabl, sa(x, 0))
							' Retries the same row. With its sync record gone, SelectQuerySync
							' returns Nothing and the next pass posts the row to vlukeInsert.php.
							' Updated allows one such retry; it is cleared only by a later
							' non-empty response that matches neither text.
							x -= 1

						ElseIf sResp.IndexOf("Record found") >= 0 AndAlso
							Not Updated Then
							Updated = True
							' means that this record already exists, and the insert was not
							' done, either something strange happened after our last
							' sync or had we had to do an INSERT on this and it hung up
							' so reset the sync date and update it next time
							If tabl = "Recurring" Then
								' The sync record gets the 01/01/2008 stamp, which is not later
								' than now, so InsertNodeSync keeps it. On the retry the local
								' stamp is newer, so the row goes to vlukeUpdate.php instead of
								' another insert.
								InsertNodeSync(tabl, sa(x, 0),
								  "Description,Modified", sa(x, 1) & vbCtrlA & "01/01/2008 12:00:00")
							Else
								InsertNodeSync(tabl, sa(x, 0),
								  "Name,Modified", sa(x, 1) & vbCtrlA & "01/01/2008 12:00:00")
							End If

							x -= 1

						ElseIf sResp.IndexOf("!") >= 0 Then
							' A "!" in any other reply clears the licence flag and stops the whole
							' pass with False, so Connect does not save LastSync.
							clsShared.NameLicensed = False
							MsgBox(sResp, vbSystemModal)
							Return False
						Else
							' if we had already been in this process but did not get 
							' response message
							If Updated Then
								Updated = False
							End If
						End If

					End If
				End If
			Next

			Return True

		Catch ex As Exception
			' blnNoMsgErr only suppresses the message box; the failure is still logged and
			' returned as False.
			If Not blnNoMsgErr Then
				MsgBox("Insert Update failed. Unable to synchronize with web: " &
				 ex.Message, vbSystemModal)
			End If
			clsShared.Log("Insert Update failed. Unable to synchronize with web: " &
					ex.Message, True)
			Return False
		End Try
	End Function

	Public Sub DeleteDuplicate(ByVal TableName As String, ByVal i As Integer, _
										ByVal sArray() As String)
		' looks for another item with the same name and days following, 
		' in calendar case, and exact address and location in contact case
		' and if found keeps the lowest numbered record and erases the 
		' other instance
		Dim delid, iRecord As Integer
		Dim RecurValues(,), ContValues(,) As String
		Dim x As Integer

		' Val gives 0 for an ID that is not numeric.
		delid = Val(sArray(i + 1))

		If TableName = "Recurring" Then

			RecurValues =
				clsXMLDataBase.SelectQuery("Recurring", "Description", sArray(i + 2),
							"ID,Occurs,Month1,Date1,Year1,DayNum,Period,Time")

			' Nothing when no local record has the server's description, and then none is checked.
			For x = 0 To If(RecurValues Is Nothing, -1, RecurValues.GetUpperBound(0))
				' check if name matches
				If RecurValues(x, 1) = sArray(i + 3) AndAlso
							RecurValues(x, 2) = sArray(i + 4) AndAlso
							RecurValues(x, 3) = sArray(i + 5) AndAlso
							RecurValues(x, 4) = sArray(i + 6) AndAlso
							RecurValues(x, 5) = sArray(i + 7) AndAlso
							RecurValues(x, 6) = sArray(i + 8) AndAlso
							RecurValues(x, 7) = sArray(i + 9) Then
					iRecord = Val(RecurValues(x, 0))
					' Keeps the lowest ID among exact matches. Example: for ID 12 with matches 7
					' and 20, records 12 and 20 are removed and 7 stays, whichever match is seen
					' first. A row with the same ID is left alone.
					If iRecord < delid Then
						clsXMLDataBase.RemoveNode("Recurring", delid, True)
						delid = iRecord
					ElseIf iRecord > delid Then
						clsXMLDataBase.RemoveNode("Recurring", iRecord, True)
					End If
				End If

			Next

		ElseIf TableName = "Contact" Then

			ContValues =
				clsXMLDataBase.SelectQuery("Contact", "Name", sArray(i + 2),
							"ID,Address,Contact,Connection,Birthday")


			For x = 0 To If(ContValues Is Nothing, -1, ContValues.GetUpperBound(0))
				' check if exact same contact info
				If ContValues(x, 1) = sArray(i + 3) AndAlso
							ContValues(x, 2) = sArray(i + 4) AndAlso
							ContValues(x, 3) = sArray(i + 5) AndAlso
							ContValues(x, 4) = sArray(i + 6) Then
					iRecord = Val(ContValues(x, 0))
					If iRecord < delid Then
						clsXMLDataBase.RemoveNode("Contact", delid, True)
						delid = iRecord
					ElseIf iRecord > delid Then
						clsXMLDataBase.RemoveNode("Contact", iRecord, True)
					End If
				End If

			Next

		End If
	End Sub

	Public Sub DeleteWebRecords(ByVal table As String)

		Dim UriPath As String = clsShared.UriPrefix & "vlukeDelete.php"
		Dim Myclient As WebClient, values As Specialized.NameValueCollection
		Dim oXML As clsXMLCfgFile


		Myclient = New WebClient()
		Myclient.Headers.Add("user-agent", clsShared.UserAgent)

		values = New Specialized.NameValueCollection()

		oXML = New clsXMLCfgFile(clsShared.ConfigXmlFile)
		Try
			values.Add("uname", oXML.GetSingleItem("SyncUser"))
			values.Add("upass", oXML.GetSingleItem("SyncPass"))

			values.Add("Tbl", table)

			Dim data = Myclient.UploadValues(UriPath, values)

			Dim msg = Encoding.ASCII.GetString(data)
			If Len(msg) = 0 Then
				msg = "No web response for delete request"
			Else
				msg = msg & "... Click Synchronize to re-insert them"
			End If

			clsShared.Log("Web Response Delete: " & msg, False)

			' message must appear because it is response to the button
			MsgBox(msg)

		Catch ex As Exception
			clsShared.Log("Delete web records failed: " & ex.Message, True)
			MsgBox("Delete request failed: " & ex.Message)
		End Try

	End Sub

	''' <summary>
	''' Assumes a local record with this ID exists. Callers only get here after SelectQuery found
	''' one; otherwise RecordVals(0, 0) throws.
	''' </summary>
	Private Sub DoMerge(ByVal TableName As String, ByVal i As Integer, _
										ByVal sArray() As String)
		Dim RecordVals(,) As String

		If TableName = "Recurring" Then
			RecordVals =
			clsXMLDataBase.SelectQuery("Recurring", "ID", sArray(i + 1),
					   "Description,Occurs,Month1,Date1,Year1,DayNum,Period,Time")

			' insert the existing record inserts at the end but if they have
			' been made since the last refresh and sync, but not sync, 
			' then they will be lost forever when overwritten inthe update
			clsXMLDataBase.InsertNodeAtEnd("Recurring",
				  "Description,Occurs,Month1,Date1,Year1,DayNum,Period,Time",
				   RecordVals(0, 0) & vbCtrlA &
				   RecordVals(0, 1) & vbCtrlA &
				   RecordVals(0, 2) & vbCtrlA &
				   RecordVals(0, 3) & vbCtrlA &
				   RecordVals(0, 4) & vbCtrlA &
				   RecordVals(0, 5) & vbCtrlA &
				   RecordVals(0, 6) & vbCtrlA &
				   RecordVals(0, 7))

			clsXMLDataBase.UpdateNode("Recurring", sArray(i + 1),
					   "Description,Occurs,Month1,Date1,Year1,DayNum,Period,Time,Modified",
						sArray(i + 2) & vbCtrlA & sArray(i + 3) & vbCtrlA & sArray(i + 4) & vbCtrlA & sArray(i + 5) & vbCtrlA & sArray(i + 6) & vbCtrlA & sArray(i + 7) & vbCtrlA & sArray(i + 8) & vbCtrlA & sArray(i + 9) & vbCtrlA & sArray(i + 10))
		ElseIf TableName = "Contact" Then

			RecordVals =
			clsXMLDataBase.SelectQuery("Contact", "ID", sArray(i + 1),
					   "Name,Address,Contact,Connection,Birthday")

			' insert the existing record inserts at the end but if they have
			' been made since the last refresh and sync, but not sync, 
			' then they will be lost forever when overwritten inthe update
			' note that the insert at the end will wait for next update
			' to make the timestamp so there's no chance of being out of phase
			' as there are for the duplicator one that relied on this update
			' this time to provide the timestamp
			clsXMLDataBase.InsertNodeAtEnd("Contact", "Name,Address,Contact,Connection,Birthday",
					RecordVals(0, 0) & vbCtrlA &
					RecordVals(0, 1) & vbCtrlA &
					RecordVals(0, 2) & vbCtrlA &
					RecordVals(0, 3) & vbCtrlA &
					RecordVals(0, 4))

			clsXMLDataBase.UpdateNode("Contact", sArray(i + 1),
			   "Name,Address,Contact,Connection,Birthday,Modified",
				 sArray(i + 2) & vbCtrlA &
				 sArray(i + 3) & vbCtrlA &
				 sArray(i + 4) & vbCtrlA &
				 sArray(i + 5) & vbCtrlA &
				 sArray(i + 6) & vbCtrlA &
				 sArray(i + 7))
		End If

		clsShared.Log(sArray(i + 2) & " merged, synchronized", False)

	End Sub


	Private Function CheckVersion() As Boolean

		Dim UriPath As String = clsShared.UriPrefix & "vlukeVersion.php"
		Dim Myclient As WebClient, values As Specialized.NameValueCollection

		Myclient = New WebClient()
		Myclient.Headers.Add("user-agent", clsShared.UserAgent)

		values = New Specialized.NameValueCollection()

		Try
			Dim vers As String = My.Application.Info.Version.Major & "-" &
								  My.Application.Info.Version.Minor & "-" &
								  My.Application.Info.Version.Build & "-" &
								  My.Application.Info.Version.Revision

			values.Add("vlukeversion", vers)

			Dim data = Myclient.UploadValues(UriPath, values)

			Dim msg = Encoding.ASCII.GetString(data)

			' message will be url to downloaded version if needed
			clsShared.Download = msg
			If Len(msg) > 0 Then
				clsShared.Log(msg, False)
			End If
			Return True

		Catch ex As Exception
			clsShared.Log("Check version failed: " & ex.Message, True)
			Return False
		End Try

	End Function

	Private Function SelectQuerySync(ByVal TableName As String, ByVal WhereKey As String,
		ByVal WhereVal As String, ByVal Cols As String) As String(,)

		Dim i As Integer, n As Integer, saCols() As String
		Dim RecordVals(,) As String, RecordNode As XmlNode, RecNodes As XmlNodeList
		Dim atts As XmlAttributeCollection
		Dim att As XmlAttribute

		saCols = Split(Cols, ",")

		Try
			RecNodes = mxmlSyncDoc.SelectNodes(
			"/Vluke/" & TableName & "[@" & WhereKey & "=" & XPathLiteral(WhereVal) & "]")

			If Not RecNodes.Item(0) Is Nothing Then

				' resize the array to fit results
				ReDim RecordVals(RecNodes.Count - 1, UBound(saCols))


				For i = 0 To RecNodes.Count - 1

					RecordNode = RecNodes(i)
					atts = RecordNode.Attributes

					' run through the attributes of this record
					' one at a time
					For Each att In atts

						' find the index number for each listed attribute
						n = Array.IndexOf(saCols, att.Name)

						If n >= 0 Then _
							RecordVals(i, n) = att.Value

					Next

				Next

			Else
				' Callers read Nothing as "not in the sync file", including after the error below,
				' so InsertUpdate then sends the row as an insert.
				RecordVals = Nothing
			End If

		Catch ex As Exception
			MsgBox("clsSynchronize.SelectQuery:" & vbCrLf &
				   ex.Message, vbSystemModal)
			clsShared.Log("clsSynchronize.SelectQuery: " &
						   ex.Message, True)
			RecordVals = Nothing
		End Try

		Return RecordVals

	End Function

	Private Shared Function XPathLiteral(ByVal value As String) As String
		If value Is Nothing Then value = String.Empty
		If value.IndexOf(""""c) < 0 Then Return """" & value & """"
		If value.IndexOf("'"c) < 0 Then Return "'" & value & "'"
		' With both quote kinds present, the value is split at each double quote and rebuilt with
		' concat, because XPath 1.0 literals have no escape. Example: a"b'c becomes
		' concat("a",'"',"b'c").
		Return "concat(""" & value.Replace("""", """,'""',""") & """)"
	End Function

End Class
