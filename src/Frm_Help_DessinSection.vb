''' <summary>
''' Loading the form makes three calls to RichTextBox_MiseEnFormeTexte, all with integer 1 and the
''' box's current font name and size. The two section titles set the first and third flags, while
''' the last call passes all three flags False.
''' </summary>
Public Class Frm_Help_DessinSection

    Private Sub Frm_Help_DessinSection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        RichTextBox_MiseEnFormeTexte(RichTextBox, "Informations affichées", 1, RichTextBox.Font.Name, RichTextBox.Font.Size, True, False, True)
        RichTextBox_MiseEnFormeTexte(RichTextBox, "Actions sur le dessin", 1, RichTextBox.Font.Name, RichTextBox.Font.Size, True, False, True)
        RichTextBox_MiseEnFormeTexte(RichTextBox, "CHRW(969)", 1, RichTextBox.Font.Name, RichTextBox.Font.Size, False, False, False)

    End Sub
End Class
