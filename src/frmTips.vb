''' <summary>
''' Shows the tips text loaded from Tips.rtf in RichTextBox1 and fills the left of Panel1 with
''' 161×397 copies of PictureBox1's image. One copy is added at y=397 when the form loads. A second
''' copy is added at y=794 the first time the form grows taller than 794 pixels. A missing file or a
''' load error is shown and logged, and an error also closes the form.
''' </summary>
Public Class frmTips
    Inherits System.Windows.Forms.Form

    Dim PictureBox3 As PictureBox

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmTips_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim PictureBox2 As New PictureBox
        Dim strFile As String = clsShared.GetFileInAppPath("Tips.rtf")

        clsShared.SetTheme(Me)
        Try
            'this is for the tips form
            PictureBox2.Image = Me.PictureBox1.Image
            PictureBox2.Location = New Point(0, 397)
            PictureBox2.Size = New Size(161, 397)
            Panel1.Controls.Add(PictureBox2)

            If Len(strFile) = 0 Then
                MsgBox("Could not find Tips.rtf")
                clsShared.Log("Could not find Tips.rtf")
                ' The image copy added above stays, but no text is loaded.
                Return
            End If

            Me.RichTextBox1.LoadFile(strFile)
        Catch ex As Exception
            MsgBox(ex.Message)
            clsShared.Log("Tips: " & ex.Message, True)
            Me.Close()
        End Try
    End Sub

    Private Sub frmTips_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' The Nothing check means the copy is added only once, and it is not removed if the form
        ' shrinks again.
        If PictureBox3 Is Nothing Then
            If Me.Height > 794 Then
                PictureBox3 = New PictureBox
                PictureBox3.Image = Me.PictureBox1.Image
                PictureBox3.Location = New Point(0, 794)
                PictureBox3.Size = New Size(161, 397)
                Panel1.Controls.Add(PictureBox3)
            End If
        End If

    End Sub
End Class
