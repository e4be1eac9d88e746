' Prints or previews an array of text lines through one PrintDocument shared by the print, page
' setup and preview dialogs. DoPrintJob stores the lines and picks the dialog from a job word, and
' DoPrint records the chosen page range before printing. OnPrintPage then stacks the lines down
' the margin area, measuring each one with the configured font. mintPrintIndex and mintPageNum
' keep the position between PrintPage calls, so a page break returns with HasMorePages set and the
' next call resumes at the same line. After the last line all counters reset for the next job.
Option Strict On

Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Printing

Public Class clsPrint

    ''' <summary>
    ''' New attaches all three dialogs to this one document, so margins chosen in page setup also
    ''' apply to preview and print.
    ''' </summary>
    Private prnDoc As New PrintDocument()
    Private prnDlg As New PrintDialog()
    Private setDlg As New PageSetupDialog()
    Private preDlg As New PrintPreviewDialog()
    ''' <summary>
    ''' Set by DoPrintJob before each job; if it is still Nothing, OnPrintPage shows a message and
    ''' draws nothing.
    ''' </summary>
    Private mstrPrintTxt() As String = Nothing
    Private mintPrintIndex As Integer = 0
    Private mintStartPage As Integer = 1
    Private mintPageNum As Integer = 1
    ''' <summary>
    ''' 100 only fills the print dialog's To box before the first job; after each job it becomes the
    ''' printer's MaximumPage.
    ''' </summary>
    Private mintToPage As Integer = 100

    Public Sub New()
        Try
            preDlg.Document = prnDoc
            setDlg.Document = prnDoc
            prnDlg.Document = prnDoc

            AddHandler prnDoc.PrintPage, AddressOf OnPrintPage
        Catch ex As Exception
            MsgBox(ex.Message)
            clsShared.Log("clsPrint.New(): " & ex.Message, True)
        End Try
    End Sub

    Public Sub DoPrintJob(ByVal Job As String, ByVal StringToPrint() As String)
        Try

            mstrPrintTxt = StringToPrint

            ' An unknown job word opens no dialog, but the lines are still stored.
            Select Case Job
                Case "print"
                    DoPrint()
                Case "preview"
                    DoPreview()
                Case "setup"
                    DoSetup()
                Case Else
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
            clsShared.Log("Do Print Job: " & ex.Message, True)
        End Try
    End Sub

    Private Sub DoPrint()
        prnDlg.AllowSomePages = True
        prnDlg.PrinterSettings.FromPage = 1
        prnDlg.PrinterSettings.ToPage = mintToPage
        If (prnDlg.ShowDialog() = DialogResult.OK) Then

            ' Selection is handled like all pages.
            Select Case prnDlg.PrinterSettings.PrintRange
                Case Printing.PrintRange.AllPages
                    mintStartPage = 1
                    mintToPage = prnDlg.PrinterSettings.MaximumPage
                Case Printing.PrintRange.Selection
                    mintStartPage = 1
                    mintToPage = prnDlg.PrinterSettings.MaximumPage
                Case Printing.PrintRange.SomePages
                    mintStartPage = prnDlg.PrinterSettings.FromPage
                    mintToPage = prnDlg.PrinterSettings.ToPage
                    ' With To at 0 the page test in OnPrintPage could never pass, so the job stops
                    ' here.
                    If mintToPage = 0 Then
                        MsgBox("Pages 'To' value cannot be set to 0")
                        Exit Sub
                    End If
                Case Else
            End Select
            ' The counter restarts at 1 because pages before FromPage are still counted while
            ' their lines are skipped.
            mintPageNum = 1
            prnDoc.Print()
        End If
    End Sub

    Private Sub DoPreview()
        preDlg.WindowState = System.Windows.Forms.FormWindowState.Maximized
        ' Zoom 1 shows the page at full size; First throws if the dialog holds no preview control,
        ' and DoPrintJob catches that.
        Dim PrintPrev As PrintPreviewControl = preDlg.Controls.OfType(Of PrintPreviewControl)().First()
        PrintPrev.Zoom = 1
        preDlg.ShowDialog()
    End Sub

    Private Sub DoSetup()
        ' The preview follows setup so the new margins can be checked.
        If setDlg.ShowDialog = DialogResult.OK Then
            DoPreview()
        End If
    End Sub

    Private Sub OnPrintPage(ByVal obj As Object, ByVal ppea As PrintPageEventArgs)

        If mstrPrintTxt Is Nothing Then
            MsgBox("Nothing to print")
            Exit Sub
        End If

        Dim LineHt As Single
        Dim RecTextBounds As RectangleF
        Dim myline As RectangleF
        Dim layOutArea As SizeF
        Dim stringBrush As New SolidBrush(Color.Black)

        ' This reset is needed because OnPrintPage is sometimes called again when we use ppea.HasMorePages
        Const DefaultFont As String = "Microsoft Sans Serif"
        Const DefaultFontSize As Single = 9.75F
        Const DefaultFontStyle As Integer = 0
        Dim FontName As String
        Dim FontSize As Single
        Dim FontStyleNum As Integer
        Dim FontUnit As Integer
        Dim myfont As Font
        Dim mpgr As Graphics
        Dim oCfg As clsXMLCfgFile

        ' Initialize objects
        mpgr = ppea.Graphics()
        ' Used unless the config file has a FontName.
        myfont = New Font(DefaultFont, DefaultFontSize, CType(DefaultFontStyle, FontStyle), System.Drawing.GraphicsUnit.Point)

        ' Get font values
        oCfg = New clsXMLCfgFile(clsShared.ConfigXmlFile)
        FontName = oCfg.GetSingleItem("FontName")
        ' Only a non-empty FontName makes the size, style and unit be read and converted to
        ' numbers.
        If Len(FontName) > 0 Then
            FontSize = CSng(oCfg.GetSingleItem("FontSize"))
            FontStyleNum = CInt(oCfg.GetSingleItem("FontStyle"))
            FontUnit = CInt(oCfg.GetSingleItem("FontUnit"))
            myfont = New Font(FontName, FontSize, CType(FontStyleNum, FontStyle), CType(FontUnit, System.Drawing.GraphicsUnit))
        End If

        RecTextBounds = New RectangleF(ppea.MarginBounds.Left, ppea.MarginBounds.Top, ppea.MarginBounds.Width, ppea.MarginBounds.Height)
        layOutArea.Width = ppea.MarginBounds.Width
        layOutArea.Height = ppea.MarginBounds.Height

        ' LineHt is the height already used on this page and starts at 0 on every call.
        Do While (mintPrintIndex <= UBound(mstrPrintTxt))

            Dim stringFormat As New StringFormat()
            stringFormat.Trimming = StringTrimming.Word
            stringFormat.FormatFlags = StringFormatFlags.NoClip

            Dim stringBounds As SizeF = mpgr.MeasureString(mstrPrintTxt(mintPrintIndex), myfont, layOutArea, stringFormat)

            ' Example with pages 3 to 5: leaving page 1 for page 2 fails the test, so the loop
            ' keeps measuring page 2 without drawing; leaving page 3 for page 4 passes, and the
            ' next call puts this same line at the top.
            If stringBounds.Height + LineHt > RecTextBounds.Height Then
                LineHt = 0
                mintPageNum += 1
                If ((mintPageNum > mintStartPage) And (mintPageNum <= mintToPage)) Then
                    ppea.HasMorePages = True
                    Exit Sub
                End If
            End If

            myline = New RectangleF(ppea.MarginBounds.Left, ppea.MarginBounds.Top + LineHt, ppea.MarginBounds.Width, stringBounds.Height)

            ' Lines on pages before the start page only advance the index; going past ToPage ends
            ' the loop.
            If ((mintPageNum >= mintStartPage) And (mintPageNum <= mintToPage)) Then
                mpgr.DrawString(mstrPrintTxt(mintPrintIndex), myfont, stringBrush, myline, stringFormat)
            ElseIf mintPageNum > mintToPage Then
                Exit Do
            End If
            LineHt = stringBounds.Height + LineHt
            mintPrintIndex += 1
        Loop
        ppea.HasMorePages = False

        ' Resets the position so a later preview or print starts again at the first line and page.
        mintPrintIndex = 0
        mintPageNum = 1
        mintStartPage = 1
        mintToPage = prnDlg.PrinterSettings.MaximumPage
    End Sub
End Class
