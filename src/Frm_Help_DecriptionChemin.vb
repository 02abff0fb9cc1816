''' <summary>
''' On load, four calls to RichTextBox_MiseEnFormeTexte pass phrases of the help text with the box's
''' current font name and size. Only the first call passes 0 as the integer argument, and only the
''' last leaves the second flag False. The embedded double quotes in the third phrase are escaped by
''' doubling them.
''' </summary>
Public Class Frm_Help_DecriptionChemin

    Private Sub Frm_Help_DecriptionChemin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        RichTextBox_MiseEnFormeTexte(RichTextBox, "PropSection", 0, RichTextBox.Font.Name, RichTextBox.Font.Size, True, True, False)
        RichTextBox_MiseEnFormeTexte(RichTextBox, "Actions", 1, RichTextBox.Font.Name, RichTextBox.Font.Size, True, True, False)
        RichTextBox_MiseEnFormeTexte(RichTextBox, "Utiliser le menu ""?/Aide"" pour une aide plus détaillée sur la description d'un Contour Chemin.", 1, RichTextBox.Font.Name, RichTextBox.Font.Size, True, True, False)
        RichTextBox_MiseEnFormeTexte(RichTextBox, "Enfin, l'utilisateur doit être conscient de la difficulté de traiter un cas quelconque et des limites à ce que l'on peut demander à cette fonctionnalité.", 1, RichTextBox.Font.Name, RichTextBox.Font.Size, True, False, False)

    End Sub
End Class
