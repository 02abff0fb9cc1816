''' <summary>
''' On load, passes four phrases in a fixed order to PropSection.RichTextBox_MiseEnFormeTexte for
''' the form's RichTextBox, each with the box's current font name and size.
''' </summary>
Public Class Frm_Help_SectionMince

    Private Sub Frm_Help_SectionMince_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "PropSection", 0, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, True, False)
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "ligne moyenne", 1, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, True, False)
        ' Doubled quotes are Visual Basic's escape for a literal quote, so the text holds the
        ' button name in quotation marks.
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "Pour cela, cliquer le bouton ""Type Section mince""", 1, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, True, False)
        ' Only this call passes False then True as the final two flags.
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "Epaisseur", 1, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, False, True)

    End Sub

End Class
