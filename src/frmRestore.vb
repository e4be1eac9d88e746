''' <summary>
''' Lists the backup (.bak) files in the data directory whose names contain the events name,
''' labelling each with its last-write time, and on confirmation copies the chosen file over the
''' event XML file and logs the result. EventsName must be set before the form is shown because Load
''' reads it to build the search pattern. If it is empty, the pattern becomes "*" &amp; "" &amp;
''' "*.bak", so every backup is listed. DialogResult is set to OK only after a successful copy.
''' </summary>
Public Class frmRestore
    Inherits frmNotePic

    Private mstrName As String

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' With nothing selected the handler returns and the form stays open.
        If cboFiles.SelectedIndex < 0 Then
            Exit Sub
        End If

        If MsgBox("Do you want to replace all the data associated with the name " & _
                  mstrName & " and replace it with the data in file " & _
                    cboFiles.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Try
                ' Each item reads "yyyy-MM-dd HH:mm - file.bak". The 16-character stamp contains
                ' no " - ", so IndexOf returns 16, and adding 3 starts the file name at 19.
                My.Computer.FileSystem.CopyFile(clsShared.DataDirectory & "\" & _
                        cboFiles.Text.Substring(cboFiles.Text.IndexOf(" - ") + 3), _
                        clsShared.EventXmlFile, True)
                clsShared.Log("all the data associated with the name " & mstrName & _
                                " was replaced with the data in file " & cboFiles.Text)
                DialogResult = Windows.Forms.DialogResult.OK
            Catch ex As Exception
                MsgBox("Replace Data: " & ex.Message)
                clsShared.Log("Replace Data: " & ex.Message, True)
            End Try
        End If

        ' Closes in every case: declined, failed or succeeded. The caller tells these apart only
        ' through DialogResult.
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub

    Private Sub frmRestore_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Len(mstrName) = 0 Then
            MsgBox("The programmer forgot the name!")
            clsShared.Log("Hey programmer Sam you forgot the name!")
        End If
        clsShared.SetTheme(Me)
        cmdMin.Visible = False
        cmdClose.Visible = False

        ' Dir with a pattern starts the search, and Dir() with no argument returns the next match,
        ' or "" when none remain.
        Dim strFile As String = Dir(clsShared.DataDirectory & "\*" & _
                                    mstrName & "*.bak")
        While strFile <> ""
            cboFiles.Items.Add(Format(My.Computer.FileSystem.GetFileInfo _
                                      (clsShared.DataDirectory & "\" & _
                                       strFile).LastWriteTime, "yyyy-MM-dd HH:mm") & _
                                       " - " & strFile)
            strFile = Dir()
        End While
    End Sub

    Public WriteOnly Property EventsName() As String
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property
End Class
