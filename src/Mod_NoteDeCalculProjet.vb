' Builds the section-properties calculation note in the shared report MyNote. EditionNOTEdeCALCUL
' creates the report; GenereNOTEdeCALCUL then clears it, fills the headers and the identification
' grid, and writes a cover page followed by the results. Every line is a string in an inline
' markup of backslash codes for tab positions, bold, symbols, subscripts and exponents, added
' through Mod_NoteDeCalcul helpers or MyNote.AddLigneInRapport. Result values are read from fields
' of Frm_Main. The table helpers share one array of column widths, which keeps header and data
' cells aligned, and all generation must run after MyNote exists.
Imports VBExcel = Microsoft.Office.Interop.Excel

Module Mod_NoteDeCalculProjet

#Region "Déclaration des variables globales"
    ''' <summary>
    ''' Shared report filled by every routine in this module; it must be created, as
    ''' EditionNOTEdeCALCUL does, before GenereNOTEdeCALCUL calls Clear on it.
    ''' </summary>
    Public MyNote As Cls_Rapport

    ''' <summary>
    ''' Markup fragments of the same \T form as the tab prefixes written out literally in the lines
    ''' below.
    ''' </summary>
    Private Const DTAB01 As String = "\T16"
    Private Const DTAB02 As String = "\T25"
    Private Const DTABE1 As String = "\T48=\T51"
    Private Const DTAB03 As String = "\T65"
    Private Const DTABE2 As String = "\T73=\T76"
    ''' <summary>
    ''' A numeric format pattern with three decimals; 1.5 formatted with it gives 1.500.
    ''' </summary>
    Private Const FORMATGAMMA As String = "0.000"

#End Region

#Region "Edition de la note de CALCUL"

    ''' <summary>
    ''' Always generates with Parametres 0 and language F. The form and the report are disposed only
    ''' after the modal dialog closes. With lEdite False, MyNote stays alive so the caller can still
    ''' use the generated note.
    ''' </summary>
    Public Sub EditionNOTEdeCALCUL(ByVal lEdite As Boolean, ByVal Identity As Mod_NoteDeCalcul.StrucIndentification)

        MyNote = New Cls_Rapport("Arial", 1.5, 3, 3)
        GenereNOTEdeCALCUL(0, Identity, "F")
        If lEdite Then
            Frm_NoteCalcul.ShowDialog()
            Frm_NoteCalcul.Dispose()
            MyNote.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Read by EditionParametres for its section type line; GenereNOTEdeCALCUL works from its own
    ''' Indentity parameter instead.
    ''' </summary>
    Public MyIdentity As Mod_NoteDeCalcul.StrucIndentification

    Public Sub GenereNOTEdeCALCUL(ByVal Parametres As Single, ByVal Indentity As Mod_NoteDeCalcul.StrucIndentification, ByVal Langue As String)

        Dim Anglais As Boolean = True

        ' Clearing first keeps a repeated generation from appending to the previous note.
        MyNote.Clear()

        ' A blank or all-space company gives a header of the user alone; otherwise it reads
        ' company - user. The second header treats the project and the section the same way.
        If Indentity.Societe.Trim = "" Then MyNote.EntetePrincipal = Indentity.Utilisateur Else MyNote.EntetePrincipal = Indentity.Societe & " - " & Indentity.Utilisateur
        If Indentity.Projet.Trim = "" Then MyNote.EnteteSecond = Indentity.Section Else MyNote.EnteteSecond = Indentity.Projet & " - " & Indentity.Section

        ' A five-row, two-column grid: column 0 holds the labels and column 1 holds the matching
        ' identity values in the same row order.
        MyNote.EtiquetteLigne(0, 0) = "Utilisateur"
        MyNote.EtiquetteLigne(1, 0) = "Société"
        MyNote.EtiquetteLigne(2, 0) = "Projet"
        MyNote.EtiquetteLigne(3, 0) = "Section"
        MyNote.EtiquetteLigne(4, 0) = "Commentaire"
        MyNote.EtiquetteLigne(0, 1) = Indentity.Utilisateur
        MyNote.EtiquetteLigne(1, 1) = Indentity.Societe
        MyNote.EtiquetteLigne(2, 1) = Indentity.Projet
        MyNote.EtiquetteLigne(3, 1) = Indentity.Section
        MyNote.EtiquetteLigne(4, 1) = Indentity.Comment

        EditionPageDeGarde(True, "Propriétés de section", Indentity.Section)

        ' Résultats
        EditionResultats()


    End Sub

    ''' <summary>
    ''' With lPage False nothing is written and only the cover-page flag is cleared. With lPage True
    ''' a new page receives two title levels, the section image and the units line, in that order.
    ''' </summary>
    Public Sub EditionPageDeGarde(ByVal lPage As Boolean, ByVal Titre As String, ByVal SousTitre As String)

        If lPage Then
            Mod_NoteDeCalcul.SautePageNDC()
            Mod_NoteDeCalcul.AddTitreDoc(0, Titre)
            Mod_NoteDeCalcul.AddTitreDoc(1, SousTitre)
            MyNote.AddLigneInRapport("\IMG SECTION 10 80 45 NoCadre cotat")
            Mod_NoteDeCalcul.AddLigneNDC("\C90\GUnités : " & Frm_Main.NDC_dataunit & "\g")

            MyNote.lPageGarde = True
        Else
            MyNote.lPageGarde = False
        End If

    End Sub

