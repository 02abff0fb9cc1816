''' <summary>
''' Edits the project identity held in the shared MyIdentity object. Load copies its fields into the
''' text boxes, OK writes them back, and cancel asks for confirmation first. Every close then calls
''' Frm_Main.Traitement_ModeExpert.
''' </summary>
Public Class Frm_ParamProjet
    Private APPTITLE As String = Application.ProductName & " v" & Mid(Application.ProductVersion, 1, InStrRev(Application.ProductVersion, ".") - 1)

    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        ' With Ctrl held, OK opens the expert dialog instead, saves nothing and leaves this form
        ' open.
        If My.Computer.Keyboard.CtrlKeyDown Then
            frm_ModeExpert.ShowDialog()
            frm_ModeExpert.Dispose()

            ' Re-reads MODEEXPERT after the dialog so the icon matches.
            img_Expert.Visible = MODEEXPERT
        Else
            MyIdentity.Comment = Txt_Comment.Text
            MyIdentity.Projet = Txt_ProjectName.Text
            MyIdentity.Section = txt_SectionName.Text
            MyIdentity.Societe = Txt_SocietyName.Text
            MyIdentity.Utilisateur = Txt_UserName.Text
            ' Always points to "Frm_Main" in the application folder, whatever was typed.
            MyIdentity.FileName = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "Frm_Main")

            Me.Close()
        End If
    End Sub

    Private Sub Btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Annuler.Click

        Dim Reponse As Short

        Reponse = MsgBox("Quitter sans modifications ?", MsgBoxStyle.YesNo, APPTITLE & " - Paramètres du projet")

        ' Any answer but Yes keeps the form open with its edits.
        If Reponse = vbYes Then
            Me.Close()
        End If
    End Sub

    Private Sub Frm_ParamProjet_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call Frm_Main.Traitement_ModeExpert()
    End Sub

    Private Sub Frm_ParamProjet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        img_Expert.Visible = MODEEXPERT

        Txt_Comment.Text = MyIdentity.Comment
        Txt_ProjectName.Text = MyIdentity.Projet
        txt_SectionName.Text = MyIdentity.Section
        Txt_SocietyName.Text = MyIdentity.Societe
        Txt_UserName.Text = MyIdentity.Utilisateur
    End Sub
End Class
