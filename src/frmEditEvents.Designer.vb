<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditEvents
    Inherits Valdefen.frmNotePic

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlList = New System.Windows.Forms.Panel
        Me.lstSel = New System.Windows.Forms.ListBox
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.lblSearch = New System.Windows.Forms.Label
        Me.cmdAddNew = New System.Windows.Forms.Button
        Me.lblCal = New System.Windows.Forms.Label
        Me.pnlCtl = New System.Windows.Forms.Panel
        Me.cboDate3 = New System.Windows.Forms.ComboBox
        Me.cboDate2 = New System.Windows.Forms.ComboBox
        Me.cboWeek = New System.Windows.Forms.ComboBox
        Me.lblDays = New System.Windows.Forms.Label
        Me.lblDayNum = New System.Windows.Forms.Label
        Me.txtNum = New System.Windows.Forms.TextBox
        Me.lblDate = New System.Windows.Forms.Label
        Me.cboYear = New System.Windows.Forms.ComboBox
        Me.chkStartTime = New System.Windows.Forms.CheckBox
        Me.cboDate1 = New System.Windows.Forms.ComboBox
        Me.cboMth = New System.Windows.Forms.ComboBox
        Me.cboAmPm = New System.Windows.Forms.ComboBox
        Me.cboMin = New System.Windows.Forms.ComboBox
        Me.cboHour = New System.Windows.Forms.ComboBox
        Me.lblColon = New System.Windows.Forms.Label
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.cboEvType = New System.Windows.Forms.ComboBox
        Me.txtEvent = New System.Windows.Forms.TextBox
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.cmdRepeat = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.pnlData = New System.Windows.Forms.Panel
        Me.lblEventType = New System.Windows.Forms.Label
        Me.pnlList.SuspendLayout()
        Me.pnlCtl.SuspendLayout()
        Me.pnlData.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlList
        '
        Me.pnlList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlList.Controls.Add(Me.lstSel)
        Me.pnlList.Controls.Add(Me.txtSearch)
        Me.pnlList.Controls.Add(Me.lblSearch)
        Me.pnlList.Location = New System.Drawing.Point(6, 29)
        Me.pnlList.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlList.Name = "pnlList"
        Me.pnlList.Size = New System.Drawing.Size(184, 436)
        Me.pnlList.TabIndex = 3
        '
        'lstSel
        '
        Me.lstSel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstSel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstSel.FormattingEnabled = True
        Me.lstSel.HorizontalScrollbar = True
        Me.lstSel.Location = New System.Drawing.Point(4, 53)
        Me.lstSel.Margin = New System.Windows.Forms.Padding(4)
        Me.lstSel.Name = "lstSel"
        Me.lstSel.Size = New System.Drawing.Size(176, 377)
        Me.lstSel.TabIndex = 2
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(12, 21)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(148, 20)
        Me.txtSearch.TabIndex = 1
        '
        'lblSearch
        '
        Me.lblSearch.AutoSize = True
        Me.lblSearch.Location = New System.Drawing.Point(9, 2)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(127, 13)
        Me.lblSearch.TabIndex = 0
        Me.lblSearch.Text = "Enter part of event to find"
        '
        'cmdAddNew
        '
        Me.cmdAddNew.Location = New System.Drawing.Point(257, 376)
        Me.cmdAddNew.Name = "cmdAddNew"
        Me.cmdAddNew.Size = New System.Drawing.Size(152, 23)
        Me.cmdAddNew.TabIndex = 22
        Me.cmdAddNew.Text = "&Add a New Event"
        Me.cmdAddNew.UseVisualStyleBackColor = False
        '
        'lblCal
        '
        Me.lblCal.AutoSize = True
        Me.lblCal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCal.Location = New System.Drawing.Point(405, 34)
        Me.lblCal.Name = "lblCal"
        Me.lblCal.Size = New System.Drawing.Size(18, 15)
        Me.lblCal.TabIndex = 23
        Me.lblCal.Text = "..."
        '
        'pnlCtl
        '
        Me.pnlCtl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCtl.Controls.Add(Me.lblCal)
        Me.pnlCtl.Controls.Add(Me.cboDate3)
        Me.pnlCtl.Controls.Add(Me.cboDate2)
        Me.pnlCtl.Controls.Add(Me.cboWeek)
        Me.pnlCtl.Controls.Add(Me.lblDays)
        Me.pnlCtl.Controls.Add(Me.lblDayNum)
        Me.pnlCtl.Controls.Add(Me.txtNum)
        Me.pnlCtl.Controls.Add(Me.lblDate)
        Me.pnlCtl.Controls.Add(Me.cboYear)
        Me.pnlCtl.Controls.Add(Me.chkStartTime)
        Me.pnlCtl.Controls.Add(Me.cboDate1)
        Me.pnlCtl.Controls.Add(Me.cboMth)
        Me.pnlCtl.Controls.Add(Me.cboAmPm)
        Me.pnlCtl.Controls.Add(Me.cboMin)
        Me.pnlCtl.Controls.Add(Me.cboHour)
        Me.pnlCtl.Controls.Add(Me.lblColon)
        Me.pnlCtl.Location = New System.Drawing.Point(13, 149)
        Me.pnlCtl.Name = "pnlCtl"
        Me.pnlCtl.Size = New System.Drawing.Size(428, 192)
        Me.pnlCtl.TabIndex = 21
        '
        'cboDate3
        '
        Me.cboDate3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDate3.Location = New System.Drawing.Point(244, 1)
        Me.cboDate3.Margin = New System.Windows.Forms.Padding(4)
        Me.cboDate3.Name = "cboDate3"
        Me.cboDate3.Size = New System.Drawing.Size(71, 21)
        Me.cboDate3.TabIndex = 21
        '
        'cboDate2
        '
        Me.cboDate2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDate2.Location = New System.Drawing.Point(244, 121)
        Me.cboDate2.Margin = New System.Windows.Forms.Padding(4)
        Me.cboDate2.Name = "cboDate2"
        Me.cboDate2.Size = New System.Drawing.Size(37, 21)
        Me.cboDate2.TabIndex = 20
        '
        'cboWeek
        '
        Me.cboWeek.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWeek.Location = New System.Drawing.Point(321, 1)
        Me.cboWeek.Margin = New System.Windows.Forms.Padding(4)
        Me.cboWeek.Name = "cboWeek"
        Me.cboWeek.Size = New System.Drawing.Size(99, 21)
        Me.cboWeek.TabIndex = 19
        '
        'lblDays
        '
        Me.lblDays.AutoSize = True
        Me.lblDays.Location = New System.Drawing.Point(287, 65)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.Size = New System.Drawing.Size(29, 13)
        Me.lblDays.TabIndex = 18
        Me.lblDays.Text = "days"
        '
        'lblDayNum
        '
        Me.lblDayNum.Location = New System.Drawing.Point(5, 65)
        Me.lblDayNum.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDayNum.Name = "lblDayNum"
        Me.lblDayNum.Size = New System.Drawing.Size(232, 16)
        Me.lblDayNum.TabIndex = 17
        Me.lblDayNum.Text = "and happens every"
        Me.lblDayNum.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtNum
        '
        Me.txtNum.Location = New System.Drawing.Point(244, 62)
        Me.txtNum.MaxLength = 4
        Me.txtNum.Name = "txtNum"
        Me.txtNum.Size = New System.Drawing.Size(37, 20)
        Me.txtNum.TabIndex = 16
        Me.txtNum.Text = "2"
        '
        'lblDate
        '
        Me.lblDate.Location = New System.Drawing.Point(4, 4)
        Me.lblDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(232, 16)
        Me.lblDate.TabIndex = 15
        Me.lblDate.Text = "on"
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboYear
        '
        Me.cboYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboYear.Location = New System.Drawing.Point(349, 31)
        Me.cboYear.Margin = New System.Windows.Forms.Padding(4)
        Me.cboYear.Name = "cboYear"
        Me.cboYear.Size = New System.Drawing.Size(51, 21)
        Me.cboYear.TabIndex = 14
        '
        'chkStartTime
        '
        Me.chkStartTime.AutoSize = True
        Me.chkStartTime.Location = New System.Drawing.Point(93, 93)
        Me.chkStartTime.Name = "chkStartTime"
        Me.chkStartTime.Size = New System.Drawing.Size(141, 17)
        Me.chkStartTime.TabIndex = 13
        Me.chkStartTime.Text = "and I need to be notified"
        Me.chkStartTime.UseVisualStyleBackColor = False
        '
        'cboDate1
        '
        Me.cboDate1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDate1.Location = New System.Drawing.Point(304, 31)
        Me.cboDate1.Margin = New System.Windows.Forms.Padding(4)
        Me.cboDate1.Name = "cboDate1"
        Me.cboDate1.Size = New System.Drawing.Size(37, 21)
        Me.cboDate1.TabIndex = 11
        '
        'cboMth
        '
        Me.cboMth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMth.Location = New System.Drawing.Point(244, 31)
        Me.cboMth.Margin = New System.Windows.Forms.Padding(4)
        Me.cboMth.Name = "cboMth"
        Me.cboMth.Size = New System.Drawing.Size(52, 21)
        Me.cboMth.TabIndex = 10
        '
        'cboAmPm
        '
        Me.cboAmPm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAmPm.Location = New System.Drawing.Point(336, 91)
        Me.cboAmPm.Margin = New System.Windows.Forms.Padding(4)
        Me.cboAmPm.Name = "cboAmPm"
        Me.cboAmPm.Size = New System.Drawing.Size(43, 21)
        Me.cboAmPm.TabIndex = 9
        '
        'cboMin
        '
        Me.cboMin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMin.Location = New System.Drawing.Point(291, 91)
        Me.cboMin.Margin = New System.Windows.Forms.Padding(4)
        Me.cboMin.Name = "cboMin"
        Me.cboMin.Size = New System.Drawing.Size(37, 21)
        Me.cboMin.TabIndex = 8
        '
        'cboHour
        '
        Me.cboHour.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHour.Location = New System.Drawing.Point(244, 91)
        Me.cboHour.Margin = New System.Windows.Forms.Padding(4)
        Me.cboHour.Name = "cboHour"
        Me.cboHour.Size = New System.Drawing.Size(37, 21)
        Me.cboHour.TabIndex = 7
        '
        'lblColon
        '
        Me.lblColon.AutoSize = True
        Me.lblColon.Location = New System.Drawing.Point(280, 94)
        Me.lblColon.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblColon.Name = "lblColon"
        Me.lblColon.Size = New System.Drawing.Size(10, 13)
        Me.lblColon.TabIndex = 12
        Me.lblColon.Text = ":"
        '
        'cmdEdit
        '
        Me.cmdEdit.Location = New System.Drawing.Point(257, 347)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(152, 23)
        Me.cmdEdit.TabIndex = 23
        Me.cmdEdit.Text = "&Edit This Event"
        Me.cmdEdit.UseVisualStyleBackColor = False
        '
        'cboEvType
        '
        Me.cboEvType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboEvType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEvType.Location = New System.Drawing.Point(257, 119)
        Me.cboEvType.Name = "cboEvType"
        Me.cboEvType.Size = New System.Drawing.Size(184, 21)
        Me.cboEvType.TabIndex = 1
        '
        'txtEvent
        '
        Me.txtEvent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEvent.Location = New System.Drawing.Point(13, 12)
        Me.txtEvent.Margin = New System.Windows.Forms.Padding(4)
        Me.txtEvent.Multiline = True
        Me.txtEvent.Name = "txtEvent"
        Me.txtEvent.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtEvent.Size = New System.Drawing.Size(428, 100)
        Me.txtEvent.TabIndex = 0
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(257, 405)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(152, 23)
        Me.cmdSave.TabIndex = 24
        Me.cmdSave.Text = "&Save Your Changes"
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'cmdRemove
        '
        Me.cmdRemove.Location = New System.Drawing.Point(13, 405)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(152, 23)
        Me.cmdRemove.TabIndex = 25
        Me.cmdRemove.Text = "&Remove This Event"
        Me.cmdRemove.UseVisualStyleBackColor = False
        '
        'cmdRepeat
        '
        Me.cmdRepeat.Location = New System.Drawing.Point(13, 347)
        Me.cmdRepeat.Name = "cmdRepeat"
        Me.cmdRepeat.Size = New System.Drawing.Size(152, 23)
        Me.cmdRepeat.TabIndex = 28
        Me.cmdRepeat.Text = "Repeat &This Event"
        Me.cmdRepeat.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(13, 376)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(152, 23)
        Me.cmdCancel.TabIndex = 27
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'pnlData
        '
        Me.pnlData.AutoScroll = True
        Me.pnlData.AutoScrollMinSize = New System.Drawing.Size(450, 0)
        Me.pnlData.Controls.Add(Me.cmdRepeat)
        Me.pnlData.Controls.Add(Me.cmdCancel)
        Me.pnlData.Controls.Add(Me.cmdRemove)
        Me.pnlData.Controls.Add(Me.cmdSave)
        Me.pnlData.Controls.Add(Me.cmdEdit)
        Me.pnlData.Controls.Add(Me.cmdAddNew)
        Me.pnlData.Controls.Add(Me.pnlCtl)
        Me.pnlData.Controls.Add(Me.cboEvType)
        Me.pnlData.Controls.Add(Me.txtEvent)
        Me.pnlData.Controls.Add(Me.lblEventType)
        Me.pnlData.Location = New System.Drawing.Point(189, 29)
        Me.pnlData.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlData.Name = "pnlData"
        Me.pnlData.Size = New System.Drawing.Size(453, 436)
        Me.pnlData.TabIndex = 5
        '
        'lblEventType
        '
        Me.lblEventType.Location = New System.Drawing.Point(10, 122)
        Me.lblEventType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEventType.Name = "lblEventType"
        Me.lblEventType.Size = New System.Drawing.Size(237, 16)
        Me.lblEventType.TabIndex = 0
        Me.lblEventType.Text = "The event above occurs every"
        Me.lblEventType.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmEditEvents
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(644, 471)
        Me.Controls.Add(Me.pnlList)
        Me.Controls.Add(Me.pnlData)
        Me.Name = "frmEditEvents"
        Me.RightToLeftLayout = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Controls.SetChildIndex(Me.pnlData, 0)
        Me.Controls.SetChildIndex(Me.pnlList, 0)
        Me.pnlList.ResumeLayout(False)
        Me.pnlList.PerformLayout()
        Me.pnlCtl.ResumeLayout(False)
        Me.pnlCtl.PerformLayout()
        Me.pnlData.ResumeLayout(False)
        Me.pnlData.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlList As System.Windows.Forms.Panel
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents lstSel As System.Windows.Forms.ListBox
    Friend WithEvents cmdAddNew As System.Windows.Forms.Button
    Friend WithEvents lblCal As System.Windows.Forms.Label
    Friend WithEvents pnlCtl As System.Windows.Forms.Panel
    Friend WithEvents cboDate3 As System.Windows.Forms.ComboBox
    Friend WithEvents cboDate2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboWeek As System.Windows.Forms.ComboBox
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents lblDayNum As System.Windows.Forms.Label
    Friend WithEvents txtNum As System.Windows.Forms.TextBox
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents cboYear As System.Windows.Forms.ComboBox
    Friend WithEvents chkStartTime As System.Windows.Forms.CheckBox
    Friend WithEvents cboDate1 As System.Windows.Forms.ComboBox
    Friend WithEvents cboMth As System.Windows.Forms.ComboBox
    Friend WithEvents cboAmPm As System.Windows.Forms.ComboBox
    Friend WithEvents cboMin As System.Windows.Forms.ComboBox
    Friend WithEvents cboHour As System.Windows.Forms.ComboBox
    Friend WithEvents lblColon As System.Windows.Forms.Label
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents cboEvType As System.Windows.Forms.ComboBox
    Friend WithEvents txtEvent As System.Windows.Forms.TextBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents cmdRepeat As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents pnlData As System.Windows.Forms.Panel
    Friend WithEvents lblEventType As System.Windows.Forms.Label
End Class
