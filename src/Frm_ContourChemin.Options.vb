Partial Public Class Frm_ContourChemin
    Inherits System.Windows.Forms.Form


    Private Sub Btn_EpaisseurUnique_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_EpaisseurUnique.Click
        'affecte l'épaisseur unique à toutes les actions de type "Epaisseur"

        Dim beginline As Integer
        Dim endline As Integer
        Dim i As Integer

        beginline = 0
        endline = Grid_ContourChemin.Rows.Count - 1
        For i = beginline To endline ' parcourt les lignes


            ' Column 8 holds the action type and column 9 its value. Only rows whose type is
            ' exactly "Epaisseur" are changed.
            If Grid_ContourChemin.Item(8, i).Value = "Epaisseur" Then 'l'action est de type epaisseur
                'définit la nouvelle valeur pour l'épaisseur
                Grid_ContourChemin.Item(9, i).Value = TraiteReal(Txt_Epaisseur.Text)
            End If


        Next i
    End Sub


    Private Sub Chk_DesactiverTraitement_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_DesactiverTraitement.CheckedChanged
        'Active/désactive le traitement du chemin
        ' 1/ Dans le grid permet de mettre à jour le chemin
        ' 2/ Et dans Frm_TypeSection permet de mettre à jour le Dessin


        If Chk_DesactiverTraitement.Checked = False Then

            BuildAndDraw_Chemin() 'met à jour le dessin

        End If

    End Sub

    Private Sub NouveauContourCheminToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NouveauContourCheminToolStripMenuItem.Click

        Dim msg As String
        Dim rep As Short


        ' A grid with a single row is treated as holding no path, so it is cleared without asking.
        If Grid_ContourChemin.Rows.Count > 1 Then ' un chemin exite, il sera perdu

            msg = "Le chemin actuel sera perdu. Continuer?"
            rep = MsgBox(msg, vbOKCancel, APPTITLE & " - Contour Chemin")

            If rep = vbCancel Then Exit Sub

        End If

        ' CellEndEdit stays True only while the grid is reset. It is cleared before
        ' BuildAndDraw_Chemin runs.
        CellEndEdit = True
        Initialiser_GridContourChemin()
        Lst_Actions.Visible = False
        CellEndEdit = False
        ' This is set before the rebuild so it is already in place when the path is drawn.
        etapechanged = 1
        BuildAndDraw_Chemin()


        Frm_TypeSection.Show()
    End Sub

End Class
