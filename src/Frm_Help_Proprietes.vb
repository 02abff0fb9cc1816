''' <summary>
''' Passes three phrases to PropSection.RichTextBox_MiseEnFormeTexte when the form loads. When
''' Btn_Formules is clicked, it opens a PDF of formulas.
''' </summary>
Public Class Frm_Help_Proprietes

    Private Sub Frm_Help_Proprietes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "PropSection", 0, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, True, False)
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "Note", 0, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, False, False)
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "Références", 0, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, False, True)
    End Sub

    Private Sub Btn_Formules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Formules.Click
        Dim CheminFileFormules As String
        ' The file is expected beside the executable, in the folder given by
        ' My.Application.Info.DirectoryPath.
        CheminFileFormules = My.Application.Info.DirectoryPath & "\Formules.pdf"
        Try
            ' Process.Start on a document path opens it with the program associated with .pdf
            ' files.
            System.Diagnostics.Process.Start(CheminFileFormules)
        Catch ex As Exception
            ' The path is appended so a missing file can be located; the form's caption titles the
            ' box.
            MessageBox.Show(ex.Message & vbCrLf & CheminFileFormules, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