#Region "Edition des paramètres"

    Private Sub EditionParametres()

        Mod_NoteDeCalcul.SautePageNDC()
        Mod_NoteDeCalcul.AddTitreNdC(1, "Paramètres")
        Mod_NoteDeCalcul.AddTitreNdC(2, "Type de section")
        Mod_NoteDeCalcul.AddTitreNdC(3, "Trois niveaux de titres")
        Mod_NoteDeCalcul.AddLigneNDC("\T16Type = \T48=\T51" & MyIdentity.Section)
        Mod_NoteDeCalcul.SauteLigneNDC()
        Mod_NoteDeCalcul.AddLigneNDC("\T16\GComment modifier le style des caractères ????\g")
        Mod_NoteDeCalcul.SauteLigneNDC()
        Mod_NoteDeCalcul.AddLigneNDC("\T25Une petite synthèse")
        Mod_NoteDeCalcul.AddLigneNDC("\T25De \S a\s à \S w\s")
        Mod_NoteDeCalcul.AddLigneNDC("\T25En \I italique\i, en  \G gras\g, ou les  \G\I deux\g\i ?")
        Mod_NoteDeCalcul.AddLigneNDC("\T25Voire en \Usouligné\u")
        Mod_NoteDeCalcul.AddLigneNDC("\T25Je gère aussi les symboles avec indices \T65A\-min\=")
        Mod_NoteDeCalcul.SauteLigneNDC()
        Mod_NoteDeCalcul.AddLigneNDC("\T25et les exposants \T65b\+max\=")

    End Sub

#End Region

