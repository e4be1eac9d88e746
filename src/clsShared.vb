''' <summary>
''' Settings, paths and small helpers shared by every form and class.
''' </summary>
Public Module clsShared

    Public DataDirectory As String = MakeDataDirectory()
    ''' <summary>
    ''' The selected name's data file, set by the main form.
    ''' </summary>
    Public EventXmlFile As String = String.Empty
    Public EventForm As frmEvents
    ''' <summary>
    ''' The version notice from the web, shown in today's list.
    ''' </summary>
    Public Download As String = String.Empty
    Public LatestSyncDate As String = String.Empty
    Public NameLicensed As Boolean
    Public gblnIceBlue As Boolean = False
    Public WebPageHeadings() As String = {"Household", "Clothing", "Toys", "Books", "Electronics", "Other"}
    Public UserAgent As String = "Valdefen/" & Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString
    Public ReadOnly vbCtrlA As String = Chr(1)

    Private Function MakeDataDirectory() As String
        Dim strDir As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Valdefen"
        IO.Directory.CreateDirectory(strDir)
        Return strDir
    End Function

    Public ReadOnly Property ConfigXmlFile() As String
        Get
            Return DataDirectory & "\config.xml"
        End Get
    End Property

    ''' <summary>
    ''' The web address ending in "/sam/", from the config item "UriPrefix".
    ''' </summary>
    Public ReadOnly Property UriPrefix() As String
        Get
            Dim strUri As String = New clsXMLCfgFile(ConfigXmlFile).GetSingleItem("UriPrefix")
            If Len(strUri) = 0 Then strUri = "http://localhost:8080/sam/"
            Return strUri
        End Get
    End Property

    Public Sub Log(ByVal strText As String, Optional ByVal blnError As Boolean = False)
        IO.File.AppendAllText(DataDirectory & "\Valdefen.log", Format(Now, "yyyy-MM-dd HH:mm:ss") & _
            IIf(blnError, " ERROR ", " ") & strText & vbCrLf)
    End Sub

    ''' <summary>
    ''' Reads "M/d/yyyy" or "M,d,yyyy" as en-US; anything else gives Nothing (#12:00:00 AM#).
    ''' </summary>
    Public Function ConvertEn_US_ToDate(ByVal strDate As String) As Date
        Dim dtRet As Date
        Date.TryParseExact(strDate, New String() {"M/d/yyyy", "M,d,yyyy"}, _
            New Globalization.CultureInfo("en-US"), Globalization.DateTimeStyles.None, dtRet)
        Return dtRet
    End Function

    Public Function GetFileInAppPath(ByVal strName As String) As String
        Dim strPath As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) & "\" & strName
        If FileExists(strPath) Then Return strPath
        Return String.Empty
    End Function

    ''' <summary>
    ''' Makes text safe inside the quoted href='about:...' of the day list.
    ''' </summary>
    Public Function SafeString(ByVal strText As String) As String
        Return Net.WebUtility.HtmlEncode(Uri.EscapeDataString(strText)).Replace("'", "%27")
    End Function

    ''' <summary>
    ''' With Ice Blue, buttons take the colours the forms' Buttons_EnabledChanged handlers use.
    ''' </summary>
    Public Sub SetTheme(ByVal ctlParent As Control)
        For Each ctl As Control In ctlParent.Controls
            If TypeOf ctl Is Button Then
                If Not gblnIceBlue Then
                    ctl.BackColor = SystemColors.Control
                    ctl.ForeColor = SystemColors.ControlText
                ElseIf ctl.Enabled Then
                    ctl.BackColor = Color.AliceBlue
                    ctl.ForeColor = Color.Navy
                Else
                    ctl.BackColor = Color.WhiteSmoke
                    ctl.ForeColor = Color.Gray
                End If
            End If
            SetTheme(ctl)
        Next
    End Sub

    ''' <summary>
    ''' Opens a page or file as the desktop does. Mono's shell execute finds no handler for one, so
    ''' there xdg-open is started with the path as Linux writes it.
    ''' </summary>
    Public Sub OpenPage(ByVal strPage As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", """" & strPage.Replace("\", "/") & """")
        Else
            Process.Start(strPage, String.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Clears a bound list's selection. Under Mono, -1 set from a later entry selects the first
    ''' entry instead, so the first is selected first, unseen by the list's handler.
    ''' </summary>
    Public Sub ClearSelection(ByVal lst As ListBox, ByVal handler As EventHandler)
        If lst.SelectedIndex > 0 Then
            RemoveHandler lst.SelectedIndexChanged, handler
            lst.SelectedIndex = 0
            AddHandler lst.SelectedIndexChanged, handler
        End If
        lst.SelectedIndex = -1
    End Sub

    Public Function FileDate(ByVal strPath As String) As Date
        Return IO.File.GetLastWriteTime(strPath)
    End Function

    Public Function FileExists(ByVal strPath As String) As Boolean
        Return IO.File.Exists(strPath)
    End Function

    ''' <summary>
    ''' XORs each character with the key's characters in turn, two hex digits a character, so the
    ''' result is safe inside a PHP string literal.
    ''' </summary>
    Public Function Encrypt(ByVal strText As String, ByVal strKey As String) As String
        Dim sb As New Text.StringBuilder
        For i As Integer = 0 To Len(strText) - 1
            sb.Append((AscW(strText(i)) Xor AscW(strKey(i Mod strKey.Length))).ToString("X2"))
        Next
        Return sb.ToString
    End Function

End Module
