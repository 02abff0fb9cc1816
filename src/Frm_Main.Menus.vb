' Runs the main form's menu commands and display check boxes for a section contour. It covers
' opening and importing contours through the first cell of Grid_Sections, exporting the current
' contour to a .geo text file or to an Excel sheet, printing the calculation note, and choosing
' the element type and bandwidth options. The GEO export first reloads the contour from the
' temporary folder's file and keeps the chosen path in ac, so the next save dialog opens there.
' Each check box handler sets draw_ImgPlot and invalidates Img_Plot, so the plot repaints with the
' new option, and any error is silently ignored.
Option Strict Off
Option Explicit On

Imports SectionProperties

Imports excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Path of the last .geo file written by Export_ContourToFileGEO; it is empty until the first
    ''' export and then sets the dialog's default name and folder.
    ''' </summary>
    Private ac As String

#Region "Menus"

    Private Sub BarreDeMenu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles BarreDeMenus.Paint
        ' Draws a light gray separator two pixels above the bottom edge, across the full width of
        ' the menu bar; height and width are late-bound on sender because Option Strict is Off.
        e.Graphics.DrawLine(Pens.LightGray, 0, sender.height - 2, sender.width, sender.height - 2)
    End Sub

    Private Sub Menu_OpenContour_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_OpenContour.Click
        ' The contour file is loaded only when the first grid cell is already selected; otherwise
        ' the handler just moves the current cell there and loads nothing itself.
        If Grid_Sections.Rows(0).Cells(0).Selected = True Then
            Load_SectionContourFromFile(False)
        Else
            Grid_Sections.CurrentCell = Grid_Sections.Rows(0).Cells(0)
        End If
    End Sub

    Private Sub Menu_SaveContour_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_SaveContour.Click
        Export_ContourToFile(contour, cotation)
    End Sub

    Private Sub Chk_DessinAvecCotation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_DessinAvecCotation.CheckedChanged
        ' The erreur label sits right before End Sub, so any error in the redraw request simply
        ' ends the handler.
        On Error GoTo erreur
        draw_ImgPlot = True
        draw_ImgParamSection = True
        Img_Plot.Invalidate()
erreur:
    End Sub

    Private Sub CHk_DrawTriangles_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHk_DrawTriangles.CheckedChanged
        On Error GoTo erreur
        draw_ImgPlot = True
        Img_Plot.Invalidate()
