Imports System.Xml
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Collections.Specialized

''' <summary>
''' Keeps one XML document, loaded from Registry.xml under DataDirectory, in memory for the life of
''' the object. Every query runs on that copy. Every save method writes the whole document back to
''' disk. The two page builders read item elements grouped under the root element Lannetro.
''' </summary>
Public Class clsRegistry
    ''' <summary>
    ''' The path is fixed when the object is created. The constructor, every Save call and the copy
    ''' made in SubmitPage all use it.
    ''' </summary>
    Private mstrWishFile As String = DataDirectory & "\Registry.xml"
    ''' <summary>
    ''' Set only in New. If loading fails, later calls that go through DocumentElement get a null
    ''' reference. GetSingleAttribute and SaveSingleAttribute catch and report that. The other
    ''' public methods let it reach their caller.
    ''' </summary>
    Private mxmlWishDoc As XmlDocument

    ''' <summary>
    ''' FileMode.Create truncates any existing file. The skeleton is only an XML declaration and an
    ''' empty Lannetro root, which is enough for Load to succeed and for every "/Lannetro/..." query
    ''' to find the root.
    ''' </summary>
    Private Sub CreateWishFile()
        Dim objWishFile As New StreamWriter( File.Open(mstrWishFile, FileMode.Create))

        ' With CRLF line endings the three lines total 65 bytes (40 + 12 + 13). That is above the
        ' 60-byte threshold in New, so a freshly created file is never recreated on the next
        ' start.
        objWishFile.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
        objWishFile.WriteLine("<Lannetro>")
        objWishFile.WriteLine("</Lannetro>")
        objWishFile.Close()
    End Sub

    ''' <summary>
    ''' Shared by ShowPage and SubmitPage. It returns the opening markup through the instructions
    ''' paragraph and leaves body and html open; GetFooter2 closes them.
    ''' </summary>
    Private Function GetHeading() As String
        Dim strHeading As String = GetSingleAttribute("Heading", "Text", "Example: Sam & Alex's Wish List")
        Dim strSubHeading As String = GetSingleAttribute("SubHeading", "Text", "Hi! The following is the current wish list. But please feel free to choose anything you like.")
        Dim strPicFile As String = GetSingleAttribute("PicFile", "Path", "")

        strPicFile = WebUtility.HtmlEncode(strPicFile.Substring(strPicFile.LastIndexOf("\") + 1))
        ' The heading is encoded once but used twice, in the title and in the h1.
        strHeading = WebUtility.HtmlEncode(strHeading)
        strSubHeading = WebUtility.HtmlEncode(strSubHeading)
        GetHeading = "<html xmlns=""http://www.w3.org/1999/xhtml""><head><title>" & strHeading & "</title></head>" & _
            "<body><div><h1 style=""text-align:center;"">" & strHeading & "</h1>" & _
            "<p style=""text-align:center;""><img style=""border:0;"" src=""" & strPicFile & """ alt=""" & strPicFile & """/></p>" + _
            "<p style=""margin-top:0in;margin-right:1.0in;margin-bottom:0in;margin-left:1.0in;font-size:16.0pt;"">" & _
            strSubHeading & "</p></div><p>&nbsp;</p><p align=""center"">To mark an item bought, check its check box and fill out its text box with the number purchased and/or a short comment." + _
            "<br />Then go to the bottom of the page, fill in the Access code and click the Submit button.</p>"
    End Function

    ''' <summary>
    ''' Closes the item table the caller opened. It then opens a nested table and leaves the
    ''' access-code cell open. The caller must write the closing "&lt;/td&gt;&lt;/tr&gt;..." markup
    ''' afterwards. SubmitPage puts its hidden inputs into that open cell.
    ''' </summary>
    Private Function GetFooter1() As String

        GetFooter1 = "</table><p align=""center"">In order for the item to be marked bought, it must be both checked and have something written in its text box.<br />" & _
            "If you have marked an item in error, leave it checked, clear its text box, then enter the access code and submit the form again.</p>" _
            & "<table align=""center""><tr><td  align=""center""><table><tr><td>Access code:</td><td><input type=""text"" name=""txtAccess"" />"
    End Function

    ''' <summary>
    ''' Closes body and html, so it must be the last thing written to a page.
    ''' </summary>
    Private Function GetFooter2() As String
        GetFooter2 = "<p style=""text-align: center;"">Problems with this web page? <a href=""mailto:webmaster@wishlist.example"">email web master</a></p>" & _
            "<p style=""text-align: center;""><a href=""../index.html"">Home</a></p></body></html>"
    End Function

    ''' <summary>
    ''' Maps the store name held in an item's second attribute to a gif name. It makes sure a
    ''' current copy of that gif sits in DataDirectory beside the generated pages, and returns the
    ''' name for the img src. A name not listed returns an empty string.
    ''' </summary>
    Private Function GetStorePic(ByVal vstrText As String) As String
        Dim dtLocalDate, dtWebDate As Date
        Dim strImage As String = String.Empty
        'Get the store image
        Select Case vstrText
            Case "Super Store"
                strImage = "SuperStore.gif"
            Case "the Bay"
                strImage = "theBay.gif"
            Case "Canadian Tire"
                strImage = "cdnTire.gif"
            Case "Sears"
                strImage = "Sears.gif"
            Case "Home Depot"
                strImage = "hmDepot.gif"
            Case "Michaels"
                strImage = "michaels.gif"
            Case "Rona"
                strImage = "rona.gif"
            Case "Walmart"
                strImage = "walmart.gif"
            Case "Zellers"
                strImage = "zellers.gif"
            Case "IKEA"
                strImage = "ikea.gif"
            Case "Toys r Us"
                strImage = "toysrus.gif"
            Case "Babies r Us"
                strImage = "babiesrus.gif"
            Case "Chapters"
                strImage = "Chapters.gif"
            Case "Mountain Equipment Co-op"
                strImage = "mec.gif"
            Case "which ever"
                strImage = "whichever.gif"
        End Select

        'Copy pic to wish list
        Try
            ' When both copies exist, the local one is refreshed only if the application's copy is
            ' newer. For example, a local copy written yesterday and an application copy written
            ' today gives dtLocalDate < dtWebDate, so the file is copied with overwrite.
            If My.Computer.FileSystem.FileExists(DataDirectory & "\" & strImage) AndAlso My.Computer.FileSystem.FileExists(GetFileInAppPath("graphics\" & strImage)) Then
                dtLocalDate = My.Computer.FileSystem.GetFileInfo(DataDirectory & "\" & strImage).LastWriteTime
                dtWebDate = My.Computer.FileSystem.GetFileInfo(GetFileInAppPath("graphics\" & strImage)).LastWriteTime
                ' Not >= means the local copy must be strictly older; equal timestamps skip the
                ' copy.
                If Not dtLocalDate >= dtWebDate Then
                    My.Computer.FileSystem.CopyFile(GetFileInAppPath("graphics\" & strImage), DataDirectory & "\" & strImage, True)
                End If
            ElseIf My.Computer.FileSystem.FileExists(GetFileInAppPath("graphics\" & strImage)) Then
                My.Computer.FileSystem.CopyFile(GetFileInAppPath("graphics\" & strImage), DataDirectory & "\" & strImage)
            Else
                ' This branch runs whenever the application's graphics copy is missing, even if a
                ' local copy exists. The name is still returned, so the page refers to it either
                ' way.
                MsgBox("Missing graphic " & strImage)
                Log("Missing graphic " & strImage, False)
            End If
        Catch ex As Exception
            ' Copy errors are reported and logged but not rethrown, and the image name is still
            ' returned.
            MsgBox("An error occured copying store graphic " & ex.Message)
            Log("An error occured store graphic " & ex.Message, True)
        End Try
        'Return image name
        Return strImage
    End Function

    ''' <summary>
    ''' Sends one file as a single multipart/form-data POST part and returns the server's response
    ''' body as text. SubmitPage scans that text for errors.
    ''' </summary>
    Private Function UploadFileEx(ByVal uploadFile As String, ByVal url As String, Optional ByVal fileFormName As String = "", Optional ByVal contentType As String = "", Optional ByVal queryString As NameValueCollection = Nothing, Optional ByVal cookies As CookieContainer = Nothing) As String
        ' Empty or missing form field name and content type fall back to "file" and a generic
        ' binary type.
        If fileFormName Is Nothing OrElse Len(fileFormName) = 0 Then
            fileFormName = "file"
        End If
        If contentType Is Nothing OrElse Len(contentType) = 0 Then
            contentType = "application/octet-stream"
        End If

        ' Each pair is appended with a trailing ampersand. For example {a=1, b=2} gives
        ' "?a=1&b=2&", and an empty collection gives just "?".
        Dim strQuery As String = String.Empty
        'Build the query string
        If queryString IsNot Nothing Then
            strQuery = "?"
            For Each strKey As String In queryString.Keys
                strQuery = strQuery & strKey & "=" & queryString.Get(strKey) & "&"
            Next
        End If

        Dim requestUri As New Uri(url & strQuery)
        ' The boundary is ten dashes plus the current tick count in hex, so it changes with every
        ' call over time.
        Dim strBoundary As String = "----------" & DateTime.Now.Ticks.ToString("x")
        Dim request As HttpWebRequest = CType(WebRequest.Create(requestUri), HttpWebRequest)
        request.UserAgent = UserAgent
        ' A Nothing container means no cookies are sent or kept.
        request.CookieContainer = cookies
        request.ContentType = "multipart/form-data; boundary=" & strBoundary
        request.Method = "POST"

        'Build the multipart header
        Dim sb As New StringBuilder()
        ' The part header reads "--boundary", then the Content-Disposition line with field and
        ' file name, then the Content-Type line, then a blank line. The file bytes follow directly
        ' after that blank line.
        sb.Append("--")
        sb.Append(strBoundary)
        sb.Append(vbCrLf)
        sb.Append("Content-Disposition: form-data; name=""")
        sb.Append(fileFormName)
        sb.Append("""; filename=""")
        ' Only the last path segment goes to the server as the file name, as in GetHeading.
        sb.Append(uploadFile.Substring(uploadFile.LastIndexOf("\") + 1))
        sb.Append("""")
        sb.Append(vbCrLf)
        sb.Append("Content-Type: ")
        sb.Append(contentType)
        sb.Append(vbCrLf)
        sb.Append(vbCrLf)

        Dim strPostHeader As String = sb.ToString()
        Dim bytPostHeader() As Byte = Encoding.UTF8.GetBytes(strPostHeader)
        ' The trailer goes after the file bytes and is counted in ContentLength below.
        Dim bytBoundary() As Byte = Encoding.ASCII.GetBytes(vbCrLf & "--" & strBoundary & vbCrLf)
        Dim fileStm As New FileStream(uploadFile, FileMode.Open, FileAccess.Read)
        ' ContentLength must equal the exact number of bytes written. For example, a 150-byte
        ' header, a 1000-byte file and a 46-byte trailer give 1196.
        request.ContentLength = bytPostHeader.Length + fileStm.Length + bytBoundary.Length

        ' The connection is opened here, and every write after this goes to the server.
        Dim requestStream As Stream = request.GetRequestStream()
        requestStream.Write(bytPostHeader, 0, bytPostHeader.Length)

        'Read the whole file
        Dim intLength As Integer = CInt(fileStm.Length)
        ' A VB array declared with an upper bound of intLength holds intLength + 1 bytes. Only
        ' intOffset bytes are sent.
        Dim bytBuffer(intLength) As Byte
        Dim intOffset As Integer = 0
        Dim intRead As Integer = fileStm.Read(bytBuffer, intOffset, intLength - intOffset)
        intOffset = intRead
        ' Read may return fewer bytes than asked, so the loop keeps adding to the offset until
        ' Read returns 0.
        Do While intRead > 0
            intRead = fileStm.Read(bytBuffer, intOffset, intLength - intOffset)
            intOffset += intRead
        Loop
        fileStm.Close()

        requestStream.Write(bytBuffer, 0, intOffset)
        requestStream.Write(bytBoundary, 0, bytBoundary.Length)
        requestStream.Close()

        ' GetResponse throws WebException for HTTP error statuses. SubmitPage's Catch handles it.
        Dim response As WebResponse = request.GetResponse()
        Dim responseStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(responseStream)
        Dim strResponse As String = reader.ReadToEnd()
        response.Close()
        Return strResponse
    End Function

    ''' <summary>
    ''' Makes sure the registry file exists with a root element, then loads it. Every other method
    ''' depends on this load.
    ''' </summary>
    Public Sub New()

        Try
            Dim objWishFile As New FileInfo(mstrWishFile)

            'If WishFile does not exist or empty
            If Not objWishFile.Exists OrElse objWishFile.Length < 60 Then
                CreateWishFile()
            End If
            ' The document is assigned before Load. If the XML is malformed, Load throws, the
            ' document stays empty with DocumentElement Nothing, and the error is reported below.
            mxmlWishDoc = New XmlDocument
            mxmlWishDoc.Load(mstrWishFile)
        Catch ex As Exception
            MsgBox("Error creating wish registry file: " & ex.Message, MsgBoxStyle.SystemModal)
            Log("Error creating wish registry file: " & ex.Message, True)
        End Try

    End Sub

    ''' <summary>
    ''' Settings are stored as single child elements of the root, each holding values as attributes
    ''' (for example Heading/Text or PicFile/Path). Only the first matching element is read.
    ''' </summary>
    Public Function GetSingleAttribute(ByVal strNode As String, ByVal strAttribute As String, ByVal strDefault As String) As String
        Dim xmlNode As XmlNode

        ' Assigned first, so a missing element and any caught exception both return the default.
        GetSingleAttribute = strDefault
        Try
            xmlNode = mxmlWishDoc.DocumentElement.SelectSingleNode("/Lannetro/" & strNode)
            If Not xmlNode Is Nothing Then
                ' If the element exists but lacks the attribute, Attributes(strAttribute) is
                ' Nothing. The resulting exception is caught and shown, and the default is
                ' returned.
                GetSingleAttribute = xmlNode.Attributes(strAttribute).Value
            End If
        Catch ex As Exception
            MsgBox("clsRegistry.GetSingleItem: " & ex.Message)
            Log("clsRegistry.GetSingleItem: " & ex.Message, True)
        End Try
    End Function

    ''' <summary>
    ''' Creates or updates one attribute on the first element named strNode. It appends a new
    ''' element under the root when none exists, then saves the whole file.
    ''' </summary>
    Public Sub SaveSingleAttribute(ByVal strNode As String, ByVal strAttribute As String, ByVal strValue As String)
        Dim xmlNode, xmlRow As XmlNode
        Dim xmlAttrib As Xml.XmlAttribute

        Try
            xmlNode = mxmlWishDoc.DocumentElement.SelectSingleNode("/Lannetro/" & strNode)
            If Not xmlNode Is Nothing Then
                'is the Attribute mentioned?
                If xmlNode.Attributes(strAttribute) IsNot Nothing Then
                    xmlNode.Attributes(strAttribute).Value = strValue
                Else
                    'Create new Attribute
                    xmlAttrib = mxmlWishDoc.CreateAttribute(strAttribute)
                    xmlAttrib.Value = strValue
                    xmlNode.Attributes.Append(xmlAttrib)
                End If
            Else
                xmlRow = mxmlWishDoc.DocumentElement.SelectSingleNode("/Lannetro")
                ' The new element is appended as the last child of the root.
                xmlNode = mxmlWishDoc.CreateElement(strNode)
                xmlAttrib = mxmlWishDoc.CreateAttribute(strAttribute)
                xmlAttrib.Value = strValue
                xmlNode.Attributes.Append(xmlAttrib)
                xmlRow.AppendChild(xmlNode)
            End If
            ' Saving happens on every call. If Save fails, the error is shown, but the in-memory
            ' change stays and is written by the next successful save.
            mxmlWishDoc.Save(mstrWishFile)
        Catch ex As Exception
            MsgBox("clsRegistry.SaveSingleAttribute: " & ex.Message)
            Log("clsRegistry.SaveSingleAttribute: " & ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns one "ID - Description" string per element named strNode, in document order. For
    ''' example &lt;Gifts ID="3" Description="Scarf"/&gt; gives "3 - Scarf". The result is Nothing
    ''' when there are no such elements.
    ''' </summary>
    Public Function SelectIDandDesc(ByVal strNode As String) As String()
        Dim xmlNodeList As XmlNodeList
        Dim xmlNode As XmlNode
        Dim xmlAttrs As XmlAttributeCollection
        Dim xmlAttr As XmlAttribute

        xmlNodeList = mxmlWishDoc.SelectNodes("/Lannetro/" & strNode)
        Dim strID As String = String.Empty
        Dim strDesc As String = String.Empty
        Dim i As Integer

        'If there are nodes
        If Not xmlNodeList.Item(0) Is Nothing Then
            Dim strRet(xmlNodeList.Count - 1) As String
            For i = 0 To xmlNodeList.Count - 1
                xmlNode = xmlNodeList(i)
                xmlAttrs = xmlNode.Attributes
                ' The loop stops as soon as both attributes are found, whatever their order on the
                ' element.
                For Each xmlAttr In xmlAttrs
                    If xmlAttr.Name = "ID" Then
                        strID = xmlAttr.Value
                    ElseIf xmlAttr.Name = "Description" Then
                        strDesc = xmlAttr.Value
                    End If
                    If Len(strID) > 0 AndAlso Len(strDesc) > 0 Then
                        strRet(i) = strID & " - " & strDesc
                        ' strID and strDesc are declared outside the element loop. Clearing them
                        ' here and below keeps one element's values from carrying into the next.
                        strID = String.Empty
                        strDesc = String.Empty
                        Exit For
                    End If
                Next
                ' An item without a description is still listed, by its ID.
                If strRet(i) Is Nothing Then
                    strRet(i) = strID & " - " & strDesc
                    strID = String.Empty
                    strDesc = String.Empty
                End If
            Next
            'Return the IDs array
            Return strRet
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the values of every attribute of the first element whose WhereAttr equals WhereVal,
    ''' in the element's attribute order rather than by name. The page builders read positions 0 to
    ''' 4 as ID, store, description, link and quantity.
    ''' </summary>
    Public Function SelectSingleNodeAttributes(ByVal strNode As String, ByVal WhereAttr As String, ByVal WhereVal As String) As String()
        Dim xmlRoot As XmlElement = mxmlWishDoc.DocumentElement

        'Get the node requested
        Dim xmlNode As XmlNode = xmlRoot.SelectSingleNode("/Lannetro/" & strNode & "[@" & WhereAttr & "=""" & WhereVal & """]")

        'If the node exists then read it
        If Not xmlNode Is Nothing Then
            Dim xmlAttributes As XmlAttributeCollection = xmlNode.Attributes
            ' A matched element always has at least the WhereAttr attribute, so the array is never
            ' empty.
            Dim strVals(xmlAttributes.Count - 1) As String
            Dim intAttr As Integer

            'Get the Attributes
            For intAttr = 0 To xmlAttributes.Count - 1
                strVals(intAttr) = xmlAttributes(intAttr).Value
            Next

            'Return the Attribute Array
            Return strVals
        End If

        'Return nothing if node doesn't exist
        Return Nothing
    End Function

    ''' <summary>
    ''' Attrs is a comma list of attribute names and Vals is the matching values split on vbCtrlA;
    ''' they pair by position, and the first value is the ID. There must be at least as many values
    ''' as names. Otherwise the indexing below throws, and so does the final Save, with no Try here.
    ''' </summary>
    Public Sub SaveAttributes(ByVal strNode As String, ByVal Attrs As String, ByVal Vals As String)
        'Split the comma delimited list into an array
        Dim AttrList() As String = Split(Attrs, ",")
        Dim xmlNode As XmlElement
        Dim strVals() As String = Split(Vals, vbCtrlA)
        Dim i As Integer
        Dim xmlRow As XmlNode

        'Get the node with the ID specified
        xmlNode = mxmlWishDoc.DocumentElement.SelectSingleNode("/Lannetro/" & strNode & "[@ID=""" & strVals(0) & """]")
        'If the node exists then update it
        If Not xmlNode Is Nothing Then
            'Loop through the Attributes and store the values
            For i = 0 To UBound(AttrList)
                ' An existing attribute keeps its position. A new one is added at the end, which
                ' shifts nothing that SelectSingleNodeAttributes reads by position.
                If xmlNode.Attributes.GetNamedItem(AttrList(i)) IsNot Nothing Then
                    xmlNode.Attributes.GetNamedItem(AttrList(i)).Value = strVals(i)
                Else
                    xmlNode.SetAttribute(AttrList(i), strVals(i))
                End If
            Next
        Else
            'find a Free ID
            i = 1
            xmlNode = mxmlWishDoc.DocumentElement.SelectSingleNode("/Lannetro/" & strNode & "[@ID=""" & i & """]")
            Do While Not xmlNode Is Nothing
                i += 1
                xmlNode = mxmlWishDoc.DocumentElement.SelectSingleNode("/Lannetro/" & strNode & "[@ID=""" & i & """]")
            Loop
            ' The incoming ID is replaced by the free one, so a new item never keeps the ID the
            ' caller supplied.
            strVals(0) = i

            xmlRow = mxmlWishDoc.DocumentElement.SelectSingleNode("/Lannetro")
            ' New items are appended as the last child of the root, so they list after existing
            ' ones.
            xmlNode = xmlRow.AppendChild(mxmlWishDoc.CreateElement(strNode))
            'Loop through the Attributes and store the values
            For i = 0 To UBound(AttrList)
                xmlNode.SetAttribute(AttrList(i), strVals(i))
            Next
        End If
        mxmlWishDoc.Save(mstrWishFile)
    End Sub

    ''' <summary>
    ''' Deletes the first element named strNode with the given ID and saves. When nothing matches,
    ''' the file is not rewritten.
    ''' </summary>
    Public Sub RemoveWishNode(ByVal strNode As String, ByVal strID As String)
        Dim xmlRoot As XmlNode = mxmlWishDoc.DocumentElement.SelectSingleNode("/Lannetro")

        'Get the node with the ID specified
        Dim xmlNode As XmlElement = mxmlWishDoc.DocumentElement.SelectSingleNode("/Lannetro/" & strNode & "[@ID=""" & strID & """]")

        If Not xmlNode Is Nothing Then
            ' Every item element is a direct child of the root, so it can be removed from there.
            xmlRoot.RemoveChild(xmlNode)
            mxmlWishDoc.Save(mstrWishFile)
        End If
    End Sub

    ''' <summary>
    ''' Builds a local HTML preview with the same layout as SubmitPage, but with unnamed form
    ''' controls, no form element and no PHP, then opens it for review.
    ''' </summary>
    Public Sub ShowPage()
        Dim objCfg As New clsXMLCfgFile(ConfigXmlFile)
        Dim objWebPage As StreamWriter = Nothing
        ' The file is named after the SyncUser setting; for example "jo" gives
        ' DataDirectory\jo.html.
        Dim strFileName As String = DataDirectory & "\" & objCfg.GetSingleItem("SyncUser") & ".html"

        Try

            'Create web page
            objWebPage = New StreamWriter(File.Open(strFileName, FileMode.Create))

            'Add the heading
            objWebPage.WriteLine(GetHeading)

            'Start the table
            objWebPage.WriteLine("<table width=""100%"" border=""1"" cellspacing=""0"" cellpadding=""0"">")
            objWebPage.WriteLine("<tr><th align=""center"">Store</th>")
            ' Four columns: store logo, description (70% of the width), quantity and the bought
            ' controls.
            objWebPage.WriteLine("<th style=""width: 70%"" /><th align=""center"">&nbsp;Quantity&nbsp;</th>")
            objWebPage.WriteLine("<th align=""center"">Bought</th></tr>")

            'Loop through the headings
            For i As Integer = 0 To WebPageHeadings.GetUpperBound(0)
                'Get the Store IDs in the table
                Dim strIDs() As String = SelectIDandDesc(WebPageHeadings(i))

                'If there are nodes
                If Not strIDs Is Nothing AndAlso Not strIDs(0) Is Nothing Then
                    'Add store heading
                    objWebPage.WriteLine("<tr><td colspan=""2"" align=""center"" style=""text-decoration: underline"">")
                    objWebPage.WriteLine("<h2>" & WebPageHeadings(i) & "</h2></td><td /><td /></tr>")

                    'Loop through the stores in the ArrayGet the Store IDs in the table
                    For j As Integer = 0 To strIDs.GetUpperBound(0)
                        ' The ID is recovered by cutting at the first " -". For example "12 -
                        ' Lamp" gives "12", and the element is then read again by that ID.
                        Dim vals() As String = SelectSingleNodeAttributes(WebPageHeadings(i), "ID", strIDs(j).Substring(0, strIDs(j).IndexOf(" -")))

                        'If there are nodes
                        If Not vals Is Nothing AndAlso Not vals(0) Is Nothing Then
                            ' GetStorePic also copies the store gif into DataDirectory beside this
                            ' page. An item with fewer than five attributes makes the index throw,
                            ' which abandons the whole preview through the Catch below.
                            objWebPage.WriteLine("<tr><td ><img src=""" & WebUtility.HtmlEncode(GetStorePic(vals(1))) & """ alt=""" & WebUtility.HtmlEncode(vals(1)) & """ width=""108"" height=""28"" /></td>")
                            objWebPage.WriteLine("<td style=""padding-right: 8px; padding-left: 8px;"">")
                            ' The link attribute is optional; an empty one leaves the description
                            ' as plain text.
                            If Len(vals(3)) > 0 Then
                                'Add hyperlink where provided
                                objWebPage.WriteLine("<a href=""" & WebUtility.HtmlEncode(vals(3)) & """>")
                                objWebPage.WriteLine(WebUtility.HtmlEncode(vals(2)) & "</a></td><td align=""center"">" & WebUtility.HtmlEncode(vals(4)) & "</td>")
                            Else
                                objWebPage.WriteLine(WebUtility.HtmlEncode(vals(2)) & "</td><td align=""center"">" & WebUtility.HtmlEncode(vals(4)) & "</td>")
                            End If
                            ' These controls have no names because the preview is never submitted.
                            objWebPage.WriteLine("<td align=""center""><input type=""checkbox"" />")
                            objWebPage.WriteLine("<input type=""text"" />")
                            objWebPage.WriteLine("</td></tr>")
                        End If
                    Next
                End If
            Next
            ' The following lines close the access-code cell GetFooter1 left open, add the submit
            ' cell and close both nested tables.
            objWebPage.WriteLine(GetFooter1)
            objWebPage.WriteLine("</td></tr><tr >" & _
                                "<td colspan=""2"" align=""center"">")
            objWebPage.WriteLine("<input type=""submit"" value=""Submit Checked Item"" /></td>")
            objWebPage.WriteLine("</tr></table></td></tr></table>")

            objWebPage.WriteLine(GetFooter2)
            ' Closed and set to Nothing so the Finally block does not close it a second time.
            objWebPage.Close()
            objWebPage = Nothing

            'Bring it up for the user to review
            OpenPage(strFileName)
        Catch ex As Exception
            ' On failure the Finally block closes the writer and leaves a partly written file.
            MsgBox("Error occurred while previewing web page: " & ex.Message)
            Log("Error occurred while previewing web page: " & ex.Message, True)
        Finally
            If Not objWebPage Is Nothing Then
                objWebPage.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Generates a PHP page that marks already-bought items from a server-side database. It copies
    ''' the registry XML under the SyncUser name, uploads the files whose saved timestamps changed,
    ''' and opens the live page.
    ''' </summary>
    Public Sub SubmitPage()
        Dim objCfg As New clsXMLCfgFile(ConfigXmlFile)
        Dim objWebPage As StreamWriter = Nothing
        Dim strPHPFile As String = DataDirectory & "\" & objCfg.GetSingleItem("SyncUser") & ".php"

        ' This runs before the Try, so an exception from Encrypt reaches the caller. The encrypted
        ' code is embedded in the generated deco function.
        Dim strAccessCode As String = Encrypt(GetSingleAttribute("Access", "Code", ""), "Wish")

        Try
            'Create web pages
            objWebPage = New StreamWriter(File.Open(strPHPFile, FileMode.Create))

            'Create database lookup script
            objWebPage.WriteLine("<?php require(""connect.php"");")
            objWebPage.WriteLine("mysql_select_db(""local_bands"", $con);")
            ' Backslashes are doubled before quotes are escaped. For example O'Neil becomes
            ' O\'Neil; in the reverse order it would become O\\'Neil, which ends the PHP literal
            ' early.
            objWebPage.WriteLine("$sql = ""SELECT * FROM registry WHERE user = '"" . mysql_real_escape_string('" & Replace(Replace(objCfg.GetSingleItem("SyncUser"), "\", "\\"), "'", "\'") & "', $con) . ""'"";")
            objWebPage.WriteLine("$result = mysql_query($sql,$con) or die('Query failed!');")
            ' $tbldata and $tblbought are parallel arrays indexed by $i. $tbldata holds
            ' "heading,id" keys and $tblbought holds the stored bought value; the rows overwrite
            ' the seed entries from index 0.
            objWebPage.WriteLine("$tbldata=array(""a,b,c,d"");")
            objWebPage.WriteLine("$tblbought=array(""d"");")
            objWebPage.WriteLine("$i=0;")
            objWebPage.WriteLine("while($row = mysql_fetch_array($result)) {")
            objWebPage.WriteLine("$tbldata[$i] = $row['heading'] . "","" .  $row['id'];")
            objWebPage.WriteLine("$tblbought[$i] = $row['bought'];")
            objWebPage.WriteLine("$i++; }")
            objWebPage.WriteLine("mysql_close($con);")
            objWebPage.WriteLine("$comment="""";")
            ' IsChecked finds the row whose key matches and sets the global $comment through
            ' UserString. It returns grey when a comment exists and white otherwise. The checkbox
            ' code later in the same row reads $comment, so IsChecked must run first in each row.
            objWebPage.WriteLine("function IsChecked($str){")
            objWebPage.WriteLine("$ret=""#FFFFFF"";")
            objWebPage.WriteLine("$i=0;")
            objWebPage.WriteLine("global $tbldata, $tblbought, $comment;")
            objWebPage.WriteLine("$comment="""";")
            objWebPage.WriteLine("foreach( $tbldata as $value ){")
            objWebPage.WriteLine("if ( $str == $value ) {")
            objWebPage.WriteLine("$comment = UserString($tblbought[$i]);")
            objWebPage.WriteLine("if ($comment != """") {$ret=""#C0C0C0"";}")
            objWebPage.WriteLine("break; }")
            objWebPage.WriteLine("$i++;" & vbTab & "}")
            objWebPage.WriteLine("return $ret; }")
            ' The PHP block closes here, before the heading, so the script runs before any HTML is
            ' sent.
            objWebPage.WriteLine("function deco() { return Encrypt(""" & strAccessCode & """,""Zalnezo"");}?>")

            'Add the heading
            objWebPage.WriteLine(GetHeading)

            'Add the form
            objWebPage.WriteLine("<form method=""post"" action=""insertwish.php"" name=""registry"">")

            'Start the table
            objWebPage.WriteLine("<table width=""100%"" border=""1"" cellspacing=""0"" cellpadding=""0"">")
            objWebPage.WriteLine("<tr><th align=""center"">Store</th>")
            objWebPage.WriteLine("<th style=""width: 70%"" /><th align=""center"">&nbsp;Quantity&nbsp;</th>")
            objWebPage.WriteLine("<th align=""center"">Bought</th></tr>")

            'Loop through the headings
            For i As Integer = 0 To WebPageHeadings.GetUpperBound(0)
                'Get the Store IDs in the table
                Dim strIDs() As String = SelectIDandDesc(WebPageHeadings(i))

                'If there are nodes
                If Not strIDs Is Nothing AndAlso Not strIDs(0) Is Nothing Then
                    'Add store heading
                    objWebPage.WriteLine("<tr><td colspan=""2"" align=""center"" style=""text-decoration: underline"">")
                    objWebPage.WriteLine("<h2>" & WebPageHeadings(i) & "</h2></td><td /><td /></tr>")

                    'Loop through the stores in the ArrayGet the Store IDs in the table
                    For j As Integer = 0 To strIDs.GetUpperBound(0)
                        Dim vals() As String = SelectSingleNodeAttributes(WebPageHeadings(i), "ID", strIDs(j).Substring(0, strIDs(j).IndexOf(" -")))

                        'If there are nodes
                        If Not vals Is Nothing AndAlso Not vals(0) Is Nothing Then
                            objWebPage.WriteLine("<tr><td ><img src=""" & WebUtility.HtmlEncode(GetStorePic(vals(1))) & """ alt=""" & WebUtility.HtmlEncode(vals(1)) & """ width=""108"" height=""28"" /></td>")
                            ' The key "heading,id", for example "Gifts,3", is escaped as on the
                            ' query line. It must match the $row['heading'] . "," . $row['id']
                            ' format for the highlight to apply.
                            objWebPage.WriteLine("<td bgcolor=""<?php echo IsChecked('" & Replace(Replace(WebPageHeadings(i) & "," & vals(0), "\", "\\"), "'", "\'") & "'); ?>"" style=""padding-right: 8px; padding-left: 8px;"">")
                            If Len(vals(3)) > 0 Then
                                'Add hyperlink where provided
                                objWebPage.WriteLine("<a href=""" & WebUtility.HtmlEncode(vals(3)) & """>")
                                objWebPage.WriteLine(WebUtility.HtmlEncode(vals(2)) & "</a></td><td align=""center"">" & WebUtility.HtmlEncode(vals(4)) & "</td>")
                            Else
                                objWebPage.WriteLine(WebUtility.HtmlEncode(vals(2)) & "</td><td align=""center"">" & WebUtility.HtmlEncode(vals(4)) & "</td>")
                            End If
                            ' An empty $comment renders the checkbox unchecked, and a stored
                            ' comment renders it checked. The checkbox value and the text box name
                            ' are both the same key, so the form handler can pair them.
                            objWebPage.WriteLine("<td align=""center""><?php if($comment=="""") { ?>")
                            objWebPage.WriteLine("<input type=""checkbox"" name=""bought[]"" value=""" & _
                                                    WebUtility.HtmlEncode(WebPageHeadings(i) & "," & vals(0)) & """  />")
                            objWebPage.WriteLine("<?php } else { ?>")
                            objWebPage.WriteLine("<input type=""checkbox"" name=""bought[]"" value=""" & _
                                                    WebUtility.HtmlEncode(WebPageHeadings(i) & "," & vals(0)) & """ checked=""checked"" />")
                            objWebPage.WriteLine("<?php } ?>")
                            objWebPage.WriteLine("<input type=""text"" name=""" & _
                                                 WebUtility.HtmlEncode(WebPageHeadings(i) & "," & vals(0)) & """ value=""<?php echo $comment; ?>"" />")
                            objWebPage.WriteLine("</td></tr>")
                        End If
                    Next
                End If
            Next

            objWebPage.WriteLine(GetFooter1)
            ' Both hidden fields go inside the access-code cell GetFooter1 left open.
            objWebPage.WriteLine("<input type=""hidden"" name=""deco"" value=""<?php echo deco(); ?>"" />")
            objWebPage.WriteLine("<input type=""hidden"" name=""page"" value=""" & WebUtility.HtmlEncode(objCfg.GetSingleItem("SyncUser")) & """ />")
            objWebPage.WriteLine("</td></tr><tr >" & _
                                "<td colspan=""2"" align=""center"">")
            objWebPage.WriteLine("<input type=""submit"" value=""Submit Checked Item"" /></td>")
            objWebPage.WriteLine("</tr></table></td></tr></table></form>")
            objWebPage.WriteLine(GetFooter2)
            objWebPage.Close()
            objWebPage = Nothing

            'Upload the php and xml files
            Dim strXML As String = DataDirectory & "\" & objCfg.GetSingleItem("SyncUser") & ".xml"
            ' The registry is uploaded as a copy named after the user, for example jo.xml,
            ' overwriting any earlier copy.
            My.Computer.FileSystem.CopyFile(mstrWishFile, strXML, True)

            Dim strRet As String = String.Empty
            ' Every "/sam" in UriPrefix is replaced case-sensitively with "/registry", so a prefix
            ' ending in "/sam/" yields ".../registry/registry.php".
            Dim strURL As String = Replace(UriPrefix, "/sam", "/registry", , , CompareMethod.Binary) & "registry.php"
            Dim strPic As String = GetSingleAttribute("PicFile", "Path", "")

            ' The PHP and XML are uploaded only when the XML file date, formatted to the second,
            ' differs from the WishDate setting. WishDate is updated only after both uploads
            ' return without an exception.
            If Not Format(FileDate(strXML), "MM/dd/yyyy HH:mm:ss") = objCfg.GetSingleItem("WishDate") Then
                strRet = UploadFileEx(strPHPFile, strURL)
                strRet &= vbCrLf & UploadFileEx(strXML, strURL)
                objCfg.SaveSingleItem("WishDate", Format(FileDate(strXML), "MM/dd/yyyy HH:mm:ss"))
            End If
            ' The picture is uploaded on its own date check against PicDate, and only if the file
            ' exists. GetHeading refers to it by bare file name.
            If FileExists(strPic) AndAlso Not Format(FileDate(strPic), "MM/dd/yyyy HH:mm:ss") = objCfg.GetSingleItem("PicDate") Then
                strRet &= vbCrLf & UploadFileEx(strPic, strURL)
                objCfg.SaveSingleItem("PicDate", Format(FileDate(strPic), "MM/dd/yyyy HH:mm:ss"))
            End If

            Log(strRet)

            'If there was an error
            If strRet.IndexOf("!") >= 0 Then
                MsgBox(strRet)
            Else
                'start web browser with web page
                strURL = Replace(UriPrefix, "/sam", "/registry", , , CompareMethod.Binary) & objCfg.GetSingleItem("SyncUser") & ".php"
                OpenPage(strURL)
            End If
        Catch ex As Exception
            ' This also catches WebException from UploadFileEx. Finally closes the writer if
            ' generation stopped partway.
            MsgBox("Connect failed. Unable to upload web page: " & ex.Message)
            Log("Connect failed. Unable to upload web page: " & ex.Message, True)
        Finally
            If Not objWebPage Is Nothing Then
                objWebPage.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Asks registrydwnld.php for the user's XML file and saves the reply as
    ''' DataDirectory\&lt;SyncUser&gt;.xml. It does not touch Registry.xml or the loaded document.
    ''' It returns True only when the reply contains an XML declaration.
    ''' </summary>
    Public Function RetrievePage() As Boolean
        Dim URL As String = String.Concat(Replace(UriPrefix, "/sam", "/registry", , , CompareMethod.Binary), "registrydwnld.php")
        Dim client As New Net.WebClient()
        client.Headers.Add("user-agent", UserAgent)
        Dim data As New Collections.Specialized.NameValueCollection
        Dim objCfg As New clsXMLCfgFile(ConfigXmlFile)

        Try
            data.Add("filename", String.Concat(objCfg.GetSingleItem("SyncUser"), ".xml"))

            ' UploadValues sends the fields as a form-encoded POST and returns the raw response
            ' bytes.
            Dim bytRet() As Byte = client.UploadValues(URL, data)

            Dim strXMLFile As String = String.Concat(DataDirectory, "\", objCfg.GetSingleItem("SyncUser"), ".xml")
            Dim strResult = System.Text.Encoding.UTF8.GetString(bytRet)
            ' The reply is accepted if the exact declaration appears anywhere in it, using the
            ' same declaration CreateWishFile writes.
            If strResult.IndexOf("<?xml version=""1.0"" encoding=""utf-8""?>") >= 0 Then
                ' False overwrites any earlier downloaded copy.
                Using writer As New StreamWriter(strXMLFile, False)
                    writer.Write(strResult)
                    writer.Close()
                End Using
                Return True
            Else
                MsgBox("Retrieving page failed: Data not found!")
                ' The full response text is logged, so a server error message can be read there.
                Log("Retrieving page failed: " & strResult)
                Return False
            End If
        Catch ex As Exception
            MsgBox(String.Concat("Retrieving page failed: ", ex.Message))
            Log(String.Concat("Retrieving page failed: ", ex.Message), True)
            Return False
        End Try

    End Function

End Class
