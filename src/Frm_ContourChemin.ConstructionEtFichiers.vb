' Builds and previews a section contour described as a path of actions in Grid_ContourChemin, and
' handles the form's saving, loading, undo and transfer to Frm_Main. Stocker_Chemin copies the
' grid into the shared chemin record. BuildAndDraw_Chemin then compares it with cheminSave through
' chemUnchanged and either reuses the saved contour, mean line and pointers or rebuilds them with
' TraitementChemin, before laying out numbered pointer markers, a direction arrow and the axis
' frame for Draw_Chemin. Sauvegarder_Chemin snapshots the grid into grid_save, which the undo
' command restores, and saving, opening, quitting or transferring refreshes that snapshot. Btn_OK
' checks the enclosed area with AireChemin before handing the contour to Frm_Main, and the
' jumpchange flag makes BuildAndDraw_Chemin return at once while controls are being refilled.
Imports System.Math
Imports SectionProperties
Imports SectionProperties.Section
Imports SectionProperties.Contour
Imports SectionProperties.Drawing
Imports PropSection.Contour
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.DataGridViewCell

Partial Public Class Frm_ContourChemin
    Inherits Form

#Region " Construction et dessin "
    ''' <summary>
    ''' Rebuilds the preview from the grid. It returns at once while jumpchange is set, when more
    ''' than one row is selected or when processing is disabled. The contour is rebuilt only when
    ''' chemUnchanged reports a difference from the last processed path; otherwise the saved
    ''' contour, mean line and pointers are reused, so redraws triggered by display checkboxes do
    ''' not reprocess the path.
    ''' </summary>
    Public Sub BuildAndDraw_Chemin()
        Dim angle1 As Double, xscale As Double, yscale As Double, scale As Double
        Dim i As Integer, nbpoints As Integer
        Dim curpointer() As STR_Pointeur

        If jumpchange Then Exit Sub
        If Grid_ContourChemin.SelectedRows.Count > 1 Then Exit Sub
        If Chk_DesactiverTraitement.Checked Then Exit Sub

        draw_ImgChemin = False
        chemin_contour = Nothing
        chemin_mesh = Nothing

        '.Remplissage des variables pour traiter le chemin
        Dim chemin_nbactions As Int16 = Grid_ContourChemin.Rows.Count
        ' Refills chemin from the grid; chemUnchanged below compares it with cheminSave, the last
        ' path that went through TraitementChemin.
        Stocker_Chemin()

        '.Vérification que le chemin a changé 
        Dim bychangementdeparametres As Boolean = chemUnchanged(chemin, cheminSave)
        Dim traitement = New TraitementChemin
        '-- réutilisation du chemin sauvegardé
        If bychangementdeparametres Then
            chemin_contour = Nothing
            chemin_contour = chemin_contourSave
            chemin_lignemoyenne = Nothing
            chemin_lignemoyenne = chemin_lignemoyenneSave
            ' Pointer arrays are 1-based: slot 0 is allocated but never filled, so nbpoints is the
            ' length minus one.
            nbpoints = PointeursSave.Length - 1
            ReDim curpointer(0 To nbpoints)
            For i = 1 To nbpoints
                curpointer(i) = PointeursSave(i)
            Next
            '-- Nouveau chemin : traitement
        Else
            ' Remembered before processing so that the next call can detect an unchanged path,
            ' even if this one turns out to be invalid.
            cheminSave = chemin
            ' Btn_OK relies on this flag; a reused path keeps the value found when it was built.
            contourvalide = True
            traitement.Chemin = chemin
            chemin_contour = Nothing
            chemin_contour = traitement.creerContour()
            ' The second result is kept in chemin_contourSave for the reuse branch above.
            chemin_contourSave = traitement.creerContour

            '.....Réactualisation d'un chemin invalide
            If traitement.Chemin.erreur <> "" Then
                Dim chem As STR_CHEMIN = chemin
                Dim message As String = traitement.Chemin.erreur
                Dim erreur As String
                Dim i2 As Integer = 0
                Do
                    erreur = ""
                    ' chem.erreur is cleared before each retry so that a leftover message is not
                    ' carried into the next run.
                    chem.nbactions -= 1
                    chem.erreur = ""
                    traitement.Chemin = chem
                    chemin_contour = Nothing
                    chemin_contour = traitement.creerContour
                    i2 += 1
                Loop Until traitement.Chemin.erreur = "" Or chem.nbactions < 2
                ' The reported action is the number of actions left plus one. Example with five
                ' actions where the fourth is invalid: four actions still fail, three succeed, so
                ' i2 = 2 and action = 5 - (2 - 1) = 4.
                Dim action As Integer = chemin.nbactions - (i2 - 1)
                ' The saved contour is that of the shortened path while cheminSave holds the full
                ' path, so an unchanged invalid path later redraws the shortened contour without
                ' processing again.
                chemin_contourSave = traitement.creerContour
                contourvalide = False
                MsgBox("Création du Contour impossible - Corrigez sa description." & _
                     ControlChars.Lf & ControlChars.Lf & _
                     "( L'action n° " & action & " n'est pas valide)")
            End If
            chemin_lignemoyenne = Nothing
            chemin_lignemoyenne = traitement.LigneMoyenne
            chemin_lignemoyenneSave = traitement.LigneMoyenne
            ' Pointers come from the same TraitementChemin run and go both to the working array
            ' and to PointeursSave for the reuse branch.
            nbpoints = traitement.Pointeurs.Count - 1
            ReDim curpointer(0 To nbpoints)
            ReDim PointeursSave(0 To nbpoints)
            For i = 1 To nbpoints
                curpointer(i) = traitement.Pointeurs(i)
                PointeursSave(i) = traitement.Pointeurs(i)
            Next
        End If

        'scale
        Dim xmin As Double = 100000000
        ' Bounding box of the contour nodes, started from ±1e8 sentinels; its larger side sets the
        ' size of the direction arrow.
        Dim ymin As Double = xmin
        Dim xmax As Double = -xmin
        Dim ymax As Double = -ymin
        For i = 1 To chemin_contour.nodes.nbnodes
            If chemin_contour.nodes.x(i) < xmin Then xmin = chemin_contour.nodes.x(i)
            If chemin_contour.nodes.x(i) > xmax Then xmax = chemin_contour.nodes.x(i)
            If chemin_contour.nodes.y(i) < ymin Then ymin = chemin_contour.nodes.y(i)
            If chemin_contour.nodes.y(i) > ymax Then ymax = chemin_contour.nodes.y(i)
        Next
        xscale = xmax - xmin
        yscale = ymax - ymin
        scale = Max(xscale, yscale)
        ' A zero extent occurs when all nodes coincide. The arrow size then falls back to 10, the
        ' selected step returns to the first pointer and globalview is set.
        If scale = 0 Then
            etapechanged = 1
            scale = 10
            globalview = True
        End If

        're-init flèche d'angle
        flechedirection = Nothing

        '..dessiner les pointeurs
        PointsWithTexts.nbpoints = nbpoints
        ' Every per-point array is sized 0 to nbpoints to match the 1-based pointer numbering,
        ' leaving slot 0 at its default.
        ReDim PointsWithTexts.xC(0 To PointsWithTexts.nbpoints)
        ReDim PointsWithTexts.yC(0 To PointsWithTexts.nbpoints)
        ReDim PointsWithTexts.pointdiameter(0 To PointsWithTexts.nbpoints)
        ReDim PointsWithTexts.pointcolor(0 To PointsWithTexts.nbpoints)
        ReDim PointsWithTexts.pointfilled(0 To PointsWithTexts.nbpoints)
        ReDim PointsWithTexts.text(0 To PointsWithTexts.nbpoints)
        ReDim PointsWithTexts.textangle(0 To PointsWithTexts.nbpoints)
        ReDim PointsWithTexts.textcolor(0 To PointsWithTexts.nbpoints)
        ReDim PointsWithTexts.textfont(0 To PointsWithTexts.nbpoints)
        ReDim PointsWithTexts.textframed(0 To PointsWithTexts.nbpoints)
        ReDim PointsWithTexts.framecolor(0 To PointsWithTexts.nbpoints)
        ReDim PointsWithTexts.texthorizalign(0 To PointsWithTexts.nbpoints)
        ReDim PointsWithTexts.textlocdx(0 To PointsWithTexts.nbpoints)
        ReDim PointsWithTexts.textlocdy(0 To PointsWithTexts.nbpoints)
        For i = 1 To PointsWithTexts.nbpoints
            PointsWithTexts.xC(i) = curpointer(i).X
            PointsWithTexts.yC(i) = curpointer(i).Y
            PointsWithTexts.pointdiameter(i) = 3
            PointsWithTexts.pointcolor(i) = Color.Blue
            ' Only the pointer of the step being edited (etapechanged) is filled and gets the red
            ' direction arrow, and its angle in degrees also goes to Draw_Chemin. When no pointer
            ' matches, flechedirection stays Nothing and angle1 stays 0.
            If i = etapechanged Then
                PointsWithTexts.pointfilled(i) = True
                angle1 = curpointer(etapechanged).angle
                'flèche
                flechedirection.cotes = New STR_COTE(1) {}
                flechedirection.cotes(1).cotevalue = ""
                flechedirection.cotes(1).startpoint.X = PointsWithTexts.xC(i)
                flechedirection.cotes(1).startpoint.Y = PointsWithTexts.yC(i)
                ' The arrow length is a tenth of the contour size: with scale 200 and an angle of
                ' 90°, the end point lies 20 units above the pointer (cos 0, sin 1).
                flechedirection.cotes(1).endpoint.X = PointsWithTexts.xC(i) + scale / 10 * Cos(angle1 * PI / 180)
                flechedirection.cotes(1).endpoint.Y = PointsWithTexts.yC(i) + scale / 10 * Sin(angle1 * PI / 180)
                flechedirection.cotes(1).flechecolor = Color.Red
                flechedirection.cotes(1).flecheend = True
                flechedirection.cotes(1).flechecolor = Color.Red
                flechedirection.cotes(1).textfont = New Font("Arial", 8)
                flechedirection.cotes(1).textlocation = 0
                flechedirection.cotes(1).textorientation = 0
                flechedirection.cotes(1).textcolor = Color.Red
                flechedirection.nbcotes = 1
            Else
                PointsWithTexts.pointfilled(i) = False
            End If
            PointsWithTexts.text(i) = i
            PointsWithTexts.textangle(i) = 0
            PointsWithTexts.textcolor(i) = Color.Red
            PointsWithTexts.textfont(i) = New Font("Arial", 8)
            PointsWithTexts.textframed(i) = False
            PointsWithTexts.framecolor(i) = Color.Green
            PointsWithTexts.texthorizalign(i) = HorizontalAlignment.Center
            ' Labels sit up and to the left of the marker: with diameter 3 the offsets are -6 and
            ' -7.8.
            PointsWithTexts.textlocdx(i) = -2 * PointsWithTexts.pointdiameter(i)
            PointsWithTexts.textlocdy(i) = -2.6 * PointsWithTexts.pointdiameter(i)
            ' When a pointer coincides with the previous one, its label moves to the opposite side
            ' (+6, +7.8) so that the two numbers do not overlap.
            If i > 1 Then
                If PointsWithTexts.xC(i) = PointsWithTexts.xC(i - 1) And PointsWithTexts.yC(i) = PointsWithTexts.yC(i - 1) Then
                    PointsWithTexts.textlocdx(i) = 2 * PointsWithTexts.pointdiameter(i)
                    PointsWithTexts.textlocdy(i) = 2.6 * PointsWithTexts.pointdiameter(i)
                End If
            End If
        Next

        '.....Update coordinates location level
        Lbl_Xcurpoint.Text = Format(curpointer(etapechanged).X, "0.000")
        ' etapechanged indexes curpointer here, so it must lie within 0 to nbpoints.
        Lbl_Ycurpoint.Text = Format(curpointer(etapechanged).Y, "0.000")
        Lbl_Alphacurpoint.Text = Format(curpointer(etapechanged).angle, "0.00")


        '.....Dessin du repère
        Dim policerepere1 As Font = New Font("Arial", 8)

        ' Axis frame labelled O, Y and Z at the drawing origin, drawn by Draw_Chemin together with
        ' the contour.
        repereYOZ.angle = 0
        repereYOZ.axelength = 0.07
        repereYOZ.arrowlength = 4
        repereYOZ.font = policerepere1
        repereYOZ.origin.X = 0
        repereYOZ.origin.Y = 0
        repereYOZ.pencolor = Color.BlueViolet
        repereYOZ.penwidth = 1
        repereYOZ.texto = "O"
        repereYOZ.textx = "Y"
        repereYOZ.texty = "Z"

        Draw_Chemin(chemin_contour, angle1)

        '.....Enable options
        Menu_AnnulerModifications.Enabled = True
    End Sub

    '.....fonction utilisée pour déterminer si un chemin donné a été modifié par rapport à un autre 
    Private Function chemUnchanged(ByVal chemin1 As STR_CHEMIN, _
                                    ByVal chemin2 As STR_CHEMIN) As Boolean
        ' Returns True only when both paths agree in section type, discretisation, action count
        ' and each action's code and three parameters, compared from index 1. With zero actions
        ' the loop never runs and the function returns its default False, so an empty path is
        ' always rebuilt.
        Dim inbr As Integer
        If chemin1.sectionmince <> chemin2.sectionmince Then Return False
        If chemin1.discretarc90 <> chemin2.discretarc90 Then Return False
        If chemin1.nbactions <> chemin2.nbactions Then Return False
        For inbr = 1 To chemin1.nbactions
            If chemin1.codeaction(inbr) <> chemin2.codeaction(inbr) Then
                chemUnchanged = False : Exit Function
            End If
            If chemin1.param1(inbr) <> chemin2.param1(inbr) _
            Or chemin1.param2(inbr) <> chemin2.param2(inbr) _
            Or chemin1.param3(inbr) <> chemin2.param3(inbr) Then
                chemUnchanged = False : Exit Function
            End If
            chemUnchanged = True
        Next
    End Function

#End Region

#Region " Gestionnaire d'événements 1 : barre d'outils "
    ''' <summary>
    ''' Forces a final rebuild with checkdata set. The contour is accepted only if processing found
    ''' no invalid action and its signed area is at least 0.001; on success it goes to Frm_Main and
    ''' the grid becomes the undo snapshot.
    ''' </summary>
    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        Dim aire As Double
        Dim msgtext As String
        Dim nomcontour As String

        ' Création finale du chemin et Vérification de sa validité 
        checkdata = True : BuildAndDraw_Chemin() : checkdata = False
        If Not contourvalide Then Exit Sub
        aire = AireChemin(chemin_contour)
        ' AireChemin is signed, so a path that runs the other way round gives a negative area and
        ' is refused here, as is a near-zero one.
        If aire < 0.001 Then
            msgtext = "Contour non valide !" & ControlChars.Lf & ControlChars.Lf
            msgtext = msgtext & "- Vérifier la description du chemin" & ControlChars.Lf
            msgtext = msgtext & "- Vérifier les dimensions" & ControlChars.Lf & ControlChars.Lf
            msgtext = msgtext & "- Vérifier les croisements de chemins" & ControlChars.Lf & ControlChars.Lf
            msgtext = msgtext & "(Aire =" & CStr(aire) & ")"
            MsgBox(msgtext, , APPTITLE)
            chemin_contour.name = ""
            Exit Sub
        End If
        nomcontour = Nothing
        ' The title is "Contour Chemin - " followed by the file name. That prefix is 17 characters
        ' long, so the remainder is the name, or "Non enregistré" for an unsaved path, which is
        ' then named "chemin".
        nomcontour = Me.Text.Substring(17)
        If Not nomcontour.Contains("Non enr") Then chemin_contour.name = nomcontour _
        Else chemin_contour.name = "chemin"
        chemin_contour.unit = "mm"

        '...Transfert des infos vers le formulaire principal
        Frm_Main.contour = chemin_contour
        Frm_Main.Load_SectionContourFromFile(True)
        Sauvegarder_Chemin()
        Me.Hide()
        Frm_Main.Show()
        Frm_Main.Text = APPTITLE & " - " & chemin_contour.name
    End Sub

    ''' <summary>
    ''' Snapshots every grid cell into grid_save(column, row), together with the thin-section state
    ''' and the thickness. Menu_AnnulerModifications_Click restores exactly this state, so the undo
    ''' item is disabled until BuildAndDraw_Chemin re-enables it.
    ''' </summary>
    Public Sub Sauvegarder_Chemin()
        '..stocker les données pour éventuelle recopie ultérieure
        Dim nbrows As Int16 = Grid_ContourChemin.Rows.Count
        Dim nbcol As Int16 = Grid_ContourChemin.Columns.Count
        ReDim grid_save(0 To nbcol - 1, 0 To nbrows - 1)
        Dim irow As Integer, icol As Integer
        For irow = 0 To nbrows - 1
            For icol = 0 To nbcol - 1
                grid_save(icol, irow) = Grid_ContourChemin(icol, irow).Value
            Next
        Next
        sectionmince_save = Grp_SectionMince.Enabled
        epaisseur_save = epaisseurdefaut
        Menu_AnnulerModifications.Enabled = False
    End Sub

    ''' <summary>
    ''' Converts the grid into chemin, where row r becomes action r + 1 and index 0 of each array is
    ''' unused. The action code is read from the last column and the three parameters from columns
    ''' 3, 6 and 9 through PFormat and Val; arc discretisation is fixed at 40.
    ''' </summary>
    Public Sub Stocker_Chemin()
        chemin = Nothing
        Dim inbr As Integer
        Dim nbrows As Int16 = Grid_ContourChemin.Rows.Count
        Dim nbcol As Int16 = Grid_ContourChemin.Columns.Count - 1
        ReDim chemin.codeaction(0 To nbrows)
        ReDim chemin.param1(0 To nbrows)
        ReDim chemin.param2(0 To nbrows)
        ReDim chemin.param3(0 To nbrows)
        chemin.nbactions = nbrows
        chemin.sectionmince = Grp_SectionMince.Enabled
        chemin.discretarc90 = 40
        For inbr = 0 To nbrows - 1
            chemin.codeaction(inbr + 1) = CStr(Grid_ContourChemin(nbcol, inbr).Value)
            Dim C1 As Integer = 1, C2 As Integer = 1, C3 As Integer = 1
            chemin.param1(inbr + 1) = Val(PFormat(Grid_ContourChemin(3, inbr).Value)) * C1
            chemin.param2(inbr + 1) = Val(PFormat(Grid_ContourChemin(6, inbr).Value)) * C1
            chemin.param3(inbr + 1) = Val(PFormat(Grid_ContourChemin(9, inbr).Value)) * C1
        Next
    End Sub

    ''' <summary>
    ''' Computes the signed area enclosed by the contour as the line integral of y dz, with y and z
    ''' taken from the node x and y coordinates. Each straight segment is integrated by two-point
    ''' Gauss quadrature on linear shape functions, which is exact here and reduces to (yj + yk)(zk
    ''' - zj) / 2.
    ''' </summary>
    Public Function AireChemin(ByRef contour As STR_CONTOUR) As Double
        '.....fonction de calcul de l'aire du chemin tracé permettant d'en vérifier la fermeture
        Dim aireChem As Double, aire_triandro As Double, dzdxi As Double
        Dim integrale_j As Double, integrale_k As Double
        Dim xgauss1 As Double, xgauss2 As Double
        Dim n1_g1 As Double, n1_g2 As Double, n2_g1 As Double, n2_g2 As Double
        Dim nbsegments As Int16 = contour.segments.nbsegments
        Dim isegment As Integer
        Dim yj As Double, yk As Double, zj As Double, zk As Double
        Dim f_j As Double, f_k As Double

        '..Abscisses de Gauss (2 points) et fonctions de forme
        xgauss1 = -0.57735027
        xgauss2 = 0.57735027
        n1_g1 = (1 - xgauss1) / 2
        n2_g1 = (1 + xgauss1) / 2
        n1_g2 = (1 - xgauss2) / 2
        n2_g2 = (1 + xgauss2) / 2
        ' xj and xk are the derivatives of the shape functions, so dzdxi = (zk - zj) / 2, the
        ' Jacobian of the segment.
        Dim xj As Double = -1 / 2
        Dim xk As Double = 1 / 2
        Dim wgauss1 As Double = 1
        Dim wgauss2 As Double = 1

        'integration
        aireChem = 0
        ' Example: for a unit square (0,0), (1,0), (1,1), (0,1) run counterclockwise, only the
        ' side at x = 1 contributes, giving 1 × 1 = 1; the same square run clockwise gives -1.
        For isegment = 1 To nbsegments
            yj = contour.nodes.x(contour.segments.startnode(isegment))
            zj = contour.nodes.y(contour.segments.startnode(isegment))
            yk = contour.nodes.x(contour.segments.endnode(isegment))
            zk = contour.nodes.y(contour.segments.endnode(isegment))
            f_j = n1_g1 * yj + n2_g1 * yk
            f_k = n1_g2 * yj + n2_g2 * yk
            dzdxi = xj * zj + xk * zk
            integrale_j = f_j * dzdxi
            integrale_k = f_k * dzdxi
            aire_triandro = integrale_j * wgauss1 + integrale_k * wgauss2
            aireChem = aireChem + aire_triandro
        Next
        AireChemin = aireChem
    End Function

    ''' <summary>
    ''' Writes the path as a text file with one value per line: thin-section flag, unit "mm",
    ''' thickness text, row count, column count, then every cell row by row. Menu_Ouvrir_Click reads
    ''' the same layout.
    ''' </summary>
    Private Sub Menu_Enregistrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Enregistrer.Click
        Dim idchemin As Integer, chemfilepath As String
        Dim nbrows As Int16, nbcol As Int16
        Dim irow As Integer, icol As Integer

        '. Titre formulaire
        With Dialog_SaveFile
            .Filter = "Fichiers chemin (*.chem)|*.chem"
            .FileName = FileBaseNameShort(_contourchemfilename)
            .CheckFileExists = False
            .ValidateNames = True
            ' Dialogs start in Dossiers.data until a file has been saved or opened, and after that
            ' in that file's folder.
            If _contourchemfilename = "" Then .InitialDirectory = Dossiers.data _
            Else .InitialDirectory = FilePath(_contourchemfilename)
        End With
        If Dialog_SaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            If Dialog_SaveFile.FileName = "" Then Exit Sub
            ' The last five characters, the ".chem" extension, are dropped, so "profil.chem" keeps
            ' "profil"; the extension is added back below.
            _contourchemfilename = Mid(Dialog_SaveFile.FileName, 1, Len(Dialog_SaveFile.FileName) - 5)

            '...Define section data extension
            idchemin = FreeFile()
            chemfilepath = _contourchemfilename & ".chem"

            FileOpen(idchemin, chemfilepath, OpenMode.Output)
            nbrows = Grid_ContourChemin.Rows.Count
            nbcol = Grid_ContourChemin.Columns.Count

            '. Ecriture des données section profilé mince
            PrintLine(idchemin, Grp_SectionMince.Enabled)
            PrintLine(idchemin, "mm")
            PrintLine(idchemin, Txt_Epaisseur.Text)
            PrintLine(idchemin, CStr(nbrows))
            PrintLine(idchemin, CStr(nbcol))

            '. Ecriture des données grid chemin
            For irow = 0 To nbrows - 1
                For icol = 0 To nbcol - 1
                    PrintLine(idchemin, PFormat(Grid_ContourChemin(icol, irow).Value))
                Next
            Next
            FileClose(idchemin)
            ' The written state becomes the undo point, and the title takes the file name, which
            ' Btn_OK later uses as the contour name.
            Sauvegarder_Chemin()
            Me.Text = "Contour Chemin - " & FileBaseNameShort(_contourchemfilename)
        End If
    End Sub

    ''' <summary>
    ''' Reads the whole file into cellules first, so a file that is short, malformed or has a
    ''' different column count leaves the grid untouched; the Finally block closes the file on every
    ''' path.
    ''' </summary>
    Private Sub Menu_Ouvrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Ouvrir.Click
        Dim idchemin As Integer, chemfilepath As String
        Dim nbrows As Int16, nbcol As Int16
        Dim irow As Integer, icol As Integer
        Dim sectionmince As Boolean, epaisseur As String
        Dim cellules(,) As String

        With Dialog_OpenFile
            .Filter = "Fichiers chemin (*.chem)|*.chem"
            .FileName = ""
            If _contourchemfilename = "" Then .InitialDirectory = Dossiers.data _
            Else .InitialDirectory = FilePath(_contourchemfilename)
        End With
        If Dialog_OpenFile.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        If Dialog_OpenFile.FileName = "" Then Exit Sub
        chemfilepath = Dialog_OpenFile.FileName

        '. Lecture complète du fichier (format de Menu_Enregistrer_Click) avant de toucher au grid
        idchemin = FreeFile()
        Try
            FileOpen(idchemin, chemfilepath, OpenMode.Input)
            sectionmince = CBool(LineInput(idchemin))
            ' Skips the unit line.
            LineInput(idchemin)
            epaisseur = LineInput(idchemin)
            nbrows = CShort(LineInput(idchemin))
            nbcol = CShort(LineInput(idchemin))
            ' The column count must equal the grid's, otherwise the cells could not be placed; the
            ' throw leads to the read-error message.
            If nbcol <> Grid_ContourChemin.Columns.Count Then Throw New Exception()
            ReDim cellules(0 To nbcol - 1, 0 To nbrows - 1)
            For irow = 0 To nbrows - 1
                For icol = 0 To nbcol - 1
                    cellules(icol, irow) = LineInput(idchemin)
                Next
            Next
        Catch ex As Exception
            MsgBox("Problème de lecture du contour chemin " & chemfilepath, MsgBoxStyle.OkOnly, APPTITLE)
            Exit Sub
        Finally
            FileClose(idchemin)
        End Try

        '. Remplissage du grid comme Menu_AnnulerModifications_Click
        CellEndEdit = True
        Grid_ContourChemin.Rows.Clear()
        jumpchange = True
        Grp_SectionMince.Enabled = sectionmince
        Lbl_SectionMince.Visible = sectionmince
        Txt_Epaisseur.Text = epaisseur
        epaisseurdefaut = Val(PFormat(Txt_Epaisseur.Text))
        jumpchange = False
        ' Only nbrows - 1 rows are added: the cells are written to rows 0 to nbrows - 1, the first
        ' of which is expected to remain after Rows.Clear.
        For irow = 1 To nbrows - 1
            Grid_ContourChemin.Rows.Add()
        Next
        For irow = 0 To nbrows - 1
            For icol = 0 To nbcol - 1
                Grid_ContourChemin(icol, irow).Value = cellules(icol, irow)
            Next
        Next
        Grid_ContourChemin.CurrentCell = Grid_ContourChemin(1, 0)
        Lst_Actions.Visible = False
        ' Resets the selected step to the first pointer before the rebuild, which uses
        ' etapechanged as an index.
        etapechanged = 1

        BuildAndDraw_Chemin()
        CellEndEdit = False

        '. Nom et titre comme à l'enregistrement ; le fichier ouvert devient le point de retour de l'annulation
        _contourchemfilename = Mid(chemfilepath, 1, Len(chemfilepath) - 5)
        Sauvegarder_Chemin()
        Me.Text = "Contour Chemin - " & FileBaseNameShort(_contourchemfilename)
    End Sub

    ''' <summary>
    ''' MsgBox returns 6 for Yes and 7 for No. Yes clears the contour name, refreshes the snapshot
    ''' and returns to Frm_Main with its first section cell selected; the form is hidden, not
    ''' closed.
    ''' </summary>
    Private Sub Btn_Quitter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Quitter.Click
        Dim rep As Int16, msgtext As String
        msgtext = "Quitter sans transférer ?" & ControlChars.Lf & ControlChars.Lf
        msgtext = msgtext & "(l'actuel coutour chemin sera conservé)"
        rep = MsgBox(msgtext, MsgBoxStyle.YesNo, APPTITLE & " - Contour Chemin")
        Select Case rep
            Case 6
                chemin_contour.name = ""
                Sauvegarder_Chemin()
                Frm_Main.Grid_Sections.CurrentCell = Frm_Main.Grid_Sections.Rows(0).Cells(STARTINDEXSECTION)
                Me.Hide()
                Frm_Main.Show()
            Case 7
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Frm_Main is shown whatever the answer; Cancel sets e.Cancel and keeps this form open.
    ''' </summary>
    Private Sub Frm_ContourChemin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim msgtext As String
        Dim rep As Object
        msgtext = "Etes-vous sûr de vouloir quitter ?"
        msgtext = msgtext & ControlChars.Lf & ControlChars.Lf
        msgtext = msgtext & "Attention : l'actuel contour chemin sera perdu"
        rep = MsgBox(msgtext, MsgBoxStyle.OkCancel, APPTITLE & " - Contour Chemin")
        Frm_Main.Show()
        Select Case rep
            Case MsgBoxResult.Ok
                Frm_Main.Grid_Sections.CurrentCell = Frm_Main.Grid_Sections.Rows(0).Cells(STARTINDEXSECTION)
            Case Else
                e.Cancel = True
        End Select
    End Sub

    ''' <summary>
    ''' jumpdraw is True only while Escape is held down.
    ''' </summary>
    Private Sub Frm_ContourChemin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then jumpdraw = True
    End Sub

    Private Sub Frm_ContourChemin_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then jumpdraw = False
    End Sub

    ''' <summary>
    ''' The form stays hidden during setup, so the checkbox handlers, which rebuild only when the
    ''' form is visible, do not build while the grid is initialised; a single explicit build
    ''' follows.
    ''' </summary>
    Private Sub Frm_ContourChemin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Visible = False
        Initialize_Textes_CheminActions()
        Initialiser_GridContourChemin()
        Me.Text = "Contour Chemin - Non enregistré"
        BuildAndDraw_Chemin()
        Grid_ContourChemin.CurrentCell = Grid_ContourChemin(1, 0)
        Lst_Actions.Visible = True
        ' Lets pending messages run and then pauses half a second.
        Application.DoEvents() : System.Threading.Thread.Sleep(500)
    End Sub

    Private Sub Chk_DisplayPointers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_DisplayPointers.CheckedChanged
        If Me.Visible Then BuildAndDraw_Chemin()
    End Sub

    ''' <summary>
    ''' Empties the grid to a single Segment_droit row and resets grid_save to one row of 8 columns
    ''' holding that action name. The undo item is disabled because the snapshot now matches the
    ''' grid.
    ''' </summary>
    Public Sub Initialiser_GridContourChemin()
        draw_ImgChemin = False : Img_Chemin.Invalidate()
        Grid_ContourChemin.EndEdit()
        Grid_ContourChemin.Rows.Clear()
        ' Sous Mono, une valeur écrite dans la ligne d'ajout est perdue (la 1ère ligne y est une ligne ordinaire)
        ' et une cellule n'est modifiable que si sa colonne l'est (Windows rend la colonne modifiable pour elle)
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            Col_Valeur1.ReadOnly = False : Col_Valeur2.ReadOnly = False : Col_Valeur3.ReadOnly = False
            Grid_ContourChemin.Rows.Add()
        End If
        Grid_ContourChemin(1, 0).Value = CheminAction.Item(Enu_CheminAction.Segment_droit)
        ReDim grid_save(0 To 7, 0 To 0)
        grid_save(1, 0) = Grid_ContourChemin(1, 0).Value
        Place_LstActions(0, 0)
        Grid_ContourChemin(3, 0).Selected = True
        Menu_AnnulerModifications.Enabled = False
        Chk_DisplayPointers.Checked = True
        Lbl_Xcurpoint.Text = "0" : Lbl_Ycurpoint.Text = "0"
        epaisseurdefaut = CStr(Val(Txt_Epaisseur.Text))
        ' epaisseurdefaut holds the text of the numeric value, so an empty or non-numeric
        ' thickness compares equal to 0 and the text and default are reset to 5.
        If epaisseurdefaut = 0 Then Txt_Epaisseur.Text = "5" : epaisseurdefaut = 5
    End Sub

#End Region

#Region " Gestionnaire d'événements 2 : Options "


    ''' <summary>
    ''' Accepts thicknesses from 0.01 to 100 inclusive; anything else, including empty text read as
    ''' 0, resets the box and epaisseurdefaut to 5.
    ''' </summary>
    Private Sub Txt_Epaisseur_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt_Epaisseur.Validated
        Dim epaiss As Single
        epaiss = Val(PFormat(Txt_Epaisseur.Text))
        If epaiss < 0.01 Or epaiss > 100 Then
            MsgBox("Epaisseur non valide (0.1mm < t < 1000mm)!" & ControlChars.Cr & _
                   "--> valeur remise à 5mm par défaut", , APPTITLE)
            Txt_Epaisseur.Text = 5
            epaisseurdefaut = 5
        Else
            epaisseurdefaut = Val(PFormat(Txt_Epaisseur.Text))
        End If
    End Sub

    ''' <summary>
    ''' MsgBox returns 6 for Yes. The grid is rebuilt from grid_save, using its bounds for rows and
    ''' columns, with the same one-row-kept refill as Menu_Ouvrir_Click; CellEndEdit is cleared
    ''' whether or not the user confirmed.
    ''' </summary>
    Private Sub Menu_AnnulerModifications_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_AnnulerModifications.Click
        Dim rep As Int16, irow As Integer, nbrows As Int16
        Dim icol As Integer, nbcol As Int16

        rep = MsgBox("Annuler les modifications depuis le chargement ou le dernier enregistrement?", _
                     MsgBoxStyle.YesNo, APPTITLE & " - Contour Chemin")

        '..remettre les valeurs de grid_save dans Grid_ContourChemin
        If rep = 6 Then
            CellEndEdit = True
            Grid_ContourChemin.Rows.Clear()
            nbrows = UBound(grid_save, 2) + 1
            nbcol = UBound(grid_save, 1) + 1
            jumpchange = True
            Grp_SectionMince.Enabled = sectionmince_save
            Txt_Epaisseur.Text = epaisseur_save
            epaisseurdefaut = epaisseur_save
            jumpchange = False
            For irow = 1 To nbrows - 1
                Grid_ContourChemin.Rows.Add()
            Next
            For irow = 0 To nbrows - 1
                For icol = 0 To nbcol - 1
                    Grid_ContourChemin(icol, irow).Value = grid_save(icol, irow)
                Next
            Next
            Grid_ContourChemin.CurrentCell = Grid_ContourChemin(1, 0)
            Lst_Actions.Visible = False
            etapechanged = 1
            BuildAndDraw_Chemin()
        End If
        CellEndEdit = False
    End Sub

    ''' <summary>
    ''' 2 is the Cancel result. OK resets the grid to the single default row and rebuilds from the
    ''' first step.
    ''' </summary>
    Private Sub Menu_EffacerLeChemin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_EffacerLeChemin.Click
        Dim rep As Int16, msgtext As String
        msgtext = "Effacer le chemin ?"
        rep = MsgBox(msgtext, MsgBoxStyle.OkCancel, APPTITLE & " - Contour Chemin")
        If rep = 2 Then Exit Sub
        CellEndEdit = True
        Initialiser_GridContourChemin()
        Lst_Actions.Visible = False
        CellEndEdit = False
        etapechanged = 1
        BuildAndDraw_Chemin()
    End Sub

    Private Sub Chk_DisplayRepere_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_DisplayRepere.CheckedChanged
        If Me.Visible Then BuildAndDraw_Chemin()
    End Sub

    ''' <summary>
    ''' Zoom changes only when the pointer is over Img_Chemin: a wheel notch of 120 adds or removes
    ''' 0.12, clamped to ZOOMWHEELMIN and ZOOMWHEELMAX. Only a repaint is requested; the path is not
    ''' rebuilt.
    ''' </summary>
    Private Sub Frm_ContourChemin_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Dim boxWithinX As Boolean = e.X > Img_Chemin.Left And e.X < Img_Chemin.Left + Img_Chemin.Width
        Dim boxWithinY As Boolean = e.Y > Img_Chemin.Top And e.Y < Img_Chemin.Top + Img_Chemin.Height
        If boxWithinX And boxWithinY Then
            Zoom = Zoom + e.Delta / 1000
            If Zoom < ZOOMWHEELMIN Then Zoom = ZOOMWHEELMIN
            If Zoom > ZOOMWHEELMAX Then Zoom = ZOOMWHEELMAX
            Img_Chemin.Invalidate()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Frm_Help_SectionMince.Show()
    End Sub

    Private Sub Btn_Help_Section_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Help_Section.Click
        Frm_Help_DecriptionChemin.Show()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Frm_Help_DessinChemin.Show()
    End Sub

    Private Sub AProposDeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AProposDeToolStripMenuItem.Click
        Frm_About.Show()
    End Sub

    ''' <summary>
    ''' The manual is opened by a relative file name with its associated program; any failure is
    ''' shown together with the file name instead of propagating.
    ''' </summary>
    Private Sub AideToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AideToolStripMenuItem1.Click
        Try
            System.Diagnostics.Process.Start("Manuel d'utilisation Contour Chemin.pdf")
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & "Manuel d'utilisation Contour Chemin.pdf", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

End Class
