''' <summary>
''' Edits the wish list that clsRegistry keeps, previews it, publishes it and fetches it back.
''' </summary>
Public Class frmRegistry

    Private mobjRegistry As New clsRegistry
    ''' <summary>
    ''' ID of the item shown; empty for a new item, which SaveAttributes then gives a free ID.
    ''' </summary>
    Private mstrID As String = String.Empty
    Private mblnLoading As Boolean = True

    Private Sub frmRegistry_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmdMin.Visible = False
        clsShared.SetTheme(Me)
        ShowPageTexts()
        ' The stores that clsRegistry has a picture for.
        cboStore.Items.AddRange(New Object() {"Super Store", "the Bay", "Canadian Tire", "Sears", "Home Depot", "Michaels", "Rona", "Walmart", "Zellers", "IKEA", "Toys r Us", "Babies r Us", "Chapters", "Mountain Equipment Co-op", "which ever"})
        cboHeading.Items.AddRange(WebPageHeadings)
        cboHeading.SelectedIndex = 0
        mblnLoading = False
    End Sub

    Private Sub ShowPageTexts()
        For Each txt As TextBox In New TextBox() {txtHeading, txtSubHeading, txtPicFile, txtAccess}
            txt.Text = mobjRegistry.GetSingleAttribute(Split(txt.Tag, ",")(0), Split(txt.Tag, ",")(1), String.Empty)
        Next
    End Sub

    Private Sub PageText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHeading.TextChanged, txtSubHeading.TextChanged, txtPicFile.TextChanged, txtAccess.TextChanged
        If mblnLoading Then Exit Sub
        mobjRegistry.SaveSingleAttribute(Split(sender.Tag, ",")(0), Split(sender.Tag, ",")(1), sender.Text)
    End Sub

    Private Sub FillItems()
        lstItems.Items.Clear()
        Dim strItems() As String = mobjRegistry.SelectIDandDesc(cboHeading.Text)
        If strItems IsNot Nothing Then lstItems.Items.AddRange(strItems)
        cmdNew_Click(Nothing, Nothing)
    End Sub

    Private Sub cboHeading_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboHeading.SelectedIndexChanged
        FillItems()
    End Sub

    Private Sub lstItems_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstItems.SelectedIndexChanged
        If lstItems.SelectedIndex < 0 Then Exit Sub
        mstrID = lstItems.Text.Substring(0, lstItems.Text.IndexOf(" -"))
        ' ID, Store, Description, Link, Quantity: the order SaveAttributes writes them in.
        Dim strVals() As String = mobjRegistry.SelectSingleNodeAttributes(cboHeading.Text, "ID", mstrID)
        cboStore.Text = strVals(1)
        txtDescription.Text = strVals(2)
        txtLink.Text = strVals(3)
        txtQuantity.Text = strVals(4)
    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        lstItems.SelectedIndex = -1
        mstrID = String.Empty
        cboStore.SelectedIndex = cboStore.Items.Count - 1
        txtDescription.Text = String.Empty
        txtLink.Text = String.Empty
        txtQuantity.Text = "1"
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' The item lists show "ID - Description", so an item needs a description.
        If Len(txtDescription.Text) = 0 Then
            MsgBox("Please enter a description")
            txtDescription.Focus()
            Exit Sub
        End If
        mobjRegistry.SaveAttributes(cboHeading.Text, "ID,Store,Description,Link,Quantity", mstrID & vbCtrlA & cboStore.Text & vbCtrlA & txtDescription.Text & vbCtrlA & txtLink.Text & vbCtrlA & txtQuantity.Text)
        FillItems()
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        If Len(mstrID) = 0 Then Exit Sub
        mobjRegistry.RemoveWishNode(cboHeading.Text, mstrID)
        FillItems()
    End Sub

    Private Sub cmdPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreview.Click
        mobjRegistry.ShowPage()
    End Sub

    Private Sub cmdPublish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPublish.Click
        mobjRegistry.SubmitPage()
    End Sub

    Private Sub cmdRetrieve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRetrieve.Click
        If Not mobjRegistry.RetrievePage() Then Exit Sub
        ' The retrieved file becomes the wish list that the editor, Preview and Publish work on.
        My.Computer.FileSystem.CopyFile(DataDirectory & "\" & New clsXMLCfgFile(ConfigXmlFile).GetSingleItem("SyncUser") & ".xml", DataDirectory & "\Registry.xml", True)
        mobjRegistry = New clsRegistry
        mblnLoading = True
        ShowPageTexts()
        mblnLoading = False
        FillItems()
        MsgBox("The published wish list was retrieved.")
    End Sub

End Class