#Region "Edition des résultats"

    ''' <summary>
    ''' Writes three parts, each opened by a page break: the description of axes and points, the
    ''' properties table, and the mesh summary. Each entry is written in two calls, the label at
    ''' \T16 through AddligneNoRetour and the text at \T30 through AddLigneNDC.
    ''' </summary>
    Private Sub EditionResultats()

        '------------------------
        'Identification section
        '------------------------

        Mod_NoteDeCalcul.SautePageNDC()
        Mod_NoteDeCalcul.AddTitreNdC(1, "Propriétés de la section")
        Mod_NoteDeCalcul.SauteLigneNDC()
        Mod_NoteDeCalcul.SauteLigneNDC()
        Mod_NoteDeCalcul.SauteLigneNDC()
        Mod_NoteDeCalcul.AddLigneNDC("\T16\G\1  Axes et Points particuliers\0\g")

        MyNote.AddLigneInRapport("\IMG SECTION 10 80 45 NoCadre axecg")

        Mod_NoteDeCalcul.AddligneNoRetour("\T16Repère (yiIzi)")
        Mod_NoteDeCalcul.AddLigneNDC("\T30:    Repère initial de définition des coordonnées des noeuds")

        Mod_NoteDeCalcul.SauteLigneNDC()

        Mod_NoteDeCalcul.AddligneNoRetour("\T16Repère (yOz)")
        Mod_NoteDeCalcul.AddLigneNDC("\T30:    Repère utilisateur")

        Mod_NoteDeCalcul.SauteLigneNDC()

        Mod_NoteDeCalcul.AddligneNoRetour("\T30      Localisation par rapport à (yiIzi) :")
        ' The user frame origin and angle come from Frm_Main; the two coordinates carry the data
        ' unit and the angle carries degrees.
        Mod_NoteDeCalcul.AddligneNoRetour("\T62yO\T65:")
        Mod_NoteDeCalcul.AddligneNoRetour("\B78\N" & Frm_Main.NDC_yU)
        Mod_NoteDeCalcul.AddLigneNDC("\T75" & Frm_Main.NDC_dataunit)
        Mod_NoteDeCalcul.AddligneNoRetour("\T62zO\T65:")
        Mod_NoteDeCalcul.AddligneNoRetour("\B78\N" & Frm_Main.NDC_zU)
        Mod_NoteDeCalcul.AddLigneNDC("\T75" & Frm_Main.NDC_dataunit)
        Mod_NoteDeCalcul.AddligneNoRetour("\T62\Sa\s\T65:")
        Mod_NoteDeCalcul.AddligneNoRetour("\B78\N" & Frm_Main.NDC_AlphaU)
        Mod_NoteDeCalcul.AddLigneNDC("\T75°")

        Mod_NoteDeCalcul.SauteLigneNDC()

        Mod_NoteDeCalcul.AddligneNoRetour("\T16Repère (YGZ)")
        Mod_NoteDeCalcul.AddLigneNDC("\T30:    Repère principal")

        Mod_NoteDeCalcul.SauteLigneNDC()

        Mod_NoteDeCalcul.AddligneNoRetour("\T16G")
        Mod_NoteDeCalcul.AddLigneNDC("\T30:    Centre de gravité")

        Mod_NoteDeCalcul.SauteLigneNDC()

        Mod_NoteDeCalcul.AddligneNoRetour("\T16S")
        Mod_NoteDeCalcul.AddLigneNDC("\T30:    Centre de cisaillement (ou torsion)")

        Mod_NoteDeCalcul.SauteLigneNDC()

        Mod_NoteDeCalcul.AddligneNoRetour("\T16ANPY, ANPZ")
        Mod_NoteDeCalcul.AddLigneNDC("\T30:    Axes neutres plastiques dans (YGZ)")


        '-----------------------------------
        'Tableau des propriétés de section
        '-----------------------------------

        Mod_NoteDeCalcul.SautePageNDC()
        Mod_NoteDeCalcul.SauteLigneNDC()
        Mod_NoteDeCalcul.SauteLigneNDC()

        EditionTableauProprietes()

        '-----------------------------------
        'Maillage de calcul de la section
        '-----------------------------------

        Mod_NoteDeCalcul.SautePageNDC()
        Mod_NoteDeCalcul.AddTitreNdC(1, "Maillage de calcul de la section")
        Mod_NoteDeCalcul.SauteLigneNDC()
        Mod_NoteDeCalcul.SauteLigneNDC()

        Mod_NoteDeCalcul.AddligneNoRetour("\T16  Type de triangles du maillage :")
        Mod_NoteDeCalcul.AddLigneNDC("\T45éléments triangles à " & CStr(Frm_Main.NDC_TypeElem) & " noeuds")
        Mod_NoteDeCalcul.AddligneNoRetour("\T16  Nombre de triangles du maillage :")
        ' The counts go through CInt so they print as whole numbers.
        Mod_NoteDeCalcul.AddLigneNDC("\T45" & CStr(CInt(Frm_Main.NDC_nbtriangles)))
        Mod_NoteDeCalcul.AddligneNoRetour("\T16  Nombre de noeuds du maillage :")
        Mod_NoteDeCalcul.AddligneNoRetour("\T45" & CStr(CInt(Frm_Main.NDC_nbnoeuds)))
        Mod_NoteDeCalcul.AddLigneNDC("   (hors noeuds au milieu des côtés des triangles)")
        Mod_NoteDeCalcul.AddligneNoRetour("\T16  Temps de calcul (ms) :")
        Mod_NoteDeCalcul.AddLigneNDC("\T45" & CStr(Frm_Main.NDC_CPU))
        Mod_NoteDeCalcul.SauteLigneNDC()

        MyNote.AddLigneInRapport("\IMG SECTION 10 90 60 NoCadre trian")

    End Sub

    ''' <summary>
    ''' Column widths 40, 8, 15 and 6 sum to 69, so the centred table starts at CInt(15.5) = 16. A
    ''' property whose index appears as /n/ in indicestitres is a title row; all the others become
    ''' data rows. For example, with indicestitres /0/5/, rows 0 and 5 each close the current table
    ''' and open a new one under a bold heading.
    ''' </summary>
    Private Sub EditionTableauProprietes()

        Dim IProp As Short
        Dim Largeurcol() As Single
        Dim LargeurCumulee As Single
        Dim indmaxcol As Short
        Dim ipos As Short
        Dim Symbol As String
        Dim vunit As String

        ReDim Largeurcol(0 To 3)

        Largeurcol(0) = 40
        Largeurcol(1) = 8
        Largeurcol(2) = 15
        Largeurcol(3) = 6

        LargeurCumulee = LargeurTableau(Largeurcol)

        EnteteMonTableau(Largeurcol, LargeurCumulee, True)

        indmaxcol = 0

        With Frm_Main

            For IProp = 0 To (.nbproperties - 1)

                If InStr(.indicestitres, "/" & CStr(IProp) & "/") = 0 Then

                    Symbol = .propname(IProp)
                    ' Anything from the first asterisk on is dropped, so Iy*2 becomes Iy.
                    If InStr(Symbol, "*") > 0 Then Symbol = Mid(Symbol, 1, InStr(Symbol, "*") - 1)
                    ' The prefix test is case-insensitive. BETAy becomes \Sb\s\-y\= and BETA alone
                    ' becomes \Sb\s, TETA is handled the same way with q, and any other name
                    ' longer than one character turns its tail into a subscript, so Iy becomes
                    ' I\-y\=.
                    If Mid(UCase(Symbol), 1, 4) = "BETA" Then
                        If Len(Symbol) > 4 Then Symbol = "\Sb\s\-" & Mid(Symbol, 5) & "\=" Else Symbol = "\Sb\s"
                    ElseIf Mid(UCase(Symbol), 1, 4) = "TETA" Then
                        If Len(Symbol) > 4 Then Symbol = "\Sq\s\-" & Mid(Symbol, 5) & "\=" Else Symbol = "\Sq\s"
                    ElseIf Len(Symbol) > 1 Then
                        Symbol = Mid(Symbol, 1, 1) & "\-" & Mid(Symbol, 2) & "\="
                    End If

                    vunit = .propunit(IProp)
                    ' A unit of two or more characters ending in a digit gets that digit as an
                    ' exponent, so mm4 becomes mm\+4\=. The units m and cm are left as they are.
                    ipos = Len(vunit)
                    If ipos > 1 Then
                        If IsNumeric(Mid(vunit, ipos, 1)) Then vunit = Mid(vunit, 1, ipos - 1) & "\+" & Mid(vunit, ipos, 1) & "\="
                    End If

                    AddLigneDonneeAMonTableau(Largeurcol, LargeurCumulee, .propdef(IProp), Symbol, "\1" & .propval(IProp) & "\0", vunit)

                Else

                    ' Counts title rows. The first and third titles get two blank lines, the
                    ' second and fourth get a new page, and any later title gets neither.
                    indmaxcol += 1

                    FinTableau()
                    Select Case indmaxcol - 1
                        Case 0
                            SauteLigneNDC()
                            SauteLigneNDC()
                        Case 1
                            SautePageNDC()
                        Case 2
                            SauteLigneNDC()
                            SauteLigneNDC()
                        Case 3
                            SautePageNDC()
                    End Select
                    AddLigneNDC("\T16\G\1  " & .propdef(IProp) & "\0\g")
                    SauteLigneNDC()
                    EnteteMonTableau(Largeurcol, LargeurCumulee, True)

                End If

            Next

            ' Closes the table still open after the last row; one is always open because every
            ' title row starts a new one.
            FinTableau()

        End With

    End Sub

    ''' <summary>
    ''' Widths 20, 8, 10 and 6 sum to 44, so the table starts at (100 - 44) / 2 = 28. A single cell
    ''' spanning the full width sits between data rows.
    ''' </summary>
    Private Sub EditionDunTableau2()

        Dim Largeurcol() As Single
        Dim LargeurCumulee As Single

        ReDim Largeurcol(0 To 3)

        Largeurcol(0) = 20
        Largeurcol(1) = 8
        Largeurcol(2) = 10
        Largeurcol(3) = 6

        LargeurCumulee = LargeurTableau(Largeurcol)

        EnteteMonTableau(Largeurcol, LargeurCumulee, True)

        AddLigneDonneeAMonTableau2(Largeurcol, LargeurCumulee, "Hauteur de la section", "H\-t\=", "300", "mm")
        AddLigneDonneeAMonTableau2(Largeurcol, LargeurCumulee, "Largeur de la semelle", "b\-f\=", "200", "mm")
        AddLigneDonneeAMonTableau2(Largeurcol, LargeurCumulee, "Epaisseur de la semelle", "t\-f\=", "20.1", "mm")

        InitialiseLigne(1, 1.4, LargeurCumulee, True, True, True)
        AddCellule(LargeurCumulee, 5, PositionTexteInCell.Droite, "\GCellule fusionnée\g")

        AddLigneDonneeAMonTableau2(Largeurcol, LargeurCumulee, "Epaisseur de l'âme", "t\-w\=", "8.5", "mm")

        FinTableau()

    End Sub

    Private Sub EnteteMonTableau(ByVal LargCol() As Single, ByVal LargCum As Single, ByVal lCentre As Boolean)

        ' The offset centres the table on a width of 100; without centring it is fixed at 20.
        If lCentre Then AddLigneNDC("\TABLEAU " & CStr(CInt(((100 - LargCum) / 2)))) Else AddLigneNDC("\TABLEAU 20")

        ' Four header cells using the first four widths; LargCol needs at least four entries, and
        ' the data rows reuse the same widths and second arguments.
        InitialiseLigne(4, 1.8, LargCum, True, True, True)

        AddCellule(LargCol(0), 5, PositionTexteInCell.Centre, "\GPropriété\g")
        AddCellule(LargCol(1), 4, PositionTexteInCell.Centre, "\GSymbole\g")
        AddCellule(LargCol(2), 4, PositionTexteInCell.Centre, "\GValeur\g")
        AddCellule(LargCol(3), 4, PositionTexteInCell.Centre, "\GUnité\g")

    End Sub

    Private Sub AddLigneDonneeAMonTableau(ByVal LargCol() As Single, ByVal LargCum As Single, _
                                          ByVal Expl As String, ByVal Symbole As String, _
                                          ByVal Valeur As String, ByVal Unite As String)

        ' Same cell layout as the header, but with a row height of 1.4 instead of 1.8 and the
        ' description column left-aligned.
        InitialiseLigne(4, 1.4, LargCum, False, False, True)

        AddCellule(LargCol(0), 5, PositionTexteInCell.Gauche, Expl)
        AddCellule(LargCol(1), 4, PositionTexteInCell.Centre, Symbole)
        AddCellule(LargCol(2), 4, PositionTexteInCell.Centre, Valeur)
        AddCellule(LargCol(3), 4, PositionTexteInCell.Centre, Unite)

    End Sub

    Private Sub AddLigneDonneeAMonTableau2(ByVal LargCol() As Single, ByVal LargCum As Single, _
                                           ByVal Expl As String, ByVal Symbole As String, _
                                           ByVal Valeur As String, ByVal Unite As String)

        Dim BackColor As Integer

        BackColor = 14

        ' Unlike AddLigneDonneeAMonTableau, the row is initialised with only two arguments and the
        ' first cell is added through AddCelluleFond with 15, while the other cells use 14.
        InitialiseLigne(4, 1.4)

        AddCelluleFond(LargCol(0), 15, PositionTexteInCell.Gauche, Expl)
        AddCellule(LargCol(1), BackColor, PositionTexteInCell.Centre, Symbole)
        AddCellule(LargCol(2), BackColor, PositionTexteInCell.Centre, Valeur)
        AddCellule(LargCol(3), BackColor, PositionTexteInCell.Centre, Unite)

    End Sub

    ''' <summary>
    ''' Sums every width. For example, 40, 8, 15 and 6 give 69; an empty array has upper bound -1,
    ''' so the loop is skipped and 0 is returned.
    ''' </summary>
    Private Function LargeurTableau(ByVal LargCol() As Single) As Single

        Dim Largeur As Single
        Dim iLarg As Integer

        Largeur = 0

        For iLarg = 0 To LargCol.GetUpperBound(0)
            Largeur += LargCol(iLarg)
        Next

        Return Largeur

    End Function

#End Region


#End Region

End Module
