<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEvents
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
        Me.lblCaption = New System.Windows.Forms.Label
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EventsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContactsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.NewNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RemoveNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.RestoreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MonthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.IceBlueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DragTogetherToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.XMinimizesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SortFnameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WebToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SynchronizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WebAccountToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteWebRecordsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WishRegistryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TipsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.cboNames = New System.Windows.Forms.ComboBox
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.wbList = New System.Windows.Forms.WebBrowser
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCaption
        '
        Me.lblCaption.AutoSize = True
        Me.lblCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblCaption.Location = New System.Drawing.Point(8, 8)
        Me.lblCaption.Name = "lblCaption"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditToolStripMenuItem, Me.ViewToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.WebToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 29)
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EventsToolStripMenuItem, Me.ContactsToolStripMenuItem, Me.ToolStripMenuItem1, Me.NewNameToolStripMenuItem, Me.EditNameToolStripMenuItem, Me.RemoveNameToolStripMenuItem, Me.ToolStripMenuItem2, Me.RestoreToolStripMenuItem})
        Me.EditToolStripMenuItem.Text = "&Edit"
        Me.EventsToolStripMenuItem.Text = "&Events..."
        Me.ContactsToolStripMenuItem.Text = "&Contacts..."
        Me.NewNameToolStripMenuItem.Text = "&New Name..."
        Me.EditNameToolStripMenuItem.Text = "E&dit Name..."
        Me.RemoveNameToolStripMenuItem.Text = "&Remove Selected Name"
        Me.RestoreToolStripMenuItem.Text = "Re&store..."
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MonthToolStripMenuItem})
        Me.ViewToolStripMenuItem.Text = "&View"
        Me.MonthToolStripMenuItem.Text = "&Month..."
        '
        'OptionsToolStripMenuItem: each Tag names the config item that keeps the check mark
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IceBlueToolStripMenuItem, Me.DragTogetherToolStripMenuItem, Me.XMinimizesToolStripMenuItem, Me.SortFnameToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Text = "&Options"
        Me.IceBlueToolStripMenuItem.CheckOnClick = True
        Me.IceBlueToolStripMenuItem.Tag = "IceBlue"
        Me.IceBlueToolStripMenuItem.Text = "&Ice Blue"
        Me.DragTogetherToolStripMenuItem.CheckOnClick = True
        Me.DragTogetherToolStripMenuItem.Tag = "DragTogeth"
        Me.DragTogetherToolStripMenuItem.Text = "&Drag Windows Together"
        Me.XMinimizesToolStripMenuItem.CheckOnClick = True
        Me.XMinimizesToolStripMenuItem.Tag = "xequalsmin"
        Me.XMinimizesToolStripMenuItem.Text = "&X Minimizes"
        Me.SortFnameToolStripMenuItem.CheckOnClick = True
        Me.SortFnameToolStripMenuItem.Tag = "SortFname"
        Me.SortFnameToolStripMenuItem.Text = "&Sort Contacts by First Name"
        '
        'WebToolStripMenuItem
        '
        Me.WebToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SynchronizeToolStripMenuItem, Me.WebAccountToolStripMenuItem, Me.DeleteWebRecordsToolStripMenuItem, Me.WishRegistryToolStripMenuItem})
        Me.WebToolStripMenuItem.Text = "&Web"
        Me.SynchronizeToolStripMenuItem.Text = "&Synchronize"
        Me.WebAccountToolStripMenuItem.Text = "Web &Account..."
        Me.DeleteWebRecordsToolStripMenuItem.Text = "&Delete Web Records"
        Me.WishRegistryToolStripMenuItem.Text = "&Wish Registry..."
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TipsToolStripMenuItem})
        Me.HelpToolStripMenuItem.Text = "&Help"
        Me.TipsToolStripMenuItem.Text = "&Tips..."
        '
        'cboNames
        '
        Me.cboNames.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNames.Location = New System.Drawing.Point(6, 56)
        Me.cboNames.Name = "cboNames"
        Me.cboNames.Size = New System.Drawing.Size(200, 21)
        Me.cboNames.TabIndex = 1
        '
        'cmdEdit
        '
        Me.cmdEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit.Location = New System.Drawing.Point(212, 55)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(100, 23)
        Me.cmdEdit.TabIndex = 2
        Me.cmdEdit.Text = "&Events..."
        '
        'wbList
        '
        Me.wbList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.wbList.IsWebBrowserContextMenuEnabled = False
        Me.wbList.Location = New System.Drawing.Point(6, 84)
        Me.wbList.Name = "wbList"
        Me.wbList.Size = New System.Drawing.Size(306, 430)
        Me.wbList.TabIndex = 3
        '
        'frmEvents
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(318, 520)
        Me.pnlTop.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.cboNames)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.wbList)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmEvents"
        Me.ShowInTaskbar = True
        Me.Text = "Week of"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EventsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContactsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NewNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RestoreToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MonthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IceBlueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DragTogetherToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XMinimizesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SortFnameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WebToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SynchronizeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WebAccountToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteWebRecordsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WishRegistryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TipsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cboNames As System.Windows.Forms.ComboBox
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents wbList As System.Windows.Forms.WebBrowser
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog

End Class
