''' <summary>
''' Lets the user choose a section type and prepares the contour-path form for it: loading hides
''' that form, and each button fills cells 8 to 10 of the grid's first row, toggles the thin-section
''' group and label, closes this form and reshows the contour-path form titled as unsaved.
''' </summary>
Public Class Frm_TypeSection

    Private Sub Frm_TypeSection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Frm_ContourChemin.Hide()
        'Textes des labels sur deux lignes
        Lbl_SectionMince.Text = "Description de la Ligne Moyenne"
        Lbl_SectionMince.Text += ControlChars.Lf + ControlChars.Cr + "et des épaisseurs associées"
        Lbl_SectionMassive.Text = "Description du contour extérieur"
        Lbl_SectionMassive.Text += ControlChars.Lf + ControlChars.Cr + "et des éventuels contours intérieurs"
    End Sub

    'Bouton "Type Section Contours"
    Private Sub Btn_SectionMassive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_SectionMassive.Click

        With Frm_ContourChemin
            .Grid_ContourChemin.Item(8, 0).Value = ""
            .Grid_ContourChemin.Item(9, 0).Value = ""
            ' For contours, column 9 of row 0 is emptied, locked and greyed so it cannot be
            ' edited.
            .Grid_ContourChemin.Item(9, 0).ReadOnly = True
            .Grid_ContourChemin.Item(9, 0).Style.BackColor = Color.LightGray
            .Grid_ContourChemin.Item(10, 0).Value = ""
            .Grp_SectionMince.Enabled = False
            .Lbl_SectionMince.Visible = False
        End With
        Me.Close()
        Frm_ContourChemin.Text = "Contour Chemin - Non enregistré"
        Frm_ContourChemin.Show()
    End Sub

    'Bouton "Type Section mince"
    Private Sub Btn_SectionMince_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_SectionMince.Click

        With Frm_ContourChemin
            ' Val returns 0 when PFormat's result has no leading number and stops at the first
            ' non-numeric character, so "3 mm" gives 3.
            Dim EpaisseurE As Double = CDbl(CStr(Val(PFormat(.Txt_Epaisseur.Text))))
            .Grid_ContourChemin.Item(8, 0).Value = "Epaisseur"
            .Grid_ContourChemin.Item(9, 0).Value = EpaisseurE
            ' Unlocked and turned white so the thickness can be edited, undoing the contour
            ' setting.
            .Grid_ContourChemin.Item(9, 0).ReadOnly = False
            .Grid_ContourChemin.Item(9, 0).Style.BackColor = Color.White
            .Grid_ContourChemin.Item(10, 0).Value = "mm"
            .Grp_SectionMince.Enabled = True
            .Lbl_SectionMince.Visible = True
        End With
        Me.Close()
        Frm_ContourChemin.Text = "Contour Chemin - Non enregistré"
        Frm_ContourChemin.Show()
    End Sub
End Class
