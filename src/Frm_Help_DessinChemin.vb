''' <summary>
''' Loading the form makes three calls to RichTextBox_MiseEnFormeTexte with the box's current font,
''' all passing the integer 1. Only the first call sets the second flag, while the two section
''' titles set the third.
''' </summary>
Public Class Frm_Help_DessinChemin
    Private Sub Frm_Help_DessinChemin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        RichTextBox_MiseEnFormeTexte(RichTextBox, "PropSection", 1, RichTextBox.Font.Name, RichTextBox.Font.Size, True, True, False)
        RichTextBox_MiseEnFormeTexte(RichTextBox, "Informations affichées", 1, RichTextBox.Font.Name, RichTextBox.Font.Size, True, False, True)
        RichTextBox_MiseEnFormeTexte(RichTextBox, "Actions sur le dessin", 1, RichTextBox.Font.Name, RichTextBox.Font.Size, True, False, True)


    End Sub
End Class
