''' <summary>
''' Opens a help window whose rich-text links are started through Process.Start when clicked. Any
''' exception from that call is caught and reported in a message box titled with APPTITLE rather
''' than propagated. On load, four phrases are passed in turn to RichTextBox_MiseEnFormeTexte along
''' with the box's current font name and size.
''' </summary>
Public Class Frm_Help

    Private Sub RichTextBox_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles RichTextBox.LinkClicked

        Try
            Process.Start(e.LinkText)
        Catch ex As System.Exception
            MsgBox("Problème d'accès au site", 0, APPTITLE)
        End Try

    End Sub

    Private Sub Frm_Help_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        RichTextBox_MiseEnFormeTexte(RichTextBox, "Note importante", 1, RichTextBox.Font.Name, RichTextBox.Font.Size, True, False, False)
        RichTextBox_MiseEnFormeTexte(RichTextBox, "Note", 1, RichTextBox.Font.Name, RichTextBox.Font.Size, True, False, False)
        RichTextBox_MiseEnFormeTexte(RichTextBox, "Triangle", 1, RichTextBox.Font.Name, RichTextBox.Font.Size, True, False, False)
        RichTextBox_MiseEnFormeTexte(RichTextBox, "PropSection", 0, RichTextBox.Font.Name, RichTextBox.Font.Size, True, True, False)


    End Sub
End Class
