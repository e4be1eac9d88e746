''' <summary>
''' Prompts for a name and keeps out the characters \ / : * ? " &lt; &gt; | by cutting the text at
''' the first one typed. The caller sets EventsName before showing the dialog, and Load copies it
''' into the text box. OK writes the edited text back, while Cancel leaves the earlier value in
''' place. Every edit raises TextChanged, which runs the check, and mblnIgnore stops the check from
''' running again when it rewrites the text itself.
''' </summary>
Public Class frmName

    Private mstrName As String = String.Empty
    ''' <summary>
    ''' True only while RemoveChars writes the shortened text back, so the TextChanged event that
    ''' this write raises is skipped.
    ''' </summary>
    Private mblnIgnore As Boolean = False

    Private Sub RemoveChars()
        Dim strName As String
        Dim blnChanged As Boolean

        strName = txtName.Text
        blnChanged = False

        'Find invalid characters
        Do While strName.IndexOf("\") >= 0
            strName = strName.Substring(0, strName.IndexOf("\"))
            blnChanged = True
        Loop
        Do While strName.IndexOf("/") >= 0
            strName = strName.Substring(0, strName.IndexOf("/"))
            blnChanged = True
        Loop
        Do While strName.IndexOf(":") >= 0
            strName = strName.Substring(0, strName.IndexOf(":"))
            blnChanged = True
        Loop
        Do While strName.IndexOf("*") >= 0
            strName = strName.Substring(0, strName.IndexOf("*"))
            blnChanged = True
        Loop
        Do While strName.IndexOf("?") >= 0
            strName = strName.Substring(0, strName.IndexOf("?"))
            blnChanged = True
        Loop
        Do While strName.IndexOf("""") >= 0
            strName = strName.Substring(0, strName.IndexOf(""""))
            blnChanged = True
        Loop

        Do While strName.IndexOf("<") >= 0
            strName = strName.Substring(0, strName.IndexOf("<"))
            blnChanged = True
        Loop
        Do While strName.IndexOf(">") >= 0
            strName = strName.Substring(0, strName.IndexOf(">"))
            blnChanged = True
        Loop
        Do While strName.IndexOf("|") >= 0
            strName = strName.Substring(0, strName.IndexOf("|"))
            blnChanged = True
        Loop

        If blnChanged Then
            MsgBox("Sorry, no \ / : * ? "" < > | allowed")
            mblnIgnore = True
            txtName.Text = strName
            ' Moves the caret to the end of the shortened text so typing continues there.
            txtName.SelectionStart = Len(txtName.Text)
            mblnIgnore = False
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        mstrName = txtName.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmName_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmdClose.Visible = False
        cmdMin.Visible = False
        clsShared.SetTheme(Me)
        txtName.Text = Me.EventsName
    End Sub

    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        If (mblnIgnore) Then Return
        RemoveChars()
    End Sub

    ''' <summary>
    ''' Read in Load, so set it before the dialog is shown; OK stores the typed name in it.
    ''' </summary>
    Public Property EventsName() As String
        Get
            Return mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property

End Class