erreur:
    End Sub

    Private Sub Img_Plot_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Img_Plot.MouseDown
        If Lst_DataUnits.Focused Then
            Btn_OKDimensions.Select()
        End If
        ' Comparing the button name as text matches MouseButtons.Right; only a right press
        ' switches the form cursor to the move shape.
        If e.Button.ToString = "Right" Then
            Me.Cursor = Cursors.SizeAll
        End If
    End Sub

    Private Sub Menu_ImportGEO_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_ImportGEO.Click
        Load_SectionContourFromFileGEO()
        ' The first cell is selected after import, as Menu_OpenContour expects. Après un import
        ' réussi (index_section = 0), jumpbuild évite de redemander un fichier contour.
        jumpbuild = (index_section = 0)
        ' jumpbuild is true only while this CurrentCell assignment runs, so it reaches only code
        ' triggered synchronously by the cell change and is reset to False straight after.
        Grid_Sections.CurrentCell = Grid_Sections.Rows(0).Cells(0)
        jumpbuild = False
    End Sub

    Private Sub Menu_ExportGEO_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_ExportGEO.Click
        Export_ContourToFileGEO()
    End Sub

    Private Sub Menu_PrintResults_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_PrintResults.Click
        Dim drawT As Boolean
        ' Dimensioned drawing is forced on for printing, and the user's setting is saved first so
        ' it can be restored; a change in Checked also fires its handler, which triggers a redraw.
        drawT = Chk_DessinAvecCotation.Checked
        Chk_DessinAvecCotation.Checked = True
        Dim MotGlobal As String
        MotGlobal = MyIdentity.Section
        If MyIdentity.Section = "" Then MyIdentity.Section = NomTypeSection(MySectionShape)
        EditionNOTEdeCALCUL(True, MyIdentity)
        MyIdentity.Section = MotGlobal
        Chk_DessinAvecCotation.Checked = drawT
    End Sub

    ''' <summary>
    ''' Maps a section shape to its French label for the calculation note; any shape not listed
    ''' gives "Section non définie".
    ''' </summary>
    Private Function NomTypeSection(ByVal SectionShape As Enu_SectionShape) As String
        Select Case SectionShape
            Case Enu_SectionShape.ShapeUnknowed : Return "Fichier contour"
            Case Enu_SectionShape.ShapeRectangle : Return "Rectangle plein"
            Case Enu_SectionShape.ShapeSolidRound : Return "Rond plein"
            Case Enu_SectionShape.ShapeRoundedBox : Return "Rectangle creux avec arrondis"
            Case Enu_SectionShape.ShapeHollowRound : Return "Rond creux"
            Case Enu_SectionShape.ShapeIBeam : Return "I bisymétrique"
            Case Enu_SectionShape.ShapeChannel : Return "I monosymétrique"
            Case Enu_SectionShape.ShapeIBeamWithStiffeners : Return "I bisymétrique avec renfort"
            Case Enu_SectionShape.ShapeAngles : Return "Cornière à ailes égales"
            Case Enu_SectionShape.ShapeUnequalAngles : Return "Cornière à ailes inégales"
            Case Enu_SectionShape.ShapeT : Return "Té symétrique"
            Case Enu_SectionShape.ShapeCBeamEqualFlanges : Return "C symétrique à ailes parallèles"
            Case Enu_SectionShape.ShapeCBeamSlopingFlanges : Return "C symétrique à ailes inclinées"
            Case Enu_SectionShape.ShapeLBeam : Return "I bisymétrique avec semelle additionnelle"

            Case Enu_SectionShape.ShapeSym2BoxGird : Return "Caisson II fermé bisymétrique"
            Case Enu_SectionShape.ShapeMonoSym2BoxGird : Return "Caisson II fermé monosymétrique"
            Case Enu_SectionShape.ShapeHollowArbitrary : Return "Polygone creux"
            Case Enu_SectionShape.ShapeSolidArbitrary : Return "Polygone plein"
            Case Enu_SectionShape.ShapeRoadPath : Return "Contour Chemin"

            Case Else : Return "Section non définie"
        End Select
    End Function

    Public Sub Export_ContourToFileGEO()
        Dim Fichier As String
        Dim Rd As String
        Dim nbcar, num_unit As Short
        Dim [long] As Integer
        Dim lignes As String
        Dim i, j As Integer

        ' The contour is always reread from the file "temp" in the temporary folder rather than
        ' taken from memory; if it has no name, the export stops before any dialog appears.
        Fichier = Dossiers.temp & "\" & "temp"
        contour = Get_ContourFromFile(Fichier)
        If contour.name = vbNullString Then Exit Sub

        With Dialog_SaveFile
            .Filter = "Fichiers contour (*.geo)|*.geo"
            .FileName = FileBaseNameShort(ac)
            .CheckFileExists = False
            .ValidateNames = True
            ' The first export starts in the data folder, and later exports start in the folder of
            ' the previous file.
            If ac = "" Then .InitialDirectory = Dossiers.data Else .InitialDirectory = FilePath(ac)
        End With

        If Dialog_SaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            If Dialog_SaveFile.FileName = "" Then Exit Sub
            ' The last four characters of the chosen name are dropped and ".geo" is appended, so
            ' "beam.geo" stays "beam.geo"; this relies on the name ending in a four-character
            ' extension.
            ac = Mid(Dialog_SaveFile.FileName, 1, Len(Dialog_SaveFile.FileName) - 4) & ".geo"

            ' The last separator is found for both "\" and the platform separator, and Rd keeps
            ' only the file name. For example, "C:\d\beam.geo" gives nbcar 5 and Rd "beam.geo";
            ' with no separator, Rd is the whole path.
            nbcar = Math.Max(InStrRev(ac, "\"), InStrRev(ac, IO.Path.DirectorySeparatorChar))
            If nbcar = 0 Then
                Rd = ac
            Else
                [long] = Len(ac)
                Rd = Mid(ac, nbcar + 1)
            End If

            num_unit = FreeFile()

            ' Output mode creates the file or overwrites an existing one.
            FileOpen(num_unit, ac, OpenMode.Output)

            PrintLine(num_unit, "RDM(-Dessin - Maillage)")
            PrintLine(num_unit, "Calcul des Structures par la Méthode des Eléments Finis")
            PrintLine(num_unit, " ")
            PrintLine(num_unit, "Version  - 6.15 - 18 Mars 2003")
            PrintLine(num_unit, " ")
            PrintLine(num_unit, "Utilisateur : Bureau Exemple - 1 rue Exemple - 00000 VILLE")
            PrintLine(num_unit, " ")
            PrintLine(num_unit, "$debut du fichier")
            PrintLine(num_unit, "$version")
            PrintLine(num_unit, "6.15")
            PrintLine(num_unit, "$SI unites")
            PrintLine(num_unit, "$nom du fichier")
            PrintLine(num_unit, Rd & " (généré par " & APPTITLE & ")")
            PrintLine(num_unit, "$date")
            ' The "d" format writes the short date in the current culture.
            PrintLine(num_unit, Format(Now, "d"))
            PrintLine(num_unit, "$points")
            ' The node count comes first, then one line per node with its 1-based index,
            ' coordinates scaled to metres and two fixed trailing fields. For a contour in mm, x =
            ' 1500 becomes 1.5 before PFormat formats it.
            PrintLine(num_unit, CStr(contour.nodes.nbnodes))
            lignes = ""
            ' Coordinates are stored in cm (or mm) and written in metres, so 25 cm becomes 0.25.
            ' Un contour en mm (chemin, fichier mm) est divisé par 1000.
            Dim ech As Double = If(contour.unit = "mm", 1000, 100)
            For i = 1 To contour.nodes.nbnodes
                lignes = i & " " & PFormat(contour.nodes.x(i) / ech) & " " & PFormat(contour.nodes.y(i) / ech) & " 1 1.00"
                PrintLine(num_unit, lignes)
            Next
            PrintLine(num_unit, "$courbes")
            For j = 1 To contour.segments.nbsegments
                ' Each segment line refers to nodes by the same 1-based indices written under
                ' $points, so both loops must use the contour's own numbering; j is written as the
                ' curve number.
                lignes = "segment " & contour.segments.startnode(j) & " " & contour.segments.endnode(j) & " 101 " & j
                PrintLine(num_unit, lignes)
            Next
            PrintLine(num_unit, "//// fin")

            ' A fixed trailer follows: window, mesh settings and the end marker, identical for
            ' every contour.
            PrintLine(num_unit, "$fenetre")
            PrintLine(num_unit, "0  1 0  1")
            PrintLine(num_unit, "$maillage")
            PrintLine(num_unit, "elements 3000")
            PrintLine(num_unit, "lissage 3")
            PrintLine(num_unit, "jacobien 0.7 ")
            PrintLine(num_unit, "////")
            PrintLine(num_unit, "$fin du fichier")
            PrintLine(num_unit, " ")

            FileClose(num_unit)

            MsgBox("Fichier " & UCase(Rd) & " créé pour RDM6", MsgBoxStyle.OkOnly, APPTITLE)
        End If

    End Sub

    Private Sub Menu_ParametresProjet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_ParametresProjet.Click
        Frm_ParamProjet.Show()
    End Sub

    Private Sub Menu_Quitter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_Quitter.Click
        Dim reponse As Short
        reponse = MsgBox("Voulez-vous quitter l'application?", MsgBoxStyle.OkCancel, APPTITLE)
        ' MsgBoxResult.Ok equals 1, so End stops the whole process immediately, without the usual
        ' form closing events.
        If reponse = 1 Then End
    End Sub

    Private Sub Menu_ExportInfosContour_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_ExportInfosContour.Click
        ' Excel opens visibly with a new workbook before the contour is checked, so an empty
        ' contour leaves an open, blank sheet.
        Dim excelApp As New excel.Application
        excelApp.Visible = True
        Dim excelBClasseur As excel.Workbook = excelApp.Workbooks.Add(1)
        Dim excelWSheet As excel.Worksheet
        excelWSheet = excelBClasseur.Worksheets(1)

        Dim i, j, nbnodes, nbseg, k, tampon As Integer
        If contour.nodes.nbnodes > 0 Then
            Dim numNoeud, numSegment As Integer
            nbnodes = contour.nodes.nbnodes
            nbseg = contour.segments.nbsegments
            tampon = 2
            ' i stays 0, so labels go in column B (j + i) and values in column D (j + 2). Rows
            ' start at tampon = 2 and k moves down one row per entry: title in row 2, name in row
            ' 4, node and segment counts in rows 5 and 6.
            j = 2
            k = 0 : i = 0

            excelWSheet.Cells(tampon + k, j + i).value = "INFORMATIONS SUR LE CONTOUR"
            excelWSheet.Cells(tampon + k, j + i).Font.Bold = True
            k = k + 1 : excelWSheet.Cells(tampon + k, j + i).value = ""
            k = k + 1 : excelWSheet.Cells(tampon + k, j + i).value = "Nom" : excelWSheet.Cells(tampon + k, j + 2).value = contour.name
            k = k + 1 : excelWSheet.Cells(tampon + k, j + i).value = "Nombre de noeuds" : excelWSheet.Cells(tampon + k, j + 2).value = nbnodes
            k = k + 1 : excelWSheet.Cells(tampon + k, j + i).value = "Nombre de segments" : excelWSheet.Cells(tampon + k, j + 2).value = nbseg
            k = k + 1 : excelWSheet.Cells(tampon + k, j + i).value = ""
            k = k + 1 : excelWSheet.Cells(tampon + k, j + i).value = "Description des noeuds"

            ' Contour x values go under the "y (cm)" heading and y values under "z (cm)". CSng
            ' shortens each coordinate to single precision in the sheet.
            k = k + 1 : excelWSheet.Cells(tampon + k, j + i).value = "Numéro" : excelWSheet.Cells(tampon + k, j + 1).value = "y (cm)" : excelWSheet.Cells(tampon + k, j + 2).value = "z (cm)"
            ' With N nodes, the node rows run from 10 to 9 + N and the segment table heading lands
            ' on row 12 + N. For N = 4, segments start at row 17.
            For numNoeud = 1 To nbnodes
                k = k + 1 : excelWSheet.Cells(tampon + k, j + i).value = numNoeud : excelWSheet.Cells(tampon + k, j + 1).value = CSng(contour.nodes.x(numNoeud)) : excelWSheet.Cells(tampon + k, j + 2).value = CSng(contour.nodes.y(numNoeud))
            Next

            k = k + 1 : excelWSheet.Cells(tampon + k, j + i).value = ""
            k = k + 1 : excelWSheet.Cells(tampon + k, j + i).value = "Description des segments"

            k = k + 1 : excelWSheet.Cells(tampon + k, j + i).value = "Numéro" : excelWSheet.Cells(tampon + k, j + 1).value = "Noeud Debut" : excelWSheet.Cells(tampon + k, j + 2).value = "Noeud Fin"
            For numSegment = 1 To nbseg
                k = k + 1 : excelWSheet.Cells(tampon + k, j + i).value = numSegment : excelWSheet.Cells(tampon + k, j + 1).value = contour.segments.startnode(numSegment) : excelWSheet.Cells(tampon + k, j + 2).value = contour.segments.endnode(numSegment)
            Next

        End If
    End Sub

    Private Sub Menu_Elem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_Elem3.Click
        ' The two element-type items act as a radio pair: one is unchecked before the other is
        ' checked, and the label shows the current choice.
        Menu_Elem6.Checked = False
        Menu_Elem3.Checked = True
        Lbl_NbNoeudsElem.Text = "Eléments triangles à 3 noeuds"
    End Sub

    Private Sub Menu_Elem6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_Elem6.Click
        Menu_Elem3.Checked = False
        Menu_Elem6.Checked = True
        Lbl_NbNoeudsElem.Text = "Eléments triangles à 6 noeuds"
    End Sub

    Private Sub Menu_RedBandWidth_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_RedBandWidth.Click
        ' The label is set from the state before the toggle at the end. If reduction was checked,
        ' the label becomes "Pas de réduction…" and the item then becomes unchecked.
        If Menu_RedBandWidth.Checked = True Then
            Lbl_ReduceBand.Text = "Pas de réduction de largeur de bande"
            Dim msg As String = "Le temps de calcul pourra être plus long"
            MsgBox(msg, MsgBoxStyle.OkCancel, APPTITLE)
        Else
            Lbl_ReduceBand.Text = "Réduction de largeur de bande"
        End If
        Menu_RedBandWidth.Checked = Not Menu_RedBandWidth.Checked
    End Sub

#End Region

#Region "Affichage du contour"

    Private Sub Chk_RepereInitial_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_RepereInitial.CheckedChanged
        On Error GoTo erreur
        draw_ImgPlot = True
        Img_Plot.Invalidate()
erreur:
    End Sub

    Private Sub Chk_ReperePrincipal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_ReperePrincipal.CheckedChanged
        On Error GoTo erreur
        draw_ImgPlot = True
        Img_Plot.Invalidate()
erreur:
    End Sub

    Private Sub Chk_RepereUtilisateur_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_RepereUtilisateur.CheckedChanged
        On Error GoTo erreur
        draw_ImgPlot = True
        Img_Plot.Invalidate()
erreur:
    End Sub

    Private Sub Chk_CentresGS_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_CentresGS.CheckedChanged
        On Error GoTo erreur
        draw_ImgPlot = True
        Img_Plot.Invalidate()
erreur:
    End Sub

    Private Sub Chk_ANP_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_ANP.CheckedChanged
        On Error GoTo erreur
        draw_ImgPlot = True
        Img_Plot.Invalidate()
erreur:
    End Sub

    Private Sub Txt_yU_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Txt_yU.KeyPress
        ' Enter only moves focus to the calculate button; it does not click it.
        If e.KeyChar = Chr(13) Then Btn_CalculateProperties.Select()
    End Sub

#End Region

End Class
