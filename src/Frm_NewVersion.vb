''' <summary>
''' Shows formatted rich text with clickable links and a close button. On load the text is formatted
''' in the box's current font; clicked links are opened through the shell.
''' </summary>
Public Class Frm_NewVersion

    Private Sub RichTextBox_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles RichTextBox.LinkClicked
        Try
            ' Hands the link text to the system's default handler. Any launch failure shows a
            ' message box instead of raising an error.
            Process.Start(e.LinkText)
        Catch ex As Exception
            MsgBox("Problème d'accès au site", MsgBoxStyle.OkOnly, APPTITLE)
        End Try
    End Sub

    Private Sub Frm_NewVersion_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call RichTextBox_MiseEnFormeTexte(RichTextBox, "PropSection", 0, RichTextBox.Font.Name, RichTextBox.Font.Size, True, True, False)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
