' Builds, loads, saves and exports the cross-section contours that the form draws and analyses. A
' click on a shape column of Grid_Sections goes through Treat_GridSectionsClick. It maps the
' column to a shape, then either opens a contour file or builds a parametric contour with default
' dimensions through Build_SectionContourAvecCotation and its per-shape builders. Every contour
' that is loaded or built is also written to a temporary .cont file by Save_Contour before it is
' drawn. The routines share form-level state: contour, cotation, index_section, sectionfilename,
' the working-directory strings and the draw flags that the paint handlers of Img_Plot and
' Img_ParamSection consult.
Imports SectionProperties
Imports System.Math

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

#Region "Subs propres aux contours / sections"

    Private Sub Save_Contour(ByRef contour As STR_CONTOUR, ByRef cotation As STR_COTATION, ByRef filenam As String)
        '
        ' Enregistre le contour dans un fichier
        '
        If contour.nodes.nbnodes = 0 Then
            MsgBox("Contour non défini", MsgBoxStyle.OkOnly, APPTITLE) : Exit Sub
        End If
        Dim n, i, j, numfil As Integer
        '
        n = contour.nodes.nbnodes
        Dim ns As Integer = contour.segments.nbsegments
        '
        If Not filenam.Contains(WORKCONTOURNAME) Then contour.name = filenam
        numfil = FreeFile()
        ' The extension is appended here, so callers must pass the path without ".cont".
        FileOpen(numfil, filenam & ".cont", OpenMode.Output)
        PrintLine(numfil, contour.unit)
        PrintLine(numfil, n & " " & "0")
        For i = 1 To n
            PrintLine(numfil, i & " " & PFormat(contour.nodes.x(i)) & " " & PFormat(contour.nodes.y(i)))
        Next i
        PrintLine(numfil, ns & " " & "0")
        For j = 1 To ns
            ' Node numbers go through PFormat, the same formatting as the coordinates above.
            PrintLine(numfil, j & " " & PFormat(contour.segments.startnode(j)) & " " & PFormat(contour.segments.endnode(j)))
        Next j
        FileClose(numfil)
    End Sub

    ''' <summary>
    ''' Asks for a target file and saves the contour there. The dialog starts in the data folder
    ''' until a section file has been chosen, then in that file's folder.
    ''' </summary>
    Private Sub Export_ContourToFile(ByRef contour As STR_CONTOUR, ByRef cotation As STR_COTATION)
        '
        ' Enregistre le contour dans un fichier .cont
        '
        With Dialog_SaveFile
            .Filter = "Fichiers contour (*.cont)|*.cont"
            .FileName = FileBaseNameShort(sectionfilename)
            .CheckFileExists = False
            .ValidateNames = True
            If sectionfilename = "" Then
                .InitialDirectory = Dossiers.data
            Else
                .InitialDirectory = FilePath(sectionfilename)
            End If
        End With
        If Dialog_SaveFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Not Dialog_SaveFile.FileName = "" Then
                ' Drops the last five characters, the ".cont" extension, so "beam.cont" becomes
                ' "beam". The stripped path is kept in sectionfilename and reused as the dialog's
                ' default name and folder next time.
                sectionfilename = Mid(Dialog_SaveFile.FileName, 1, Len(Dialog_SaveFile.FileName) - 5)
                Save_Contour(contour, cotation, sectionfilename)
                ' The title uses contour.name, which Save_Contour has just set to the chosen path.
                Me.Text = APPTITLE & " - " & FileBaseNameShort(contour.name)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Translates a Grid_Sections column index into a shape value stored as a string. The order of
    ''' the cases must match the order of the grid columns.
    ''' </summary>
    Private Sub Attribuer_SectionShape(ByRef columnindex As Int16, ByRef sectionshape As String)
        ' Cleared first so that any index outside 0 to 20 returns an empty string, which
        ' Treat_GridSectionsClick reports as an unavailable section type.
        sectionshape = ""
        Select Case columnindex
            Case 0
                sectionshape = Enu_SectionShape.Chemin
            Case 1
                sectionshape = Enu_SectionShape.Rectangle_full
            Case 2
                sectionshape = Enu_SectionShape.Circle_full
            Case 3
                sectionshape = Enu_SectionShape.Rectangle_cornerRounded
            Case 4
                sectionshape = Enu_SectionShape.Circle_hole
            Case 5
                sectionshape = Enu_SectionShape.I_Bisymmetric
            Case 6
                sectionshape = Enu_SectionShape.I_Monosymmetric
            Case 7
                sectionshape = Enu_SectionShape.I_BisymmetricReinforce
            Case 8
                sectionshape = Enu_SectionShape.Equal_angle
            Case 9
                sectionshape = Enu_SectionShape.Unequal_angle
            Case 10
                sectionshape = Enu_SectionShape.T_Symmetric
            Case 11
                sectionshape = Enu_SectionShape.C_Symmetric
            Case 12
                sectionshape = Enu_SectionShape.Z
            Case 13
                sectionshape = Enu_SectionShape.I_BisymmetricWithAdditionalFlange
            Case 14
                sectionshape = Enu_SectionShape.II_Bisymmetric
            Case 15
                sectionshape = Enu_SectionShape.U_Monosymmetric
            Case 16
                ' Polygone pleins composés de lignes droites ou non: profils en doigt de gant,...'
                sectionshape = Enu_SectionShape.PolygonePlein
            Case 17
                ' Polygone creux composés de lignes droites ou non: profils en doigt de gant,...'
                sectionshape = Enu_SectionShape.PolygoneCreux
            Case 18
                sectionshape = Enu_SectionShape.Sigma
            Case 19
                sectionshape = Enu_SectionShape.ZH
            Case 20
                sectionshape = Enu_SectionShape.II_BisymmetricWithAdditionalFlange
        End Select

    End Sub
    ''' <summary>
    ''' Reacts to the choice of a section type. Column 0 opens a contour file, and the
    ''' II_BisymmetricWithAdditionalFlange column opens a separate form. Every other known shape is
    ''' built with default dimensions, saved to the temporary file, framed for the parameter view
    ''' and confirmed as if the dimensions button had been pressed.
    ''' </summary>
    Private Sub Treat_GridSectionsClick(ByRef index As Int16)
        '
        ' Construit la section et ses caractéristiques à partir du contour du solide
        ' et de ses propriétés
        '
        previousindex = index
