''' <summary>
''' On load, hands two phrases to PropSection.RichTextBox_MiseEnFormeTexte for the form's
''' RichTextBox, then returns.
''' </summary>
Public Class Frm_Help_FichierContour

    Private Sub Frm_Help_FichierContour_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both calls pass 0 and the box's current font name and size, differing only in the text
        ' and last two flags.
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "PropSection", 0, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, True, False)
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "Format d'un fichier Contour", 0, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, False, True)
    End Sub

End Class
