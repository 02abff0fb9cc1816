' Fills the About window when it loads, building a logo from separately styled text pieces in one
' rich text box and writing contact lines into a second box. Clicking a link detected in that
' second box opens it through the system shell, and a message box is shown if that fails.
Imports System.Drawing.Color
Imports System.Drawing

Public Class Frm_About

    'Description : Chargement de la fenêtre "A propos"
    'Entée : /
    'Sortie : /
    Private Sub Frm_About_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim police As String = "Calibri"

        'Ecriture logo PropSection
        RTxtBx_LogoPropSection.BackColor = Color.White
        RTxtBx_LogoPropSection.Text = String.Empty
        ' Each font or colour set here applies only to the text inserted next at the caret, so
        ' every style must be set before its piece of text.
        RTxtBx_LogoPropSection.SelectionFont = New Font(police, 32, FontStyle.Italic Or FontStyle.Bold)
        RTxtBx_LogoPropSection.SelectionColor = Color.DarkCyan
        RTxtBx_LogoPropSection.SelectedText = "Prop"
        RTxtBx_LogoPropSection.SelectionFont = New Font(police, 10)
        RTxtBx_LogoPropSection.SelectedText = " "
        RTxtBx_LogoPropSection.SelectionFont = New Font(police, 32, FontStyle.Bold)
        RTxtBx_LogoPropSection.SelectionColor = Color.Red
        RTxtBx_LogoPropSection.SelectedText = "Section"
        ' The tiny 3-point font keeps the two carriage returns as a narrow gap before the version
        ' line.
        RTxtBx_LogoPropSection.SelectionFont = New Font(police, 3)
        RTxtBx_LogoPropSection.SelectedText = vbCr & vbCr
        RTxtBx_LogoPropSection.SelectionFont = New Font(police, 12)
        RTxtBx_LogoPropSection.SelectionColor = Color.Black
        RTxtBx_LogoPropSection.SelectedText = "Version " & APPVERSION & "  (06-2013)"

        'Ecriture des coordonnées
        RTxtBx_ELNEVIK.Text = String.Empty
        RTxtBx_ELNEVIK.SelectedText = "Parc des exemples"
        RTxtBx_ELNEVIK.SelectedText = vbCr & "Allée des tilleuls"
        RTxtBx_ELNEVIK.SelectedText = vbCr & "Bâtiment B"
        RTxtBx_ELNEVIK.SelectedText = vbCr & "00000 Villeneuve (France)"
        RTxtBx_ELNEVIK.SelectedText = vbCr & vbCr & "http://www.editeur.example"
        RTxtBx_ELNEVIK.SelectedText = vbCr & "(+33) 1 00 00 00 00"

    End Sub

    'Lien du site
    Private Sub RTxtBx_ELNEVIK_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles RTxtBx_ELNEVIK.LinkClicked
        ' Any exception from opening the link is caught, so a failed launch does not crash the
        ' form.
        Try
            'Link Click
            System.Diagnostics.Process.Start(e.LinkText)
        Catch ex As Exception
            'There was a problem, notify the user
            MsgBox("Problème d'accès au site", , APPTITLE)
        End Try
    End Sub

End Class