' Target of the jump taken when a file load was cancelled and index_section was reset to
' STARTINDEXSECTION; the routine then runs again with that start shape.
Retry:
        '
        Dim sectionshape As String = ""
        '
        ' on chasse les points de dessin '
        axesandpoints.drawPointsExtremes = False
        '
        Attribuer_SectionShape(index, sectionshape)
        ' Unknown shape: contours, drawings, dimension grid and properties are cleared and the
        ' routine exits without updating MySectionShape.
        If sectionshape = "" Then
            '
            ' initialisation
            '
            cotation = Nothing
            contour = Nothing
            draw_ImgPlot = False
            draw_ImgParamSection = False
            '
            Img_Plot.Invalidate()
            Img_ParamSection.Invalidate()
            Grid_Dimensions.Rows.Clear()
            ' Event handlers are called directly as plain methods throughout, with Nothing for
            ' sender and arguments.
            Call Btn_InitProperties_Click(Nothing, Nothing)
            '
            MsgBox("Type de Section non disponible", MsgBoxStyle.OkOnly, APPTITLE)
            Exit Sub
        End If
        '
        MySectionShape = sectionshape
        '
        If sectionshape = Enu_SectionShape.Chemin Then
            '
            Call Load_SectionContourFromFile()
            '
            If index_section = STARTINDEXSECTION Then index = STARTINDEXSECTION : GoTo Retry
            '
        ElseIf sectionshape = Enu_SectionShape.II_BisymmetricWithAdditionalFlange Then
            '
            ' polygone plein quelconque par chemin
            If Frm_ContourChemin.Created Then
                ' Reuses the path form if it already exists; otherwise it shows Frm_TypeSection.
                ' DoEvents lets pending window messages run so the form appears before this
                ' routine continues.
                Frm_ContourChemin.Show()
            Else
                Call Frm_TypeSection.Show()
                Windows.Forms.Application.DoEvents()
            End If
        Else
            '
            contour = Nothing
            Btn_OKDimensions.Enabled = True
            Lst_DataUnits.Enabled = True
            Chk_DessinAvecCotation.Enabled = True
            Menu_DiscrétisationDesArcs.Enabled = True
            contour_param = Nothing
            cotation_param = Nothing
            '
            ' construction du contour de la section '
            Call Build_SectionContourAvecCotation(sectionshape, True, 1, contour_param, cotation_param)
            '
            ' construction des dimensions '
            Build_GridDimensions(cotation_param)
            '
            draw_ImgPlot = False
            Img_Plot.Invalidate()
            '
            contour_param.name = WORKCONTOURNAME
            ' Saved under the working name so the title logic at the end does not show it as a
            ' user file.
            Call Save_Contour(contour_param, cotation_param, Dossiers.temp & "\" & "temp")
            '
            'trace de la section
            mesh_param = Nothing
            ' The parameter mesh only shares the contour's nodes and segments; it is used to frame
            ' and draw the preview at zoom 1 with no shift.
            mesh_param.nodes.nbnodes = contour_param.nodes.nbnodes
            mesh_param.nodes = contour_param.nodes
            mesh_param.segments = contour_param.segments
            '
            Call RectangleExinscritL(mesh_param, selection)
            Zoom = 1
            ShiftX = 0
            ShiftY = 0
            draw_ImgParamSection = True
            Img_ParamSection.Invalidate()
            '
            index_section = index
            Btn_OKDimensions_Click(Nothing, Nothing)
        End If
        '
        Btn_InitProperties_Click(Nothing, Nothing)
        '
        Txt_yU.Text = 0
        Txt_zU.Text = 0
        Txt_AlphaU.Text = 0
        alphaU = 0.0
        zU = 0.0
        yU = 0.0
        '
        If Not contour.name = "" And Not FileBaseNameShort(contour.name) = WORKCONTOURNAME Then
            Me.Text = APPTITLE & " - " & FileBaseNameShort(contour.name)
        Else
            Me.Text = APPTITLE
        End If
    End Sub


    ''' <summary>
    ''' Loads a .cont contour and redraws it. With contourChem True, no dialog opens and the contour
    ''' already in memory is redrawn under its own name. Otherwise, a cancelled or unreadable file
    ''' leaves filename empty and selects the previous column again.
    ''' </summary>
    Public Sub Load_SectionContourFromFile(Optional ByVal contourChem As Boolean = False)
        '
        ' charge les données géométriques du contour à partir de fichier .cont
        '

        Dim filename As String = ""
        If contourChem = True Then
            filename = contour.name
        Else
            contour = Nothing
            Call Import_ContourFromFile(filename, contour)
        End If
        '
        If filename = "" Then
            ' A file-loaded contour sets index_section to 0, so on cancel the selection falls back
            ' to the start column.
            If index_section = 0 Then index_section = STARTINDEXSECTION
            Grid_Sections.CurrentCell = Grid_Sections.Rows(0).Cells(index_section)
            Exit Sub
        End If
        '
        jumpout = True
        '
        draw_ImgParamSection = False
        Img_ParamSection.Invalidate()
        draw_ImgPlot = False
        Img_Plot.Invalidate()
        '
        ' on appelle
        ' 1) Build_gridProperties, car lors de l'initialisation de la grille par cette 
        ' procédure (dans form activated), le setting.xml a été chargé
        ' 2) Initialize_LabelsAndTexts : on est en interne, pas de dialogue avec 
        Call Build_GridProperties()
        Call Initialize_LabelsAndTexts()
        Grid_Dimensions.Rows.Clear()
        ' A file contour has no parametric dimensions, so the OK button and arc discretisation
        ' menu are disabled while the dimension drawing option stays enabled and checked.
        Btn_OKDimensions.Enabled = False
        Chk_DessinAvecCotation.Enabled = True
        Chk_DessinAvecCotation.Checked = True
        Menu_DiscrétisationDesArcs.Enabled = False

        ' si on chemine dans le répertoire, par accrément, le fichier n'est plus dessinable 
        ' (cf Draw contour, car coordonnéess du contour en dur dans Draw Contour pour stretch)
        '
        mesh = Nothing
        cotation = Nothing
        section = Nothing
        Call Save_Contour(contour, cotation, Dossiers.temp & "\" & "temp")
        '
        draw_axesandpoints = False
        Call Draw_Contour(contour)
        ' The double-click handler is invoked directly, with no mouse arguments, right after the
        ' contour is drawn.
        Call Img_Plot_MouseDoubleClick(Nothing, Nothing)
        '
        index_section = 0
        jumpout = False
        '
    End Sub
    ''' <summary>
    ''' Same flow as the .cont loader for .geo files. This one also disables the unit list, does not
    ''' use jumpout and does not trigger the plot double-click.
    ''' </summary>
    Private Sub Load_SectionContourFromFileGEO()
        '
        ' charge les données géométriques du contour à partir de fichier .geo
        '
        Dim filename As String = ""
        contour = Nothing
        Call Import_ContourFromFileGEO(filename, contour)
        If filename = "" Then
            If index_section = 0 Then index_section = STARTINDEXSECTION
            Grid_Sections.CurrentCell = Grid_Sections.Rows(0).Cells(index_section)
            Exit Sub
        End If
        '
        Btn_OKDimensions.Enabled = False
        Lst_DataUnits.Enabled = False
        Chk_DessinAvecCotation.Enabled = True
        Chk_DessinAvecCotation.Checked = True
        Menu_DiscrétisationDesArcs.Enabled = False
        draw_ImgParamSection = False
        Img_ParamSection.Invalidate()
        draw_ImgPlot = False
        Img_Plot.Invalidate()

        Grid_Dimensions.Rows.Clear()
        Call Build_GridProperties()
        Call Initialize_LabelsAndTexts()
        mesh = Nothing
        cotation = Nothing
        section = Nothing
        Call Save_Contour(contour, cotation, Dossiers.temp & "\" & "temp")
        draw_axesandpoints = False
        Call Draw_Contour(contour)
        index_section = 0
    End Sub


    ''' <summary>
    ''' Opens a .cont file chosen by the user. On return, contourname is the path without extension,
    ''' or empty on cancel or read failure, and callers test that.
    ''' </summary>
    Private Sub Import_ContourFromFile(ByRef contourname As String, ByRef contour As STR_CONTOUR)
        '
        ' Chargement des données géométriques de la section
        '
        With Dialog_OpenFile
            .Filter = "Fichiers contour (*.cont)|*.cont"
            .FileName = ""
            ' Initial folder priority: the remembered workdirectory, then the folder of the name
            ' passed in, then the data folder.
            If workdirectory = "" Then
                If FilePath(contourname) = "" Then
                    .InitialDirectory = Dossiers.data
                Else
                    .InitialDirectory = FilePath(contourname)
                End If
            Else
                .InitialDirectory = workdirectory
            End If
        End With
        ' Cleared before the dialog so that cancelling returns an empty name.
        contourname = ""
        If Dialog_OpenFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Not Dialog_OpenFile.FileName = "" Then
                ' Removes the five-character ".cont" extension; for example "shape.cont" becomes
                ' "shape".
                contourname = Mid(Dialog_OpenFile.FileName, 1, Len(Dialog_OpenFile.FileName) - 5)
                ' The folder is remembered before reading, so it is kept even if the file then
                ' fails to load.
                workdirectory = FilePath(contourname)
                contour = Get_ContourFromFile(contourname)
                ' A contour without a name is treated as a failed read: the message is shown and
                ' the empty name tells the caller to stop.
                If contour.name = Nothing Then
                    MsgBox("Problème de lecture du contour " & contourname, MsgBoxStyle.OkOnly, Nothing)
                    contourname = ""
                    Exit Sub
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' .geo counterpart of the .cont import, with its own remembered folder workdirectoryGEO.
    ''' </summary>
    Private Sub Import_ContourFromFileGEO(ByRef contourname As String, ByRef contour As STR_CONTOUR)
        '
        ' Chargement des données géométriques de la section
        '
        With Dialog_OpenFile
            .Filter = "Fichiers contour (*.geo)|*.geo"
            .FileName = ""
            If workdirectoryGEO = "" Then
                If FilePath(contourname) = "" Then
                    .InitialDirectory = Dossiers.data
                Else
                    .InitialDirectory = FilePath(contourname)
                End If
            Else
                .InitialDirectory = workdirectoryGEO
            End If
        End With
        contourname = ""
        If Dialog_OpenFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Not Dialog_OpenFile.FileName = "" Then
                ' Four characters are removed here because ".geo" is one letter shorter than
                ' ".cont".
                contourname = Mid(Dialog_OpenFile.FileName, 1, Len(Dialog_OpenFile.FileName) - 4)
                contour = Get_ContourFromFileGEO(contourname)
                If contour.name = Nothing Then
                    MsgBox("Problème de lecture du contour " & contourname, MsgBoxStyle.OkOnly, Nothing)
                    contourname = ""
                    Exit Sub
                End If
            End If
        End If
    End Sub


#End Region

#Region "Subs dessin section"

    ' construction du contour la section à partir de sa forme sectionshape et sa formule '
    Public Sub Build_SectionContourAvecCotation(ByRef sectionshape As String, ByRef defaultvalues As Boolean, ByRef CotationType As Int16,
                                               ByRef contour As STR_CONTOUR, ByRef cotation As STR_COTATION)
        ' Dispatches to the builder for the shape and tags the result as centimetres. Grid values
        ' are scaled to cm by coefdim, and dimensions are turned back into display units by
        ' dividing by valuecoefdim.
        If sectionshape = "" And CotationType = 0 Then Exit Sub
        '
        Dim current_units As String = Lst_DataUnits.Text
        Dim units As String = DEFAULTDATAUNIT
        ' The grid may be empty or have fewer rows; errors are ignored so units keeps
        ' DEFAULTDATAUNIT in that case.
        On Error Resume Next
        units = Grid_Dimensions.Item(2, 0).Value
        ' If row 0's unit column is neither of the first two list entries, the unit is taken from
        ' row 1 instead.
        If units <> Lst_DataUnits.Items(0) And units <> Lst_DataUnits.Items(1) Then units = Grid_Dimensions.Item(2, 1).Value
        On Error GoTo 0
        '
        Dim coefdim As Double = 1.0
        Dim valuecoefdim As Double = 1.0 ' si choix cotation cm, en fait c'est 0.1
        ' on met tout en cm 
        Select Case units
            Case "mm"
                coefdim = 0.1
                Select Case current_units
                    Case "mm"
                        valuecoefdim = 0.1
                    Case "cm"
                        valuecoefdim = 1.0
                End Select
            Case "cm"
                coefdim = 1.0
                Select Case current_units
                    Case "mm"
                        valuecoefdim = 0.1
                    Case "cm"
                        valuecoefdim = 1.0
                End Select
        End Select
        ' on travaille en cm '
        '
        ' génération du contour
        '
        Select Case sectionshape
            '''''''''''''''''''''''''''''''''''''
            ' Section Rectangulaire, LAF, LAD '
            '''''''''''''''''''''''''''''''''''''
            Case Enu_SectionShape.Rectangle_full
                Call Build_RectanglePlein(defaultvalues, coefdim,
                                         valuecoefdim, CotationType, current_units,
                                         contour, cotation)
                contour.unit = "cm"

            '''''''''''''''''''''''''''''''''''''''
            ' Section I (IDM, IPN, ...), H, U, L, Z, C '
            '''''''''''''''''''''''''''''''''''''''''''''
            Case Enu_SectionShape.I_Bisymmetric
                Call Build_I_Bisymétrique(defaultvalues, coefdim,
                                         valuecoefdim, CotationType, current_units,
                                         contour, cotation)
                contour.unit = "cm"

            '''''''''''''''''''''''''''''''''''''''''''''''
            ' Section I (IDM, IPN, ...), H, U, L, Z, C '
            '''''''''''''''''''''''''''''''''''''''''''''''
            Case Enu_SectionShape.I_Monosymmetric
                Call Build_I_Monosymétrique(defaultvalues, coefdim,
                                         valuecoefdim, CotationType, current_units,
                                         contour, cotation)
                contour.unit = "cm"

            '''''''''''''''''''''''''''''''''''''
            ' Section I (IDM, IPN, ...), H, U, L, Z, C '
            '''''''''''''''''''''''''''''''''''''''''''''
            Case Enu_SectionShape.T_Symmetric
                Call Build_Té_Symétrique(defaultvalues, coefdim,
                                         valuecoefdim, CotationType, current_units,
                                         contour, cotation)
                contour.unit = "cm"

            '''''''''''''''''''''''''''''''''''
            ' Sections II (PRS, PRS, PIPE,...) ' HEA, IPE, IPB...
            '''''''''''''''''''''''''''''''''''
            Case Enu_SectionShape.II_Bisymmetric
                Call Build_II_Bisymétrique(defaultvalues, coefdim,
                                         valuecoefdim, CotationType, current_units,
                                         contour, cotation)
                contour.unit = "cm"

            'Section L : laminé à ailes égales'
            Case Enu_SectionShape.Equal_angle
                Call Build_CornièreAilesEgales(defaultvalues, coefdim,
                                         valuecoefdim, CotationType, current_units,
                                         contour, cotation)
                contour.unit = "cm"

            'Section L : laminé à ailes inégales'
            Case Enu_SectionShape.Unequal_angle
                Call Build_CornièreAilesInégales(defaultvalues, coefdim,
                                             valuecoefdim, CotationType, current_units,
                                             contour, cotation)
                contour.unit = "cm"

            '''''''''''''''''''''''''''''''''
            ' Profil pour poutre reconstituée '
            '''''''''''''''''''''''''''''''''
            Case Enu_SectionShape.I_BisymmetricReinforce
                Call Build_I_BisymétriqueAvecRenfort(defaultvalues, coefdim,
                                                     valuecoefdim, CotationType, current_units,
                                                     contour, cotation)
                contour.unit = "cm"
            '''''''''''''''''''''''
            ' Profil plein et creux circulaires '
            '''''''''''''''''''''''
            Case Enu_SectionShape.Circle_full
                Call Build_RondPlein(defaultvalues, coefdim,
                                     valuecoefdim, CotationType, current_units,
                                     contour, cotation)
                contour.unit = "cm"
            Case Enu_SectionShape.Circle_hole
                Call Build_RondCreux(defaultvalues, coefdim,
                                     valuecoefdim, CotationType, current_units,
                                     contour, cotation)
                contour.unit = "cm"
            '''''''''''''''''''''''''
            ' Profil creux rectangulaire arrondi '
            '''''''''''''''''''''''''
            Case Enu_SectionShape.Rectangle_cornerRounded
                Call Build_RectangleCreuxArrondi(defaultvalues, coefdim,
                                                 valuecoefdim, CotationType, current_units,
                                                 contour, cotation)
                contour.unit = "cm"
                '
            Case Enu_SectionShape.C_Symmetric
                Call Build_C_SymétriqueParallèle(defaultvalues, coefdim,
                                                     valuecoefdim, CotationType,
                                                     current_units, contour, cotation)
                contour.unit = "cm"
                '
            Case Enu_SectionShape.Z
                ' The Z shape is built by the inclined C builder, while ZH uses Build_Z below.
                Call Build_C_SymétriqueIncliné(defaultvalues, coefdim,
                                                     valuecoefdim, CotationType,
                                                     current_units, contour, cotation)
                contour.unit = "cm"
                '
            '''''''''''''''''''''''''''''''''
            ' Profil pour poutre reconstituée '
            '''''''''''''''''''''''''''''''''
            Case Enu_SectionShape.I_BisymmetricWithAdditionalFlange
                Call Build_I_BisymétriqueAvecSemelleAdditionnelle(defaultvalues, coefdim,
                                                                  valuecoefdim, CotationType, current_units,
                                                                  contour, cotation)
                contour.unit = "cm"
                '
            Case Enu_SectionShape.U_Monosymmetric
                Call Build_II_Monosymétrique(defaultvalues, coefdim,
                                         valuecoefdim, CotationType, current_units,
                                         contour, cotation)
                contour.unit = "cm"
                '
            Case Enu_SectionShape.PolygonePlein
                Call Build_PolygonePlein(defaultvalues, coefdim, valuecoefdim, CotationType, current_units, contour, cotation)
                contour.unit = "cm"
                '
            Case Enu_SectionShape.PolygoneCreux
                Call Build_PolygoneCreux(defaultvalues, coefdim, valuecoefdim, CotationType, current_units, contour, cotation)
                contour.unit = "cm"
                '
            Case Enu_SectionShape.Sigma
                Call Build_Sigma(defaultvalues, coefdim, valuecoefdim, CotationType, current_units, contour, cotation)
                contour.unit = "cm"
                '
            Case Enu_SectionShape.ZH
                Call Build_Z(defaultvalues, coefdim, valuecoefdim, CotationType, current_units, contour, cotation)
                contour.unit = "cm"
                '

            Case Else
                Exit Sub
        End Select

    End Sub

    ' sections simple '
    Public Sub Build_RectanglePlein(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Int16, ByRef current_units As String, ByRef contour As STR_CONTOUR, ByRef cotation As STR_COTATION)

        ' A full rectangle goes through the shared I/II polygon builder with every thickness,
        ' offset and plate value at zero and typeTole 0, leaving only the outer h0 by b0 outline.
        Dim t As Single = 0.0
        Dim tb1 As Single = 0.0
        Dim tb2 As Single = 0.0
        Dim v As Single = 0.0
        Dim vb1 As Single = 0.0
        Dim vb2 As Single = 0.0
        Dim clinf As Single = 0.0
        Dim typeTole As Integer = 0 ' = 0 si pas de tole, =1 si tole sym , =2 si tole asym
        Dim h0, b0 As Single
        If defaultvalues Then
            h0 = 30 : b0 = 15.0            ' par defaut
        Else
            ' Row 0 holds h and row 1 holds b, the same order as the dimension list written below,
            ' each converted to cm by coefdim.
            h0 = Grid_Dimensions.Item(1, 0).Value * coefdim '    h0
            b0 = Grid_Dimensions.Item(1, 1).Value * coefdim '    b0
        End If
        Dim yG As Single = 0.0
        Dim zG As Single = 0.0
        ' Reset before the shared builder fills it; the dimension list is then rebuilt below with
        ' exactly two entries.
        cotation = Nothing
        Call SectionIouIImono_Poly(yG, zG, h0, b0, t,
                                         tb1, tb2, v, vb1, vb2,
                                         clinf,
                                         typeTole, contour, CotationType, cotation, valuecoefdim)

        ' construction de la zone stockage des cotations
        cotation.nbdimensions = 2
        ' ReDim to 2 gives indices 0 to 2; only 1 and 2 are used, matching the 1-based style of
        ' the node arrays.
        ReDim cotation.dimensions(cotation.nbdimensions)
        Dim indcot As Int16 = 1
        cotation.dimensions(indcot).name = "h"
        ' Stored in display units: the default 30 cm height with mm selected gives 30 / 0.1 = 300.
        cotation.dimensions(indcot).value = h0 / valuecoefdim
        cotation.dimensions(indcot).unit = current_units
        indcot += 1
        cotation.dimensions(indcot).name = "b"
        cotation.dimensions(indcot).value = b0 / valuecoefdim
        cotation.dimensions(indcot).unit = current_units
    End Sub
#End Region

End Class
