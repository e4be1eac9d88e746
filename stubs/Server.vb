' Stand-in for the web server that Valdefen synchronizes with and publishes its wish list to; the
' real server cannot be had. It answers the same pages from what it keeps in its data folder:
'   accounts.txt       one "name:password" line per account
'   version.txt        the latest program version, e.g. 1.2.0.0 (none: no notice)
'   <name>.xml         each account's recurring and contact records
'   registry\          the files uploaded to /registry/registry.php
' Usage: mono ValdefenServer.exe [port, 8080] [data folder, stubdata]
Imports System.Net
Imports System.Text
Imports System.Xml

Module Server

    Private mstrData As String
    Private ReadOnly Fields As New Dictionary(Of String, String()) From {
        {"recurring", {"Description", "Occurs", "Month1", "Date1", "Year1", "DayNum", "Period", "Time"}},
        {"contact", {"Name", "Address", "Contact", "Connection", "Birthday"}}}
    Private ReadOnly UsDate As New Globalization.CultureInfo("en-US")
    Private ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

    Sub Main(ByVal args() As String)
        Dim strPort As String = If(args.Length > 0, args(0), "8080")
        mstrData = Path.GetFullPath(If(args.Length > 1, args(1), "stubdata"))
        Directory.CreateDirectory(Path.Combine(mstrData, "registry"))

        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & strPort & "/")
        listener.Prefixes.Add("http://localhost:" & strPort & "/")
        listener.Start()
        Console.WriteLine("Valdefen web stand-in on http://127.0.0.1:" & strPort & "/, data in " & mstrData)
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                Dim reply As Byte() = Answer(ctx.Request)
                Console.WriteLine(ctx.Request.HttpMethod & " " & ctx.Request.Url.AbsolutePath)
                If reply Is Nothing Then
                    ctx.Response.StatusCode = 404
                    reply = Encoding.UTF8.GetBytes("Not found!")
                End If
                ctx.Response.OutputStream.Write(reply, 0, reply.Length)
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                ctx.Response.StatusCode = 500
            End Try
            ctx.Response.Close()
        Loop
    End Sub

    Private Function Answer(ByVal req As HttpListenerRequest) As Byte()
        Dim strPath As String = req.Url.AbsolutePath
        If strPath = "/registry/registry.php" Then Return Encoding.UTF8.GetBytes(Upload(req))

        Dim body As String = New StreamReader(req.InputStream, Encoding.UTF8).ReadToEnd()
        Dim f As New Dictionary(Of String, String)
        For Each pair As String In body.Split("&"c)
            Dim kv() As String = pair.Split({"="c}, 2)
            If kv.Length = 2 Then f(Decode(kv(0))) = Decode(kv(1))
        Next

        Select Case strPath
            Case "/sam/vlukeVersion.php"
                Return Encoding.UTF8.GetBytes(Version(f))
            Case "/sam/vlukeFetch.php", "/sam/vlukeInsert.php", "/sam/vlukeUpdate.php", "/sam/vlukeDelete.php"
                Return Encoding.UTF8.GetBytes(Records(strPath.Substring(5).Replace(".php", ""), f))
            Case "/registry/registrydwnld.php"
                Return If(KeptFile(Value(f, "filename")), Encoding.UTF8.GetBytes("File not found!"))
        End Select
        If req.HttpMethod = "GET" AndAlso strPath.StartsWith("/registry/") Then Return KeptFile(strPath.Substring(10))
        Return Nothing
    End Function

    Private Function Decode(ByVal s As String) As String
        Return Uri.UnescapeDataString(s.Replace("+", " "))
    End Function

    Private Function Value(ByVal f As Dictionary(Of String, String), ByVal strKey As String) As String
        Dim s As String = Nothing
        f.TryGetValue(strKey, s)
        Return If(s, String.Empty)
    End Function

    ''' <summary>
    ''' A line naming the newer version when version.txt holds one later than the posted version.
    ''' </summary>
    Private Function Version(ByVal f As Dictionary(Of String, String)) As String
        Dim strFile As String = Path.Combine(mstrData, "version.txt")
        If Not File.Exists(strFile) Then Return String.Empty
        Dim latest As Version = System.Version.Parse(File.ReadAllText(strFile).Trim)
        If latest > System.Version.Parse(Value(f, "vlukeversion").Replace("-", ".")) Then
            Return "Version " & latest.ToString & " is available"
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' vlukeFetch, vlukeInsert, vlukeUpdate and vlukeDelete on the account's records of table Tbl.
    ''' </summary>
    Private Function Records(ByVal strPage As String, ByVal f As Dictionary(Of String, String)) As String
        Dim strUser As String = Value(f, "uname")
        Dim strAccounts As String = Path.Combine(mstrData, "accounts.txt")
        If Len(strUser) = 0 OrElse Not File.Exists(strAccounts) OrElse
            Not File.ReadAllLines(strAccounts).Contains(strUser & ":" & Value(f, "upass")) Then
            Return "Wrong user name / password!"
        End If
        Dim strTbl As String = Value(f, "Tbl")
        If Not Fields.ContainsKey(strTbl) Then Return "Unknown table " & strTbl & "!"

        Dim strFile As String = Path.Combine(mstrData, strUser & ".xml")
        Dim doc As New XmlDocument
        If File.Exists(strFile) Then doc.Load(strFile) Else doc.LoadXml("<records/>")
        Dim rec As XmlElement = CType(doc.DocumentElement.SelectSingleNode(strTbl & "[@ID='" & Val(Value(f, "ID")) & "']"), XmlElement)
        Dim strReply As String

        Select Case strPage
            Case "vlukeFetch"
                Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes(strTbl)
                If nodes.Count = 0 Then Return "No " & strTbl & " records on the web yet"
                Dim dtSince As Date = Date.Parse(Value(f, "InDate"), UsDate)
                Dim tokens As New List(Of String)
                For Each node As XmlElement In nodes
                    If Date.Parse(node.GetAttribute("Modified"), UsDate) > dtSince Then
                        tokens.Add(strTbl)
                        tokens.Add(node.GetAttribute("ID"))
                        tokens.AddRange(Fields(strTbl).Select(Function(fld) node.GetAttribute(fld)))
                        tokens.Add(node.GetAttribute("Modified"))
                    End If
                Next
                Return String.Join(ChrW(27), tokens)
            Case "vlukeInsert"
                If rec IsNot Nothing Then Return "Record found"
                rec = CType(doc.DocumentElement.AppendChild(doc.CreateElement(strTbl)), XmlElement)
                rec.SetAttribute("ID", CStr(Val(Value(f, "ID"))))
                strReply = "Record inserted"
            Case "vlukeUpdate"
                If rec Is Nothing Then Return "Record not found"
                strReply = "Record updated"
            Case Else
                Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes(strTbl)
                For Each node As XmlNode In nodes
                    doc.DocumentElement.RemoveChild(node)
                Next
                strReply = nodes.Count & " " & strTbl & " records deleted"
        End Select

        If rec IsNot Nothing Then
            For Each fld As String In Fields(strTbl).Concat({"Modified"})
                rec.SetAttribute(fld, Value(f, fld))
            Next
        End If
        doc.Save(strFile)
        Return strReply
    End Function

    ''' <summary>
    ''' Keeps the one file of a multipart upload in the registry folder.
    ''' </summary>
    Private Function Upload(ByVal req As HttpListenerRequest) As String
        Dim strBoundary As String = req.ContentType.Substring(req.ContentType.IndexOf("boundary=") + 9)
        Dim body As String = Latin1.GetString(New BinaryReader(req.InputStream).ReadBytes(CInt(req.ContentLength64)))
        Dim intName As Integer = body.IndexOf("filename=""") + 10
        Dim strName As String = Path.GetFileName(body.Substring(intName, body.IndexOf("""", intName) - intName))
        Dim intStart As Integer = body.IndexOf(vbCrLf & vbCrLf, intName) + 4
        Dim intEnd As Integer = body.LastIndexOf(vbCrLf & "--" & strBoundary)

        File.WriteAllBytes(Path.Combine(mstrData, "registry", strName), Latin1.GetBytes(body.Substring(intStart, intEnd - intStart)))
        Return "File " & strName & " uploaded"
    End Function

    Private Function KeptFile(ByVal strName As String) As Byte()
        Dim strFile As String = Path.Combine(mstrData, "registry", Path.GetFileName(strName))
        If Len(strName) = 0 OrElse Not File.Exists(strFile) Then Return Nothing
        Return File.ReadAllBytes(strFile)
    End Function

End Module
