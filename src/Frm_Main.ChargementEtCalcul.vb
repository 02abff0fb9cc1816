' Drives the main window: startup setup and the section-property calculation. On load, the form
' stays hidden while it creates the per-user folders, builds the results grid and the
' section-picker grid, selects the start section, and reads or creates the ini file; it appears
' only after the warning dialog is accepted. The results grid is built from the parallel arrays
' propname, propdef, propval and propunit. Title rows are recorded in the delimited string
' indicestitres, which IsTitle reads later. The calculate button reads the contour from the temp
' folder and moves its nodes into the user frame (shift yU, zU, rotate alphaU). It then runs the
' SectionProperties library and maps the mesh and the centre positions back to the contour's own
' coordinates before filling the grid and redrawing.
Imports System.Data.OleDb
Imports System.Math
Imports System.IO
Imports SectionProperties

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    'Paramètres de dessin

    Private z As String

    ''' <summary>
    ''' Order matters here: folder paths must exist before the ini path is built from
    ''' Dossiers.configuration, and both grids must be built before a section cell can be selected
    ''' and processed.
    ''' </summary>
    Public Sub Frm_Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Visible = False
        jumpbuild = True

        'Preparation de l'environnement de travail
        PrepareEnvironnement()
        Me.Text = APPTITLE
        ' ReDim with upper bound 1 gives slots 0 and 1; only slot 1 is initialised and used as the
        ' drawing layer.
        ReDim mydrawing.layers(1)
        ReDim mydrawing_param.layers(1)
        Initialize_DrawingLayer(mydrawing.layers(1))
        Initialize_DrawingLayer(mydrawing_param.layers(1))

        ' Builds the results rows before the label and unit lists are initialised, so the grid
        ' already holds its 64 rows when later setup runs.
        Build_GridProperties()
        Col_Dimensions.HeaderCell.Style.Font = New Font("Microsoft Sans Serif", 8.25)
        Col_Valeur.HeaderCell.Style.Font = New Font("Microsoft Sans Serif", 8.25)
        Col_Units.HeaderCell.Style.Font = New Font("Microsoft Sans Serif", 8.25)

        initialize_labelsandtexts()
        Build_Logos()

        'Création des blocs images
        Build_GridSections()

        ' jumpbuild is held True only while CurrentCell is assigned, then cleared, and the section
        ' is processed once by the explicit Treat_GridSectionsClick call.
        jumpbuild = True
        index_section = STARTINDEXSECTION
        ' Column 0 of the section grid holds the "Fichier Contour" text and the images start at
        ' column 1, so index_section is used directly as a column index.
        Grid_Sections.CurrentCell = Grid_Sections.Rows(0).Cells(index_section)
        jumpbuild = False
        Grid_Sections.FirstDisplayedCell = Grid_Sections.CurrentCell
        Treat_GridSectionsClick(index_section)

        Me.Chk_DessinAvecCotation.Checked = True

        'Initialisation des paramètres de projet
        Initialise_ParamProjet()

        'Initialisation des études utilisateurs
        fileinit = Dossiers.configuration & "\" & Application.ProductName & ".ini"
        ' On first run no ini exists, so the current defaults are written out; on later runs the
        ' saved settings replace them.
        If FileExist(fileinit) Then
            Read_INI()
        Else
            Write_INI()
        End If

        'Entre les deux traitements pr que le mdp expert ne soit pas propagé dans le .ini
        Traitement_ModeExpert()

        'Controle Label ForFrmMainAutoSize
        Me.Lbl_ForFrmMainAutoSize.BackColor = Me.BackColor
        ' The spacer label is placed just right of Grid_Properties, 10 pixels wide, in the form
        ' colour, so it stays invisible.
        Me.Lbl_ForFrmMainAutoSize.Width = 10
        Me.Lbl_ForFrmMainAutoSize.Left = Me.Grid_Properties.Left + Me.Grid_Properties.Width

        'Affichage du message de Warning
        If Not Frm_Avertissement.ShowDialog = Windows.Forms.DialogResult.OK Then End
        ' Execution reaches this line only if the warning dialog returned OK, because End stops
        ' the program otherwise; DoEvents lets pending messages be handled before the form is
        ' shown.
        Application.DoEvents()

        Me.Visible = True
        ctrlversiondone = False

    End Sub

    ''' <summary>
    ''' Fills Dossiers with the install folder, the user's Documents folder, and three folders under
    ''' roaming application data. The configuration folder name carries APPVERSION, so each version
    ''' keeps its own ini file.
    ''' </summary>
    Private Sub PrepareEnvironnement()
        'Affectation des variables de dossiers

        Dim appdatafolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & "ELNEVIK" & "\" & Application.ProductName
        With Dossiers
            .installation = My.Application.Info.DirectoryPath
            .configuration = appdatafolder & "\" & "config_" & APPVERSION
            .temp = appdatafolder & "\" & "temp"
            .data = appdatafolder & "\" & "data"
            .defaut = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End With

        'Si les dossiers de l'utilisateur n'existent pas encore (1er lancement), il faut les créer
        If Not Directory.Exists(Dossiers.configuration) Then Directory.CreateDirectory(Dossiers.configuration)
        ' Directory.CreateDirectory also creates missing parent folders, so the first call builds
        ' the whole application-data path on a first launch.
        If Not Directory.Exists(Dossiers.temp) Then Directory.CreateDirectory(Dossiers.temp)
        If Not Directory.Exists(Dossiers.data) Then Directory.CreateDirectory(Dossiers.data)
    End Sub


    ''' <summary>
    ''' Resets every identity field to an empty string, so no project, company or file name carries
    ''' over from earlier use.
    ''' </summary>
    Private Sub Initialise_ParamProjet()
        MyIdentity.Comment = ""
        MyIdentity.Projet = ""
        MyIdentity.Section = ""
        MyIdentity.Societe = ""
        MyIdentity.Utilisateur = ""
        MyIdentity.FileName = ""
    End Sub

    'Gestion des Grilles de donnees

    Public Sub Build_GridSections()

        ' Layout: column 0 is a text cell, columns 1 to N hold the N images, and column N+1 is a
        ' second text cell. With 12 images there are columns 0 to 13. All widths come from the
        ' first image, so ImageList1 needs at least one image.
        Dim i As Integer
        Dim MyFont As New Font("Microsoft Sans Serif", 8.25)
        Grid_Sections.Columns.Clear()
        Grid_Sections.Columns.Add(New DataGridViewTextBoxColumn)
        Grid_Sections.Columns(0).Width = Me.ImageList1.Images(0).width + 8
        Grid_Sections.Columns(0).HeaderText = "0"
        Grid_Sections.Columns(0).HeaderCell.Style.Font = MyFont

        For i = 1 To ImageList1.Images.Count
            Grid_Sections.Columns.Add(New DataGridViewImageColumn)
            Grid_Sections.Columns(i).Width = Me.ImageList1.Images(0).width + 8
            Grid_Sections.Columns(i).HeaderText = CStr(i)
            Grid_Sections.Columns(i).HeaderCell.Style.Font = MyFont
        Next

        ' After the For loop, i equals Images.Count + 1, which is exactly the index of the column
        ' added here.
        Grid_Sections.Columns.Add(New DataGridViewTextBoxColumn)
        Grid_Sections.Columns(i).Width = ImageList1.Images(0).Width + 8
        Grid_Sections.Columns(i).HeaderText = CStr(i)
        Grid_Sections.Columns(i).HeaderCell.Style.Font = MyFont

        Grid_Sections.Rows.Clear()
        Grid_Sections.Rows.Add()
        Grid_Sections.Rows(0).Height = Me.ImageList1.Images(0).height + 8
        Grid_Sections(0, 0).Value = "Fichier Contour"
        Grid_Sections(0, 0).Style.Font = MyFont

        For i = 1 To ImageList1.Images.Count
            ' The image in column i is Images(i - 1), because column 0 is the text cell.
            Grid_Sections(i, 0).Value = Me.ImageList1.Images(i - 1)
            Grid_Sections(i, 0).Style.Font = MyFont
        Next

        Grid_Sections(Grid_Sections.Columns.Count - 1, 0).Value = "Contour Chemin"
        Grid_Sections(Grid_Sections.Columns.Count - 1, 0).Style.Font = MyFont

        Grid_Sections.DefaultCellStyle.WrapMode = DataGridViewTriState.True

        ' The height leaves room for one row, the header and a horizontal scroll bar, since all
        ' the image columns may not fit in the grid width.
        Grid_Sections.Height = Grid_Sections.Rows(0).Height + Grid_Sections.ColumnHeadersHeight + SystemInformation.HorizontalScrollBarHeight
        ' Brings the grid's right edge level with the right edge of Grid_Dimensions.
        Grid_Sections.Width = Grid_Dimensions.Left + Grid_Dimensions.Width - Grid_Sections.Left

    End Sub

    ''' <summary>
    ''' nbproperties starts at 61, the real properties, and each of the three Add_Title calls adds
    ''' one. The rows therefore run from index 0 to 63, with titles at 1, 25 and 50, and
    ''' indicestitres ends as "/1/25/50/".
    ''' </summary>
    Private Sub Build_GridProperties()

        Dim i As Short
        Dim nbrowspergrid As Int16
        Dim rowheight As Int16 = 21
        Dim unit As String = "cm"

        Grid_Properties.Rows.Clear()
        Menu_PrintResults.Enabled = False

        'Constitution de la chaine des indices des titres
        indicestitres = "/"

        'Affectations d'environnement
        nbproperties = 61
        ' ReDim takes an upper bound, so each array has nbproperties + 1 slots (0 to 61 here).
        ' Add_Title grows them in step as titles are inserted.
        ReDim propdef(nbproperties)
        ReDim propname(nbproperties)
        ReDim propval(nbproperties)
        ReDim propunit(nbproperties)

        ' Each entry is written at i after incrementing it, so the row order in the grid is
        ' exactly the order of the blocks below.
        i = -1
        i = i + 1
        propname(i) = "A"
        propdef(i) = "Aire totale de section"
        propunit(i) = unit + "2"

        i = i + 1
        propname(i) = "Dans le Repère Utilisateur yOz"
        ' A title is first placed in propname(i); Add_Title then moves it into the definition
        ' column.
        Add_Title(i, nbproperties, propdef, propname, propval, propunit)

        i = i + 1
        propname(i) = "Sy"
        propdef(i) = "Moment statique /Oy"
        propunit(i) = unit + "3"

        i = i + 1
        propname(i) = "Sz"
        propdef(i) = "Moment statique /Oz"
        propunit(i) = unit + "3"

        i = i + 1
        propname(i) = "Iy"
        propdef(i) = "Moment quadratique /Oy"
        propunit(i) = unit + "4"

        i = i + 1
        propname(i) = "Iz"
        propdef(i) = "Moment quadratique /Oz"
        propunit(i) = unit + "4"

        i = i + 1
        propname(i) = "Iyz"
        propdef(i) = "Moment produit /O"
        propunit(i) = unit + "4"

        i = i + 1
        propname(i) = "yG"
        propdef(i) = "Abscisse du cdg G dans yOz"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "zG"
        propdef(i) = "Ordonnée du cdg G dans yOz"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "θ"
        propdef(i) = "Angle de GY/Oy    (+ : trigo)  (GY : axe fort)"
        propunit(i) = "° / rad"

        i = i + 1
        propname(i) = "IyG"
        propdef(i) = "Moment quadratique /Gy (//Oy)"
        propunit(i) = unit + "4"

        i = i + 1
        propname(i) = "IzG"
        propdef(i) = "Moment quadratique /Gz (//Oz)"
        propunit(i) = unit + "4"

        i = i + 1
        propname(i) = "IyzG"
        propdef(i) = "Moment produit /G"
        propunit(i) = unit + "4"

        i = i + 1
        propname(i) = "Welysup"
        propdef(i) = "Module élastique fibre supérieure (z+) /Oy"
        propunit(i) = unit + "3"

        i = i + 1
        propname(i) = "Welyinf"
        propdef(i) = "Module élastique fibre inférieure (z-) /Oy"
        propunit(i) = unit + "3"

        i = i + 1
        propname(i) = "Welzsup"
        propdef(i) = "Module élastique fibre supérieure (y+) /Oz"
        propunit(i) = unit + "3"

        i = i + 1
        propname(i) = "Welzinf"
        propdef(i) = "Module élastique fibre inférieure (y-) /Oz"
        propunit(i) = unit + "3"

        i = i + 1
        propname(i) = "nvzsup"
        propdef(i) = "Noeud extrême donnant Welysup"
        propunit(i) = ""

        i = i + 1
        propname(i) = "nvzinf"
        propdef(i) = "Noeud extrême donnant Welyinf"
        propunit(i) = ""

        i = i + 1
        propname(i) = "nvysup"
        propdef(i) = "Noeud extrême donnant Welzsup"
        propunit(i) = ""

        i = i + 1
        propname(i) = "nvyinf"
        propdef(i) = "Noeud extrême donnant Welzinf"
        propunit(i) = ""

        i = i + 1
        propname(i) = "vzsup"
        propdef(i) = "Ordonnée z du noeud nvzsup"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "vzinf"
        propdef(i) = "Ordonnée z du noeud nvzinf"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "vysup"
        propdef(i) = "Ordonnée y du noeud nvysup"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "vyinf"
        propdef(i) = "Ordonnée y du noeud nvyinf"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "Dans le Repère Principal YGZ"
        Add_Title(i, nbproperties, propdef, propname, propval, propunit)

        i = i + 1
        propname(i) = "IY"
        propdef(i) = "Moment quadratique principal /GY  (axe fort)"
        propunit(i) = unit + "4"

        i = i + 1
        propname(i) = "IZ"
        propdef(i) = "Moment quadratique principal /GZ  (axe faible)"
        propunit(i) = unit + "4"

        i = i + 1
        propname(i) = "IpG"
        propdef(i) = "Inerte polaire principale /G"
        propunit(i) = unit + "4"

        i = i + 1
        propname(i) = "rY"
        propdef(i) = "Rayon de giration /GY   (axe fort)"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "rZ"
        propdef(i) = "Rayon de giration /GZ   (axe faible)"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "rYZ"
        propdef(i) = "Rayon de giration polaire /G"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "βstabY"
        propdef(i) = "Constante de stabilité /GY  ( = ∫ Y(Y²+Z²).dA )"
        propunit(i) = unit + "5"

        i = i + 1
        propname(i) = "βstabZ"
        propdef(i) = "Constante de stabilité /GZ  ( = ∫ Z(Y²+Z²).dA )"
        propunit(i) = unit + "5"

        i = i + 1
        propname(i) = "WelYsup"
        propdef(i) = "Module élastique fibre supérieure (Z+) /GY"
        propunit(i) = unit + "3"

        i = i + 1
        propname(i) = "WelYinf"
        propdef(i) = "Module élastique fibre inférieure (Z-) /GY"
        propunit(i) = unit + "3"

        i = i + 1
        propname(i) = "WelZsup"
        propdef(i) = "Module élastique fibre supérieure (Y+) /GZ"
        propunit(i) = unit + "3"

        i = i + 1
        propname(i) = "WelZinf"
        propdef(i) = "Module élastique fibre inférieure (Y-) /GZ"
        propunit(i) = unit + "3"

        i = i + 1
        propname(i) = "nvZsup"
        propdef(i) = "Noeud extrême donnant WelYsup"
        propunit(i) = ""

        i = i + 1
        propname(i) = "nvZinf"
        propdef(i) = "Noeud extrême donnant WelYinf"
        propunit(i) = ""

        i = i + 1
        propname(i) = "nvYsup"
        propdef(i) = "Noeud extrême donnant WelZsup"
        propunit(i) = ""

        i = i + 1
        propname(i) = "nvYinf"
        propdef(i) = "Noeud extrême donnant WelZinf"
        propunit(i) = ""

        i = i + 1
        propname(i) = "vZsup"
        propdef(i) = "Ordonnée Z du noeud nvZsup"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "vZinf"
        propdef(i) = "Ordonnée Z du noeud nvZinf"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "vYsup"
        propdef(i) = "Ordonnée Y du noeud nvYsup"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "vYinf"
        propdef(i) = "Ordonnée Y du noeud nvYinf"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "WplY *"
        propdef(i) = "Module plastique /GY"
        propunit(i) = unit + "3"

        i = i + 1
        propname(i) = "ZplY *"
        propdef(i) = "Ordonnée de l'axe plastique dans YGZ"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "WplZ *"
        propdef(i) = "Module plastique /GZ"
        propunit(i) = unit + "3"

        i = i + 1
        propname(i) = "YplZ *"
        propdef(i) = "Abscisse de l'axe plastique dans YGZ"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "Propriétés liées à la torsion"
        Add_Title(i, nbproperties, propdef, propname, propval, propunit)

        i = i + 1
        propname(i) = "yS *"
        propdef(i) = "Abscisse centre de cisaillement S dans yOz"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "zS *"
        propdef(i) = "Ordonnée centre de cisaillement S dans yOz"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "YS *"
        propdef(i) = "Abscisse centre de cisaillement S dans YGZ"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "ZS *"
        propdef(i) = "Ordonnée centre de cisaillement S dans YGZ"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "It **"
        propdef(i) = "Inertie de torsion"
        propunit(i) = unit + "4"

        i = i + 1
        propname(i) = "Iw *"
        propdef(i) = "Inertie de gauchissement"
        propunit(i) = unit + "6"

        i = i + 1
        propname(i) = "ωmax **"
        propdef(i) = "Valeur maximale de l'aire sectorielle"
        propunit(i) = unit + "2"

        i = i + 1
        propname(i) = "ωmin **"
        propdef(i) = "Valeur minimale de l'aire sectorielle"
        propunit(i) = unit + "2"

        i = i + 1
        propname(i) = "nωmax *"
        propdef(i) = "Triangle donnant ωmax *"
        propunit(i) = ""

        i = i + 1
        propname(i) = "nωmin *"
        propdef(i) = "Triangle donnant ωmin *"
        propunit(i) = ""

        i = i + 1
        propname(i) = "IrS *"
        propdef(i) = "Inertie de rotation /S"
        propunit(i) = unit + "4"

        i = i + 1
        propname(i) = "βY *"
        propdef(i) = "Facteur de Wagner d'asymétrie /GZ"
        propunit(i) = unit + ""

        i = i + 1
        propname(i) = "βZ *"
        propdef(i) = "Facteur de Wagner d'asymétrie /GY"
        propunit(i) = unit + ""

        ' Fills rows 0 to nbproperties - 1, which is every filled index. The value column starts
        ' empty and is filled after a calculation.
        For i = 0 To nbproperties - 1
            Grid_Properties.Rows.Add()
            Grid_Properties.Rows(i).Height = rowheight
            Grid_Properties.Item(Col_PropDef.Index, i).Value = propdef(i)
            Grid_Properties.Item(Col_PropName.Index, i).Value = propname(i)
            Grid_Properties.Item(Col_PropVal.Index, i).Value = String.Empty
            Grid_Properties.Item(Col_PropUnit.Index, i).Value = propunit(i)

            'Cas particulier des titres
            If IsTitle(i) Then
                ' Rows listed in indicestitres get a dark background and bold font, so they read
                ' as section headers.
                Grid_Properties.Rows(i).DefaultCellStyle.BackColor = SystemColors.ControlDark
                Grid_Properties.Rows(i).DefaultCellStyle.Font = New Font("Arial", 9, FontStyle.Bold)
            End If
        Next

        'Traitement de la WIDTH
        nbrowspergrid = Int((Grid_Properties.Height - Grid_Properties.ColumnHeadersHeight - 2) / rowheight)
        Col_PropDef.Width = 230
        Col_PropName.Width = 60
        ' Trims the grid so it shows only whole rows. Example: height 500 and header 23 give
        ' (500-23-2)/21 = 22.6, truncated to 22 rows, so the new height is 23+462+2 = 487.
        Grid_Properties.Height = Grid_Properties.ColumnHeadersHeight + nbrowspergrid * rowheight + 2
        ' When all rows fit, there is no vertical scroll bar and the unit column gets 60 pixels;
        ' otherwise it shrinks to 43 to leave room for the bar.
        If Grid_Properties.RowCount <= nbrowspergrid Then
            Col_PropUnit.Width = 60
        Else
            Col_PropUnit.Width = 43
        End If

        ' Clears the default selection of the top-left cell, so no result appears highlighted when
        ' the form opens.
        If Grid_Properties.SelectedCells.Count > 0 Then
            Grid_Properties.Item(0, 0).Selected = False
        End If

    End Sub

    ''' <summary>
    ''' Selects the first data unit and copies its text into both user-axis unit labels. The
    ''' triangle-count list starts at its fourth entry.
    ''' </summary>
    Private Sub Initialize_LabelsAndTexts()
        Lst_DataUnits.SelectedIndex = 0
        Lbl_UnityU.Text = Lst_DataUnits.Text
        Lbl_UnitzU.Text = Lst_DataUnits.Text
        Lst_NbTriUser.SelectedIndex = 3
    End Sub

    Private Sub Build_Logos()
        Dim FontName As String = "Calibri"

    End Sub

    ''' <summary>
    ''' Arrays and the count are passed ByRef, so the ReDim Preserve calls resize the caller's
    ''' arrays in place, and the larger nbproperties is seen by the caller.
    ''' </summary>
    Private Sub Add_Title(ByRef i As Int16, ByRef nbproperties As Int16, ByRef propdef() As String, ByRef propname() As String, ByRef propval() As String, ByRef propunit() As String)

        nbproperties = nbproperties + 1
        ReDim Preserve propdef(nbproperties)
        ReDim Preserve propname(nbproperties)
        ReDim Preserve propval(nbproperties)
        ReDim Preserve propunit(nbproperties)

        'Constitution de la chaine des indices des titres
        indicestitres = indicestitres & CStr(i) & "/"

        ' The title text is moved from the name column into the wider definition column, and the
        ' other three cells of the row are blanked.
        propdef(i) = propname(i)
        propname(i) = String.Empty
        propval(i) = String.Empty
        propunit(i) = String.Empty

    End Sub
    ''' <summary>
    ''' Searches for "/i/" with slashes on both sides so that indices cannot match inside longer
    ''' numbers. With "/1/25/50/", i = 5 gives "/5/", which is not found, while i = 25 is found. The
    ''' leading "/" set in Build_GridProperties is what lets index 1 match.
    ''' </summary>
    Private Function IsTitle(ByRef i As Int16) As Boolean

        Return (InStr(indicestitres, "/" & i & "/") > 0)

    End Function

    ''' <summary>
    ''' Six-node triangles are refused without bandwidth reduction; only the message is shown, and
    ''' nothing is computed.
    ''' </summary>
    Private Sub Btn_CalculateProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_CalculateProperties.Click

        'Vérification dans le cas d'un maillage à 6 noeuds sans réduction de largeur de bande
        If Menu_Elem6.Checked And Not Menu_RedBandWidth.Checked Then

            MsgBox("Réduction de largeur de bande obligatoire avec des triangles à 6 noeuds (calcul pouvant être très long)", MsgBoxStyle.OkOnly, APPTITLE)

        Else

            Dim i, a As Double
            Dim is_calc As Double
            Dim scalefactorwtomm As Integer
            Dim k As Integer
            Dim sectcontour As New STR_CONTOUR
            Dim wNode() As Double

            Dim retour As Int16
            Dim message As String
            Dim mysectionproperties As SectionProperties.SectionProperties
            Dim ycdgU_SC_Triangle, zcdgU_SC_Triangle As Double

            axesandpoints.drawPointsExtremes = False
            ' The dimension handler runs first and can set stopcalcul; if it does, the jump skips
            ' all calculation.
            Btn_OKDimensions_Click(Nothing, Nothing)
            If stopcalcul Then GoTo FINTRAITEMENT

            'Initialisation
            milliseconds = 0
            contour = Nothing
            section = Nothing
            mesh = Nothing
            message = String.Empty
            Grid_Properties.DefaultCellStyle.ForeColor = Color.Black
            ' Results from any earlier run are cleared before the new contour is read.
            Btn_InitProperties_Click(Nothing, Nothing)
            contour = Get_ContourFromFile(Dossiers.temp & "\temp")
            ' VB treats an empty string as equal to Nothing, so a contour with no name, from a
            ' failed or empty read, ends the handler.
            If contour.name = Nothing Then GoTo FINTRAITEMENT
            Draw_Contour(contour)

            Me.Cursor = Cursors.WaitCursor

            'Affectation des grandeurs auxiliaires
            scalefactorwtomm = 1
            ' The user origin yU, zU is divided by this factor: 10 for a contour in cm, 1
            ' otherwise. With a cm contour and yU = 50 the shift is 5.
            If contour.unit = "cm" Then scalefactorwtomm = 10

            'Affectations et mise en ordre du drawing
            ycdgU_SC_Triangle = -yU / scalefactorwtomm * Cos(alphaU) - zU / scalefactorwtomm * Sin(alphaU)
            zcdgU_SC_Triangle = yU / scalefactorwtomm * Sin(alphaU) - zU / scalefactorwtomm * Cos(alphaU)
            ' Rotating by -alphaU undoes the forward rotation by alphaU.
            a = -alphaU

            sectcontour.unit = contour.unit
            sectcontour.name = contour.name
            sectcontour.nbtrianglesuser = contour.nbtrianglesuser
            ' Clone gives sectcontour its own Double arrays. The forward transform below therefore
            ' moves only the copy, and contour keeps the file coordinates already drawn.
            sectcontour.nodes.x = contour.nodes.x.Clone
            sectcontour.nodes.y = contour.nodes.y.Clone
            sectcontour.nodes.nbnodes = contour.nodes.nbnodes
            sectcontour.nodes.onborder = contour.nodes.onborder.Clone
            sectcontour.segments.endnode = contour.segments.endnode.Clone
            sectcontour.segments.startnode = contour.segments.startnode.Clone
            sectcontour.segments.nbsegments = contour.segments.nbsegments
            sectcontour.segments.onborder = contour.segments.onborder.Clone

            ' Nodes are 1-based. i and is_calc hold the old x and y because both new coordinates
            ' need both old ones.
            For k = 1 To contour.nodes.nbnodes
                i = sectcontour.nodes.x(k)
                is_calc = sectcontour.nodes.y(k)
                sectcontour.nodes.x(k) = (i - yU / scalefactorwtomm) * Cos(alphaU) + (is_calc - zU / scalefactorwtomm) * Sin(alphaU)
                sectcontour.nodes.y(k) = -(i - yU / scalefactorwtomm) * Sin(alphaU) + (is_calc - zU / scalefactorwtomm) * Cos(alphaU)
            Next

            mysectionproperties = New SectionProperties.SectionProperties
            ' A return of 0 means success; any other value is reported through the message it
            ' fills.
            retour = mysectionproperties.Exec(Menu_Elem6.Checked, Menu_RedBandWidth.Checked, sectcontour, section, mesh, message, milliseconds, wNode)
            mysectionproperties = Nothing

            If retour <> 0 Then
                MsgBox(message, , "Erreur dans le calcul des propriétés (DLL)")
            Else

                'Bilan de changemant de repère
                For k = 1 To mesh.nodes.nbnodes
                    i = mesh.nodes.x(k)
                    is_calc = mesh.nodes.y(k)
                    mesh.nodes.x(k) = (i - ycdgU_SC_Triangle) * Cos(a) + (is_calc - zcdgU_SC_Triangle) * Sin(a)
                    mesh.nodes.y(k) = -(i - ycdgU_SC_Triangle) * Sin(a) + (is_calc - zcdgU_SC_Triangle) * Cos(a)
                Next
                i = section.yGu
                is_calc = section.zGu
                section.yGu = (i - ycdgU_SC_Triangle) * Cos(a) + (is_calc - zcdgU_SC_Triangle) * Sin(a)
                section.zGu = -(i - ycdgU_SC_Triangle) * Sin(a) + (is_calc - zcdgU_SC_Triangle) * Cos(a)
                ' Subtracting a adds alphaU back, so the principal-axis angle is measured from the
                ' file's axes, like the mapped positions.
                section.tetau = section.tetau - a
                i = section.yCu
                is_calc = section.zCu
                section.yCu = (i - ycdgU_SC_Triangle) * Cos(a) + (is_calc - zcdgU_SC_Triangle) * Sin(a)
                section.zCu = -(i - ycdgU_SC_Triangle) * Sin(a) + (is_calc - zcdgU_SC_Triangle) * Cos(a)

                ' A contour in mm has its results scaled by 1/10, matching the cm units shown in
                ' the grid.
                If sectcontour.unit = "mm" Then section = convertProperties(section, 1 / 10)

                'Affichage des résultats
                FillValues_Grid_Properties(section)

                'Dessin du maillage
                Zoom = 1
                ShiftX = 0
                ShiftY = 0

                'Dessin
                If mesh.triangles.nbtriangles > 0 Then
                    Me.CHk_DrawTriangles.Checked = True
                    Me.Chk_CentresGS.Checked = True
                    Me.Chk_ANP.Checked = True
                    Me.Chk_ReperePrincipal.Checked = True
                    Me.CHk_DrawTriangles.Enabled = True
                    Me.Chk_CentresGS.Enabled = True
                    Me.Chk_ANP.Enabled = True
                    Me.Chk_ReperePrincipal.Enabled = True

                    ReDim TriFillBrush(mesh.triangles.nbtriangles)

                End If

                ' Invalidate queues a repaint of Img_Plot with draw_ImgPlot set.
                draw_ImgPlot = True
                Me.Img_Plot.Invalidate()

            End If

' Both the failed contour read and the finished run come here, so the wait cursor set above is
' reset on each of those paths.
FINTRAITEMENT:
            Me.Cursor = Cursors.Default

        End If

    End Sub

    Private Function wElem(ByRef maillage As STR_MESH, ByRef wNode() As Double)

    End Function

End Class
