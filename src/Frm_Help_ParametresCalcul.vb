''' <summary>
''' Handles two independent events of the form and its RichTextBox. On load it passes seven phrases
''' in turn to PropSection.RichTextBox_MiseEnFormeTexte. When a link in the box is clicked, it hands
''' the link text to the operating system to open.
''' </summary>
Public Class Frm_Help_ParametresCalcul

#Region " Gestion des Hyperliens "

    Private Sub RichTextBox_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles RichTextBox.LinkClicked
        Try
            ' Process.Start with the raw link text lets the shell choose the default handler, such
            ' as a browser for a web address.
            System.Diagnostics.Process.Start(e.LinkText)
        Catch ex As Exception
            ' A failure to start is reported with the application title as caption instead of
            ' propagating out of the event.
            MsgBox("Problème d'accès au site", MsgBoxStyle.OkOnly, APPTITLE)
        End Try
    End Sub

#End Region

    Private Sub Frm_Help_ParametresCalcul_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Most calls here pass 1 as the numeric argument; the "-->" and "PropSection" calls pass
        ' 0.
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "Maillage de la section", 1, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, False, True)
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "Repère utilisateur", 1, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, False, True)
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "Modification des paramètres", 1, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, False, True)
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "Note", 1, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, False, False)
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "-->", 0, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, False, False)
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "Triangle", 1, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, False, False)
        ' Only this call passes True for the second-to-last flag.
        PropSection.RichTextBox_MiseEnFormeTexte(Me.RichTextBox, "PropSection", 0, Me.RichTextBox.Font.Name, Me.RichTextBox.Font.Size, True, True, False)
    End Sub
End Class
