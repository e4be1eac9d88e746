' Drags the window by its top panel and can carry the other open forms along by the same distance.
' MouseDown records the grab point and the starting position, MouseMove follows the cursor, and
' MouseUp shifts the other forms.
Partial Public Class frmNotePic

    Private mouse_offset As Point
    Private frmOffsetLeft As Integer
    Private frmOffsetTop As Integer
    Private frmName As String = String.Empty

    Public Sub New()
        InitializeComponent()
        AddHandler pnlTop.MouseDown, AddressOf pnlTop_MouseDown
    End Sub

    Private Sub pnlTop_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Negated grab point, so a grab at (10,5) with the cursor at (300,200) places the form at
        ' (290,195).
        mouse_offset = New Point(-e.X, -e.Y)
        frmOffsetLeft = Me.Left
        frmOffsetTop = Me.Top
        frmName = Me.Name
    End Sub

    Private Sub pnlTop_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlTop.MouseMove
        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            Dim sPnt As Point = MousePosition
            sPnt.Offset(mouse_offset.X, mouse_offset.Y)
            Me.Location = sPnt
        End If
    End Sub

    Private Sub cmdclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Dim p As New clsXMLCfgFile(clsShared.ConfigXmlFile)
        Dim fActive As Form

        fActive = Form.ActiveForm

        ' Minimizes instead of closing only when the setting is exactly "True" and the shared
        ' event form is active.
        If p.GetSingleItem("xequalsmin") = "True" AndAlso fActive Is clsShared.EventForm Then
            cmdMin_Click(sender, e)
        Else
            Me.Close()
        End If
    End Sub

    Private Sub cmdMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMin.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub pnlTop_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlTop.MouseUp
        Dim f As Form

        If clsShared.EventForm.gblnDragTogeth Then
            For Each f In My.Application.OpenForms
                If f.Name <> frmName Then
                    ' Each form named differently from the one recorded at MouseDown moves by the
                    ' drag distance; a move from left 50 to 80 shifts it 30.
                    f.Left = f.Left + (Me.Location.X - frmOffsetLeft)
                    f.Top = f.Top + (Me.Location.Y - frmOffsetTop)

                    ' Keeps at least 100 pixels inside the working area's left, right and bottom
                    ' edges and the top at or below zero.
                    If f.Left + f.Width < 0 Then f.Left = 100 - f.Width
                    If f.Top < 0 Then f.Top = 0

                    If f.Left + 100 > My.Computer.Screen.WorkingArea.Width Then f.Left = My.Computer.Screen.WorkingArea.Width - 100
                    If f.Top + 100 > My.Computer.Screen.WorkingArea.Height Then f.Top = My.Computer.Screen.WorkingArea.Height - 100
                End If
            Next
        End If
    End Sub

End Class
