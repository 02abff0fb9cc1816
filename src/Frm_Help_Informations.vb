''' <summary>
''' When the form loads, passes four phrases to PropSection.RichTextBox_MiseEnFormeTexte for its
''' RichTextBox, one call each, in a fixed order.
''' </summary>
Public Class Frm_Help_Informations

    Private Sub Frm_Help_Informations_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Every call passes 0 and the box's own font name and size, so only the text and flags
        ' vary.
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "Nombre de noeuds", 0, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, False, True)
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "Nombre d'éléments", 0, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, False, True)
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "Temps de calcul", 0, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, False, True)
        ' Unlike the three calls before it, this one passes False as the final flag.
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "Note", 0, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, False, False)
    End Sub

End Class
