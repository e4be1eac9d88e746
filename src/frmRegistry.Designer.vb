<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegistry
    Inherits Valdefen.frmNotePic

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtHeading = New System.Windows.Forms.TextBox
        Me.txtSubHeading = New System.Windows.Forms.TextBox
        Me.txtPicFile = New System.Windows.Forms.TextBox
        Me.txtAccess = New System.Windows.Forms.TextBox
        Me.cboHeading = New System.Windows.Forms.ComboBox
        Me.lstItems = New System.Windows.Forms.ListBox
        Me.cboStore = New System.Windows.Forms.ComboBox
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.txtLink = New System.Windows.Forms.TextBox
        Me.txtQuantity = New System.Windows.Forms.TextBox
        Me.cmdNew = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.cmdPreview = New System.Windows.Forms.Button
        Me.cmdPublish = New System.Windows.Forms.Button
        Me.cmdRetrieve = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Labels
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 40)
        Me.Label1.Text = "Heading"
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 66)
        Me.Label2.Text = "Subheading"
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 116)
        Me.Label3.Text = "Picture file"
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 142)
        Me.Label4.Text = "Access code"
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 176)
        Me.Label5.Text = "Items under"
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(236, 206)
        Me.Label6.Text = "Store"
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(236, 232)
        Me.Label7.Text = "Description"
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(236, 258)
        Me.Label8.Text = "Link"
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(236, 284)
        Me.Label9.Text = "Quantity"
        '
        'Page texts: each Tag names the node and attribute it is kept in
        '
        Me.txtHeading.Location = New System.Drawing.Point(96, 37)
        Me.txtHeading.Size = New System.Drawing.Size(352, 20)
        Me.txtHeading.Tag = "Heading,Text"
        Me.txtSubHeading.Location = New System.Drawing.Point(96, 63)
        Me.txtSubHeading.Multiline = True
        Me.txtSubHeading.Size = New System.Drawing.Size(352, 44)
        Me.txtSubHeading.Tag = "SubHeading,Text"
        Me.txtPicFile.Location = New System.Drawing.Point(96, 113)
        Me.txtPicFile.Size = New System.Drawing.Size(352, 20)
        Me.txtPicFile.Tag = "PicFile,Path"
        Me.txtAccess.Location = New System.Drawing.Point(96, 139)
        Me.txtAccess.Size = New System.Drawing.Size(120, 20)
        Me.txtAccess.Tag = "Access,Code"
        '
        'Items
        '
        Me.cboHeading.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHeading.Location = New System.Drawing.Point(96, 173)
        Me.cboHeading.Size = New System.Drawing.Size(130, 21)
        Me.lstItems.Location = New System.Drawing.Point(12, 203)
        Me.lstItems.Size = New System.Drawing.Size(214, 108)
        Me.cboStore.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStore.Location = New System.Drawing.Point(308, 203)
        Me.cboStore.Size = New System.Drawing.Size(140, 21)
        Me.txtDescription.Location = New System.Drawing.Point(308, 229)
        Me.txtDescription.Size = New System.Drawing.Size(140, 20)
        Me.txtLink.Location = New System.Drawing.Point(308, 255)
        Me.txtLink.Size = New System.Drawing.Size(140, 20)
        Me.txtQuantity.Location = New System.Drawing.Point(308, 281)
        Me.txtQuantity.Size = New System.Drawing.Size(40, 20)
        '
        'Buttons
        '
        Me.cmdNew.Location = New System.Drawing.Point(12, 322)
        Me.cmdNew.Size = New System.Drawing.Size(140, 23)
        Me.cmdNew.Text = "&New Item"
        Me.cmdSave.Location = New System.Drawing.Point(160, 322)
        Me.cmdSave.Size = New System.Drawing.Size(140, 23)
        Me.cmdSave.Text = "&Save Item"
        Me.cmdRemove.Location = New System.Drawing.Point(308, 322)
        Me.cmdRemove.Size = New System.Drawing.Size(140, 23)
        Me.cmdRemove.Text = "&Remove Item"
        Me.cmdPreview.Location = New System.Drawing.Point(12, 352)
        Me.cmdPreview.Size = New System.Drawing.Size(140, 23)
        Me.cmdPreview.Text = "Pre&view"
        Me.cmdPublish.Location = New System.Drawing.Point(160, 352)
        Me.cmdPublish.Size = New System.Drawing.Size(140, 23)
        Me.cmdPublish.Text = "&Publish"
        Me.cmdRetrieve.Location = New System.Drawing.Point(308, 352)
        Me.cmdRetrieve.Size = New System.Drawing.Size(140, 23)
        Me.cmdRetrieve.Text = "Re&trieve"
        '
        'frmRegistry
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(460, 388)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Label2, Me.Label3, Me.Label4, Me.Label5, Me.Label6, Me.Label7, Me.Label8, Me.Label9, Me.txtHeading, Me.txtSubHeading, Me.txtPicFile, Me.txtAccess, Me.cboHeading, Me.lstItems, Me.cboStore, Me.txtDescription, Me.txtLink, Me.txtQuantity, Me.cmdNew, Me.cmdSave, Me.cmdRemove, Me.cmdPreview, Me.cmdPublish, Me.cmdRetrieve})
        Me.Name = "frmRegistry"
        Me.Text = "Wish Registry"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtHeading As System.Windows.Forms.TextBox
    Friend WithEvents txtSubHeading As System.Windows.Forms.TextBox
    Friend WithEvents txtPicFile As System.Windows.Forms.TextBox
    Friend WithEvents txtAccess As System.Windows.Forms.TextBox
    Friend WithEvents cboHeading As System.Windows.Forms.ComboBox
    Friend WithEvents lstItems As System.Windows.Forms.ListBox
    Friend WithEvents cboStore As System.Windows.Forms.ComboBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtLink As System.Windows.Forms.TextBox
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents cmdNew As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents cmdPreview As System.Windows.Forms.Button
    Friend WithEvents cmdPublish As System.Windows.Forms.Button
    Friend WithEvents cmdRetrieve As System.Windows.Forms.Button

End Class
