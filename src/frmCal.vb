''' <summary>
''' A date-picking dialog: the caller sets StartDate, Load copies it into the picker, and OK writes
''' the picked value back to StartDate with DialogResult.OK, while Cancel leaves StartDate as it
''' was.
''' </summary>
Public Class frmCal
    Inherits Valdefen.frmNotePic
    ''' <summary>
    ''' Set when the form is constructed, so StartDate reads as today's date if the caller never
    ''' assigns it.
    ''' </summary>
    Dim mStartDate As Date = Today()

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.StartDate = DateTimePicker1.Value
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub frmCal_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cmdClose.Visible = False
        Me.cmdMin.Visible = False
        clsShared.SetTheme(Me)
        ' Runs on Load, so StartDate must be set before the form is shown to take effect.
        Me.DateTimePicker1.Value = Me.StartDate
    End Sub
    Private Sub frmCal_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Focus comes first so that the Alt+Down keystroke sent next reaches the picker and opens
        ' its drop-down.
        Me.DateTimePicker1.Focus()
        'put date picker foucus on "calendar"
        SendKeys.SendWait("%{DOWN}")
    End Sub

    Public Property StartDate() As Date
        Get
            Return Me.mStartDate
        End Get
        Set(ByVal value As Date)
            Me.mStartDate = value
        End Set
    End Property
End Class
