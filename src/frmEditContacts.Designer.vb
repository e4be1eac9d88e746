<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditContacts
	Inherits Valdefen.frmNotePic

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose( ByVal disposing As Boolean )
		If disposing AndAlso Not(components Is Nothing) Then
			components.Dispose ( )
		End If
		MyBase.Dispose ( disposing )
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent ()
		Me.cboDate = New System.Windows.Forms.ComboBox ( )
		Me.cboMth = New System.Windows.Forms.ComboBox ( )
		Me.Label5 = New System.Windows.Forms.Label ( )
		Me.Label4 = New System.Windows.Forms.Label ( )
		Me.txtRelation = New System.Windows.Forms.TextBox ( )
		Me.Label3 = New System.Windows.Forms.Label ( )
		Me.txtContact = New System.Windows.Forms.TextBox ( )
		Me.pnlData = New System.Windows.Forms.Panel ( )
		Me.Label2 = New System.Windows.Forms.Label ( )
		Me.txtAddress = New System.Windows.Forms.TextBox ( )
		Me.Label1 = New System.Windows.Forms.Label ( )
		Me.cmdCancel = New System.Windows.Forms.Button ( )
		Me.cmdRemove = New System.Windows.Forms.Button ( )
		Me.cmdSave = New System.Windows.Forms.Button ( )
		Me.cmdEdit = New System.Windows.Forms.Button ( )
		Me.cmdAddNew = New System.Windows.Forms.Button ( )
		Me.txtName = New System.Windows.Forms.TextBox ( )
		Me.PrintSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem ( )
		Me.PrintFontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem ( )
		Me.PrintParentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem ( )
		Me.PrintPreviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem ( )
		Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator ( )
		Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem ( )
		Me.MenuStrip1 = New System.Windows.Forms.MenuStrip ( )
		Me.txtSearch = New System.Windows.Forms.TextBox ( )
		Me.lblSearch = New System.Windows.Forms.Label ( )
		Me.pnlList = New System.Windows.Forms.Panel ( )
		Me.lstSel = New System.Windows.Forms.ListBox ( )
		Me.cmdRepeat = New System.Windows.Forms.Button ( )
		Me.pnlData.SuspendLayout ( )
		Me.MenuStrip1.SuspendLayout ( )
		Me.pnlList.SuspendLayout ( )
		Me.SuspendLayout ( )
		' 
		' cboDate
		' 
		Me.cboDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboDate.Location = New System.Drawing.Point ( 389 ,  303 )
		Me.cboDate.Margin = New System.Windows.Forms.Padding ( 5 )
		Me.cboDate.Name = "cboDate"
		Me.cboDate.Size = New System.Drawing.Size ( 48 ,  21 )
		Me.cboDate.TabIndex = 5
		' 
		' cboMth
		' 
		Me.cboMth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboMth.Location = New System.Drawing.Point ( 309 ,  303 )
		Me.cboMth.Margin = New System.Windows.Forms.Padding ( 5 )
		Me.cboMth.Name = "cboMth"
		Me.cboMth.Size = New System.Drawing.Size ( 68 ,  21 )
		Me.cboMth.TabIndex = 4
		' 
		' Label5
		' 
		Me.Label5.AutoSize = True
		Me.Label5.Location = New System.Drawing.Point ( 68 ,  306 )
		Me.Label5.Margin = New System.Windows.Forms.Padding ( 4 ,  0 ,  4 ,  0 )
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size ( 174 ,  13 )
		Me.Label5.TabIndex = 35
		Me.Label5.Text = "Birthday (will show up in your week)"
		' 
		' Label4
		' 
		Me.Label4.AutoSize = True
		Me.Label4.Location = New System.Drawing.Point ( 13 ,  239 )
		Me.Label4.Margin = New System.Windows.Forms.Padding ( 4 ,  0 ,  4 ,  0 )
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size ( 287 ,  13 )
		Me.Label4.TabIndex = 34
		Me.Label4.Text = "Additional information and relationship or connection to you:"
		' 
		' txtRelation
		' 
		Me.txtRelation.Anchor = CType(( (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right ) ,System.Windows.Forms.AnchorStyles)
		Me.txtRelation.Location = New System.Drawing.Point ( 17 ,  258 )
		Me.txtRelation.Margin = New System.Windows.Forms.Padding ( 5 )
		Me.txtRelation.MaxLength = 255
		Me.txtRelation.Multiline = True
		Me.txtRelation.Name = "txtRelation"
		Me.txtRelation.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtRelation.Size = New System.Drawing.Size ( 416 ,  40 )
		Me.txtRelation.TabIndex = 3
		' 
		' Label3
		' 
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point ( 13 ,  160 )
		Me.Label3.Margin = New System.Windows.Forms.Padding ( 4 ,  0 ,  4 ,  0 )
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size ( 342 ,  13 )
		Me.Label3.TabIndex = 32
		Me.Label3.Text = "Contact Phone, Email, Fax....  Location if different than mailing address:"
		' 
		' txtContact
		' 
		Me.txtContact.Anchor = CType(( (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right ) ,System.Windows.Forms.AnchorStyles)
		Me.txtContact.Location = New System.Drawing.Point ( 17 ,  179 )
		Me.txtContact.Margin = New System.Windows.Forms.Padding ( 5 )
		Me.txtContact.MaxLength = 255
		Me.txtContact.Multiline = True
		Me.txtContact.Name = "txtContact"
		Me.txtContact.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtContact.Size = New System.Drawing.Size ( 416 ,  57 )
		Me.txtContact.TabIndex = 2
		' 
		' pnlData
		' 
		Me.pnlData.AutoScroll = True
		Me.pnlData.AutoScrollMinSize = New System.Drawing.Size ( 430 ,  0 )
		Me.pnlData.Controls.Add ( Me.cmdRepeat )
		Me.pnlData.Controls.Add ( Me.cboDate )
		Me.pnlData.Controls.Add ( Me.cboMth )
		Me.pnlData.Controls.Add ( Me.Label5 )
		Me.pnlData.Controls.Add ( Me.Label4 )
		Me.pnlData.Controls.Add ( Me.txtRelation )
		Me.pnlData.Controls.Add ( Me.Label3 )
		Me.pnlData.Controls.Add ( Me.txtContact )
		Me.pnlData.Controls.Add ( Me.Label2 )
		Me.pnlData.Controls.Add ( Me.txtAddress )
		Me.pnlData.Controls.Add ( Me.Label1 )
		Me.pnlData.Controls.Add ( Me.cmdCancel )
		Me.pnlData.Controls.Add ( Me.cmdRemove )
		Me.pnlData.Controls.Add ( Me.cmdSave )
		Me.pnlData.Controls.Add ( Me.cmdEdit )
		Me.pnlData.Controls.Add ( Me.cmdAddNew )
		Me.pnlData.Controls.Add ( Me.txtName )
		Me.pnlData.Location = New System.Drawing.Point ( 195 ,  29 )
		Me.pnlData.Margin = New System.Windows.Forms.Padding ( 5 )
		Me.pnlData.Name = "pnlData"
		Me.pnlData.Size = New System.Drawing.Size ( 447 ,  446 )
		Me.pnlData.TabIndex = 6
		' 
		' Label2
		' 
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point ( 13 ,  48 )
		Me.Label2.Margin = New System.Windows.Forms.Padding ( 4 ,  0 ,  4 ,  0 )
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size ( 103 ,  13 )
		Me.Label2.TabIndex = 30
		Me.Label2.Text = "Full Mailing Address:"
		' 
		' txtAddress
		' 
		Me.txtAddress.Anchor = CType(( (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right ) ,System.Windows.Forms.AnchorStyles)
		Me.txtAddress.Location = New System.Drawing.Point ( 17 ,  67 )
		Me.txtAddress.Margin = New System.Windows.Forms.Padding ( 5 )
		Me.txtAddress.MaxLength = 255
		Me.txtAddress.Multiline = True
		Me.txtAddress.Name = "txtAddress"
		Me.txtAddress.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtAddress.Size = New System.Drawing.Size ( 416 ,  90 )
		Me.txtAddress.TabIndex = 1
		' 
		' Label1
		' 
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point ( 13 ,  4 )
		Me.Label1.Margin = New System.Windows.Forms.Padding ( 4 ,  0 ,  4 ,  0 )
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size ( 140 ,  13 )
		Me.Label1.TabIndex = 28
		Me.Label1.Text = "Full Name: (first middle? last)"
		' 
		' cmdCancel
		' 
		Me.cmdCancel.Location = New System.Drawing.Point ( 17 ,  386 )
		Me.cmdCancel.Margin = New System.Windows.Forms.Padding ( 4 )
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size ( 152 ,  23 )
		Me.cmdCancel.TabIndex = 6
		Me.cmdCancel.Text = "&Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		' 
		' cmdRemove
		' 
		Me.cmdRemove.Location = New System.Drawing.Point ( 17 ,  415 )
		Me.cmdRemove.Margin = New System.Windows.Forms.Padding ( 4 )
		Me.cmdRemove.Name = "cmdRemove"
		Me.cmdRemove.Size = New System.Drawing.Size ( 152 ,  23 )
		Me.cmdRemove.TabIndex = 9
		Me.cmdRemove.Text = "&Remove This Contact"
		Me.cmdRemove.UseVisualStyleBackColor = False
		' 
		' cmdSave
		' 
		Me.cmdSave.Location = New System.Drawing.Point ( 286 ,  415 )
		Me.cmdSave.Margin = New System.Windows.Forms.Padding ( 4 )
		Me.cmdSave.Name = "cmdSave"
		Me.cmdSave.Size = New System.Drawing.Size ( 152 ,  23 )
		Me.cmdSave.TabIndex = 10
		Me.cmdSave.Text = "&Save Your Changes"
		Me.cmdSave.UseVisualStyleBackColor = False
		' 
		' cmdEdit
		' 
		Me.cmdEdit.Location = New System.Drawing.Point ( 286 ,  357 )
		Me.cmdEdit.Margin = New System.Windows.Forms.Padding ( 4 )
		Me.cmdEdit.Name = "cmdEdit"
		Me.cmdEdit.Size = New System.Drawing.Size ( 152 ,  23 )
		Me.cmdEdit.TabIndex = 7
		Me.cmdEdit.Text = "&Edit This Contact"
		Me.cmdEdit.UseVisualStyleBackColor = False
		' 
		' cmdAddNew
		' 
		Me.cmdAddNew.Location = New System.Drawing.Point ( 285 ,  386 )
		Me.cmdAddNew.Margin = New System.Windows.Forms.Padding ( 4 )
		Me.cmdAddNew.Name = "cmdAddNew"
		Me.cmdAddNew.Size = New System.Drawing.Size ( 152 ,  23 )
		Me.cmdAddNew.TabIndex = 8
		Me.cmdAddNew.Text = "&Add a New Contact"
		Me.cmdAddNew.UseVisualStyleBackColor = False
		' 
		' txtName
		' 
		Me.txtName.Anchor = CType(( (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right ) ,System.Windows.Forms.AnchorStyles)
		Me.txtName.Location = New System.Drawing.Point ( 16 ,  23 )
		Me.txtName.Margin = New System.Windows.Forms.Padding ( 5 )
		Me.txtName.MaxLength = 255
		Me.txtName.Name = "txtName"
		Me.txtName.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtName.Size = New System.Drawing.Size ( 417 ,  20 )
		Me.txtName.TabIndex = 0
		' 
		' PrintSetupToolStripMenuItem
		' 
		Me.PrintSetupToolStripMenuItem.Name = "PrintSetupToolStripMenuItem"
		Me.PrintSetupToolStripMenuItem.Size = New System.Drawing.Size ( 160 ,  22 )
		Me.PrintSetupToolStripMenuItem.Text = "Print &Setup..."
		' 
		' PrintFontToolStripMenuItem
		' 
		Me.PrintFontToolStripMenuItem.Name = "PrintFontToolStripMenuItem"
		Me.PrintFontToolStripMenuItem.Size = New System.Drawing.Size ( 160 ,  22 )
		Me.PrintFontToolStripMenuItem.Text = "Print &Font..."
		' 
		' PrintParentToolStripMenuItem
		' 
		Me.PrintParentToolStripMenuItem.DropDownItems.AddRange (New System.Windows.Forms.ToolStripItem() {Me.PrintFontToolStripMenuItem, Me.PrintSetupToolStripMenuItem, Me.PrintPreviewToolStripMenuItem, Me.ToolStripMenuItem5, Me.PrintToolStripMenuItem})
		Me.PrintParentToolStripMenuItem.Name = "PrintParentToolStripMenuItem"
		Me.PrintParentToolStripMenuItem.Size = New System.Drawing.Size ( 41 ,  20 )
		Me.PrintParentToolStripMenuItem.Text = "&Print"
		' 
		' PrintPreviewToolStripMenuItem
		' 
		Me.PrintPreviewToolStripMenuItem.Name = "PrintPreviewToolStripMenuItem"
		Me.PrintPreviewToolStripMenuItem.Size = New System.Drawing.Size ( 160 ,  22 )
		Me.PrintPreviewToolStripMenuItem.Text = "Print Pre&view..."
		' 
		' ToolStripMenuItem5
		' 
		Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
		Me.ToolStripMenuItem5.Size = New System.Drawing.Size ( 157 ,  6 )
		' 
		' PrintToolStripMenuItem
		' 
		Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
		Me.PrintToolStripMenuItem.Size = New System.Drawing.Size ( 160 ,  22 )
		Me.PrintToolStripMenuItem.Text = "&Print..."
		' 
		' MenuStrip1
		' 
		Me.MenuStrip1.Items.AddRange (New System.Windows.Forms.ToolStripItem() {Me.PrintParentToolStripMenuItem})
		Me.MenuStrip1.Location = New System.Drawing.Point ( 0 ,  0 )
		Me.MenuStrip1.Name = "MenuStrip1"
		Me.MenuStrip1.Padding = New System.Windows.Forms.Padding ( 8 ,  2 ,  0 ,  2 )
		Me.MenuStrip1.Size = New System.Drawing.Size ( 189 ,  24 )
		Me.MenuStrip1.TabIndex = 6
		Me.MenuStrip1.Text = "MenuStrip1"
		' 
		' txtSearch
		' 
		Me.txtSearch.Location = New System.Drawing.Point ( 16 ,  28 )
		Me.txtSearch.Margin = New System.Windows.Forms.Padding ( 4 )
		Me.txtSearch.Name = "txtSearch"
		Me.txtSearch.Size = New System.Drawing.Size ( 161 ,  20 )
		Me.txtSearch.TabIndex = 0
		' 
		' lblSearch
		' 
		Me.lblSearch.AutoSize = True
		Me.lblSearch.Location = New System.Drawing.Point ( 12 ,  7 )
		Me.lblSearch.Margin = New System.Windows.Forms.Padding ( 4 ,  0 ,  4 ,  0 )
		Me.lblSearch.Name = "lblSearch"
		Me.lblSearch.Size = New System.Drawing.Size ( 135 ,  13 )
		Me.lblSearch.TabIndex = 2
		Me.lblSearch.Text = "Enter a part of name to find"
		' 
		' pnlList
		' 
		Me.pnlList.Controls.Add ( Me.MenuStrip1 )
		Me.pnlList.Controls.Add ( Me.txtSearch )
		Me.pnlList.Controls.Add ( Me.lblSearch )
		Me.pnlList.Controls.Add ( Me.lstSel )
		Me.pnlList.Location = New System.Drawing.Point ( 6 ,  29 )
		Me.pnlList.Margin = New System.Windows.Forms.Padding ( 5 )
		Me.pnlList.Name = "pnlList"
		Me.pnlList.Size = New System.Drawing.Size ( 189 ,  446 )
		Me.pnlList.TabIndex = 5
		' 
		' lstSel
		' 
		Me.lstSel.Anchor = CType(( ( (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left )  Or System.Windows.Forms.AnchorStyles.Right ) ,System.Windows.Forms.AnchorStyles)
		Me.lstSel.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lstSel.FormattingEnabled = True
		Me.lstSel.HorizontalScrollbar = True
		Me.lstSel.Location = New System.Drawing.Point ( 1 ,  59 )
		Me.lstSel.Margin = New System.Windows.Forms.Padding ( 5 )
		Me.lstSel.Name = "lstSel"
		Me.lstSel.Size = New System.Drawing.Size ( 186 ,  377 )
		Me.lstSel.TabIndex = 1
		' 
		' cmdRepeat
		' 
		Me.cmdRepeat.Location = New System.Drawing.Point ( 17 ,  357 )
		Me.cmdRepeat.Name = "cmdRepeat"
		Me.cmdRepeat.Size = New System.Drawing.Size ( 152 ,  23 )
		Me.cmdRepeat.TabIndex = 36
		Me.cmdRepeat.Text = "Repeat &This Contact"
		Me.cmdRepeat.UseVisualStyleBackColor = False
		' 
		' frmEditContacts
		' 
		Me.AutoScaleDimensions = New System.Drawing.SizeF ( 6F ,  13F )
		Me.ClientSize = New System.Drawing.Size ( 644 ,  480 )
		Me.Controls.Add ( Me.pnlData )
		Me.Controls.Add ( Me.pnlList )
		Me.Name = "frmEditContacts"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Controls.SetChildIndex ( Me.pnlList ,  0 )
		Me.Controls.SetChildIndex ( Me.pnlData ,  0 )
		Me.pnlData.ResumeLayout ( False )
		Me.pnlData.PerformLayout ( )
		Me.MenuStrip1.ResumeLayout ( False )
		Me.MenuStrip1.PerformLayout ( )
		Me.pnlList.ResumeLayout ( False )
		Me.pnlList.PerformLayout ( )
		Me.ResumeLayout ( False )

	End Sub
	Friend WithEvents cboDate As System.Windows.Forms.ComboBox
	Friend WithEvents cboMth As System.Windows.Forms.ComboBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents txtRelation As System.Windows.Forms.TextBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents txtContact As System.Windows.Forms.TextBox
	Friend WithEvents pnlData As System.Windows.Forms.Panel
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents txtAddress As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents cmdRemove As System.Windows.Forms.Button
	Friend WithEvents cmdSave As System.Windows.Forms.Button
	Friend WithEvents cmdEdit As System.Windows.Forms.Button
	Friend WithEvents cmdAddNew As System.Windows.Forms.Button
	Friend WithEvents txtName As System.Windows.Forms.TextBox
	Friend WithEvents PrintSetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents PrintFontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents PrintParentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents PrintPreviewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
	Friend WithEvents txtSearch As System.Windows.Forms.TextBox
	Friend WithEvents lblSearch As System.Windows.Forms.Label
	Friend WithEvents pnlList As System.Windows.Forms.Panel
	Friend WithEvents lstSel As System.Windows.Forms.ListBox
	Friend WithEvents cmdRepeat As System.Windows.Forms.Button
End Class
