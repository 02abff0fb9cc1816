''' <summary>
''' On load, five calls to RichTextBox_MiseEnFormeTexte each pass a phrase from the help text, the
''' integer 0, the box's own font name and size, and three flags. The first and last calls set the
''' second flag, while the three middle section titles set the third instead.
''' </summary>
Public Class Frm_Help_ContourChemin

    Private Sub Frm_Help_ContourChemin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        RichTextBox_MiseEnFormeTexte(RichTextBox, "PropSection", 0, RichTextBox.Font.Name, RichTextBox.Font.Size, True, True, False)
        RichTextBox_MiseEnFormeTexte(RichTextBox, "Principe", 0, RichTextBox.Font.Name, RichTextBox.Font.Size, True, False, True)
        RichTextBox_MiseEnFormeTexte(RichTextBox, "Utilisation", 0, RichTextBox.Font.Name, RichTextBox.Font.Size, True, False, True)
        RichTextBox_MiseEnFormeTexte(RichTextBox, "Modification du Contour Chemin", 0, RichTextBox.Font.Name, RichTextBox.Font.Size, True, False, True)
        RichTextBox_MiseEnFormeTexte(RichTextBox, "Une aide détaillée est accessible dans la fenêtre Contour Chemin", 0, RichTextBox.Font.Name, RichTextBox.Font.Size, True, True, False)

    End Sub
End Class
