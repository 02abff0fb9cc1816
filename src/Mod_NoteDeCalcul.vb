' Builds a calculation report line by line by sending formatted command strings to MyNote. It
' keeps MyNote.nbLignes as a running page height so that a page break is requested before content
' would pass MAXLIGNEPPAG lines. Titles, table rows, cells and captions each have their own
' prefix, such as \W0, \TI, LTAB, CELL or \L, and captions take their numbers from module
' counters. Caption and cell text comes from the Bloc and ClePos dictionaries, which must already
' hold the keys used. The module also splits text lines into words, shortens file paths for
' display and draws the application logo.
Imports SectionProperties
Module Mod_NoteDeCalcul

    Public Const MAXLIGNEPPAG As Integer = 56 'Nombre Maximum de Lignes dans une Page
    Public Const RAPPORTA4 As Single = 1.4142857F 'Rapport Logueur / Largeur du Format A4
    Public Const HLIGNE As Single = 1.4F            'Hauteur des lignes dans les tableaux de points
    Public Const HLIGNEENTETE As Single = 1.8F      'Hauteur des lignes dans les tableaux d'entete de donnees
    ''' <summary>
    ''' DrawLogoLogiciel takes Substring(0, 1) of this value, so an empty product name would throw
    ''' there.
    ''' </summary>
    Private APPTITLE As String = Application.ProductName
    'Clés de Codes de Strings et leurs Traductions dans un tableau
    Private Bloc As New Dictionary(Of String, String)
    'Clés de Position de texte dans les Cellules d'Entête de Tableaux
    Public ClePos As New Dictionary(Of Mod_NoteDeCalcul.PositionTexteInCell, String)
    'Séparateur décimal courant
    Public SepDecimal As String = Mid(Format(1.1, "0.0"), 2, 1)
    'Numérotation des Figures et Tableaux
    Private IndFigure As Integer = 0
    ''' <summary>
    ''' Both counters are incremented before use, so the first caption of each kind is numbered 1.
    ''' Nothing in this module resets them, so numbering continues across every caption added while
    ''' the program runs.
    ''' </summary>
    Private IndTableau As Integer = 0

    Public Enum PositionTexteInCell
        Centre
        Gauche
        Droite
    End Enum
    ''' <summary>
    ''' Gets the plot parameters from GetParametresAffichage, then shifts the origin by XLeft and
    ''' YTop so the drawing lands at that offset on the sheet. CRed, XpMin and YpMin are returned as
    ''' computed.
    ''' </summary>
    Public Function GetParametresAffichageInSheet(ByVal XLeft As Double, ByVal YTop As Double, ByVal xOri As Double, ByVal yOri As Double, ByVal xLarg As Double, ByVal yHaut As Double, ByVal sWI As Double, ByVal sHI As Double, ByVal Zoom As Double, ByVal ShiftX As Double, ByVal ShiftY As Double) As STR_PLOT
        Dim MyParam As STR_PLOT = GetParametresAffichage(xOri, yOri, xLarg, yHaut, sWI, sHI, Zoom, ShiftX, ShiftY)
        MyParam.uOri += XLeft
        MyParam.vOri += YTop
        Return MyParam
    End Function

    ''' <summary>
    ''' The output line is \L, the position code, the Bloc text for FIGURE, the number and the
    ''' legend. For example, the third call with legend "Axes" ends in " 3 : Axes". The caption adds
    ''' nothing to nbLignes, and a missing FIGURE key makes the Dictionary indexer throw
    ''' KeyNotFoundException.
    ''' </summary>
    Public Sub AddLegendeFigure(ByVal Pos As String, ByVal Legende As String)
        IndFigure += 1
        MyNote.AddLigneInRapport("\L" & Pos & Bloc("FIGURE") & " " & IndFigure & " : " & Legende)
    End Sub
    ''' <summary>
    ''' Same layout as figure captions, using the TABLE text and its own counter.
    ''' </summary>
    Public Sub AddLegendeTableau(ByVal Pos As String, ByVal Legende As String)
        IndTableau += 1
        MyNote.AddLigneInRapport("\L" & Pos & Bloc("TABLE") & " " & IndTableau & " : " & Legende)
    End Sub

    ''' <summary>
    ''' Largeur.ToString follows the current culture, so 1.5 is written "1,5" under a French
    ''' culture. The text comes directly after " :" with no added space, and ClePos must contain
    ''' Position.
    ''' </summary>
    Public Sub AddCellule(ByVal Largeur As Single, ByVal Bordure As Integer, ByVal Position As PositionTexteInCell, ByVal Chaine As String)
        MyNote.AddLigneInRapport("CELL " & Largeur.ToString & " " & Bordure.ToString & " " & ClePos(Position) & " :" & Chaine)
    End Sub
    ''' <summary>
    ''' Writes the same fields as AddCellule under the CELF command word.
    ''' </summary>
    Public Sub AddCelluleFond(ByVal Largeur As Single, ByVal Bordure As Integer, ByVal Position As PositionTexteInCell, ByVal Chaine As String)
        MyNote.AddLigneInRapport("CELF " & Largeur.ToString & " " & Bordure.ToString & " " & ClePos(Position) & " :" & Chaine)
    End Sub
    ''' <summary>
    ''' Starts a row of NombreCellules cells and adds its height to nbLignes in text-line units, so
    ''' HLIGNE counts 1.4 lines. It never requests a page break itself.
    ''' </summary>
    Public Sub InitialiseLigne(ByVal NombreCellules As Integer, ByVal hLigne As Single)
        MyNote.AddLigneInRapport("LTAB " & _
                NombreCellules.ToString & " " & hLigne.ToString)
        MyNote.nbLignes += hLigne
    End Sub

    ''' <summary>
    ''' The optional flags are appended in the fixed order FOND, BSUP, BINF. The width is rounded to
    ''' a whole number by Format(Largeur, "0"), so 120.6 gives L=121.
    ''' </summary>
    Public Sub InitialiseLigne(ByVal NombreCellules As Integer, ByVal hLigne As Single, ByVal Largeur As Single, ByVal lFond As Boolean, ByVal lSup As Boolean, ByVal lInf As Boolean)
        Dim tempString As String = ""
        If lFond Then tempString &= " FOND"
        If lSup Then tempString &= " BSUP"
        If lInf Then tempString &= " BINF"
        MyNote.AddLigneInRapport("LTAB " & _
                NombreCellules.ToString & " " & hLigne.ToString & " L=" & Format(Largeur, "0") & tempString)
        MyNote.nbLignes += hLigne
    End Sub


    Public Sub SautePageNDC()
        MyNote.SautePage()
    End Sub

    ''' <summary>
    ''' nbLignes is advanced before the test, and NbMiniLignes reserves room for lines that must
    ''' stay on the same page. With nbLignes at 50 and NbMiniLignes at 7, the count becomes 51, and
    ''' 51 + 7 = 58 &gt; 56 forces a break before the line is written.
    ''' </summary>
    Public Sub AddLigneNDC(ByVal Ligne As String, ByVal NbMiniLignes As Integer)
        MyNote.nbLignes += 1
        If MyNote.nbLignes + NbMiniLignes > MAXLIGNEPPAG Then
            SautePageNDC()
        End If
        MyNote.AddLigneInRapport(Ligne)
    End Sub

    Public Sub AddLigneNDC(ByVal Ligne As String)
        MyNote.nbLignes += 1
        If MyNote.nbLignes > MAXLIGNEPPAG Then
            SautePageNDC()
        End If
        MyNote.AddLigneInRapport(Ligne)
    End Sub

    ''' <summary>
    ''' Appends the \NOS marker and leaves nbLignes unchanged, so the line adds no height to the
    ''' page count.
    ''' </summary>
    Public Sub AddligneNoRetour(ByVal Ligne As String)
        MyNote.AddLigneInRapport(Ligne & "\NOS")
    End Sub

    Public Sub SauteLigneNDC()
        MyNote.SauteLigne()
    End Sub
    'Niveau = 1 (Principal) à 4 (Secondaire)
    Public Sub AddTitreNdC(ByVal Niveau As Integer, ByVal Titre As String)
        ' The counted height is 2 + 1/Niveau, so level 1 counts 3 lines, level 2 counts 2.5 and
        ' level 4 counts 2.25. A Niveau of 0 would make the floating division give infinity.
        MyNote.SauteLigne()
        MyNote.AddLigneInRapport("\W0" & Niveau & Titre)
        MyNote.nbLignes += 2 + CSng(1 / Niveau)
    End Sub

    ''' <summary>
    ''' Tests the title height plus NbMiniLignes before writing, so the title moves to a new page
    ''' when the lines meant to follow it would not fit.
    ''' </summary>
    Public Sub AddTitreNdC(ByVal Niveau As Integer, ByVal Titre As String, ByVal NbMiniLignes As Integer)
        MyNote.SauteLigne()
        If MyNote.nbLignes + NbMiniLignes + 2 + CSng(1 / Niveau) > MAXLIGNEPPAG Then
            SautePageNDC()
        End If
        MyNote.AddLigneInRapport("\W0" & Niveau & Titre)
        MyNote.nbLignes += 2 + CSng(1 / Niveau)
    End Sub

    ''' <summary>
    ''' With lNoSaut, the title gets the \NOS prefix and counts as a single line instead of the
    ''' usual 2 + 1/Niveau.
    ''' </summary>
    Public Sub AddTitreNdC(ByVal Niveau As Integer, ByVal Titre As String, ByVal lNoSaut As Boolean)
        MyNote.SauteLigne()
        If lNoSaut Then
            MyNote.AddLigneInRapport("\NOS\W0" & Niveau & Titre)
            MyNote.nbLignes += 1
        Else
            MyNote.AddLigneInRapport("\W0" & Niveau & Titre)
            MyNote.nbLignes += 2 + CSng(1 / Niveau)
        End If
    End Sub

    ''' <summary>
    ''' Writes only the end-of-table marker and does not change nbLignes.
    ''' </summary>
    Public Sub FinTableau()
        MyNote.AddLigneInRapport("\ETA")
    End Sub

    'Niveau = 1 (Principal) à 3 (Secondaire)
    Public Sub AddTitreDoc(ByVal Niveau As Integer, ByVal Titre As String)
        ' The counted height is 2 * (2 - Niveau): 2 lines for level 1, none for level 2 and minus
        ' 2 for level 3. A title written while NombrePages is 1 sets lPageGarde.
        MyNote.SauteLigne()
        MyNote.AddLigneInRapport("\TI" & Niveau & Titre)
        MyNote.nbLignes += 2 * (2 - Niveau)
        If MyNote.NombrePages = 1 Then MyNote.lPageGarde = True
    End Sub

    '--------------------------------------------------------------------------------------------------
    'Définit un tableau Words constitué des Mots de la Ligne passée en argument
    '--------------------------------------------------------------------------------------------------
    Public SEPARATEURS_1 As String() = {" ", "=", ";"}
    ''' <summary>
    ''' Splits Line at every single character that appears in Separateurs, so runs of separators
    ''' give no empty words. Words are stored from index 1 by AddWord. For "A = 3;" with
    ''' SEPARATEURS_1, the result is Words(1) = "A", Words(2) = "3" and nbWords = 2. A line with no
    ''' words leaves nbWords at 0 and Words as passed in, and an empty Separateurs array throws at
    ''' index 0.
    ''' </summary>
    Public Sub DecomposeLine(ByVal Line As String, ByRef Separateurs As String(), ByRef Words As String(), ByRef nbWords As Integer)
        Dim iLoop As Integer
        Dim IndFirst As Integer = 0
        Dim nbLetters As Integer = 0
        nbWords = 0
        For i As Integer = 0 To Line.Length - 1
            Dim onechar As String = Line.Substring(i, 1)
            ' Index 0 is tested here and again by the loop, which starts at -1 and stops at the
            ' first match.
            Dim lEndWord As Boolean = (onechar = Separateurs(0))
            iLoop = -1
            While iLoop < Separateurs.GetUpperBound(0) And Not lEndWord
                iLoop += 1
                lEndWord = (onechar = Separateurs(iLoop))
            End While
            If lEndWord Then
                'Le caractère est un caractère séparateur (Fin de mot trouvée)
                If nbLetters > 0 Then
                    AddWord(Line.Substring(IndFirst, nbLetters), Words, nbWords)
                    nbLetters = 0
                End If
                IndFirst = i + 1
            Else
                'Le caractère est un caractère de lettre/chiffre
                nbLetters += 1
            End If
        Next
        'La ligne ne se terminait pas par un séparateur
        If nbLetters > 0 Then
            AddWord(Line.Substring(IndFirst, nbLetters), Words, nbWords)
        End If
    End Sub

    '--------------------------------------------------------------------------------------------------
    'AJOUTE UN NOUVEAU MOT À LA SUITE DES MOTS COMPOSANT UNE LIGNE 
    '--------------------------------------------------------------------------------------------------
    Public Sub AddWord(ByVal NewWord As String, ByRef Words As String(), ByRef nbWords As Integer)
        ' The first word recreates Words with bounds 0 to 1, discarding what it held. Later words
        ' grow it by one with ReDim Preserve, so index 0 stays Nothing and nbWords equals the
        ' upper bound.
        If nbWords = 0 Then
            nbWords = 1
            ReDim Words(1)
            Words(1) = NewWord
        Else
            nbWords += 1
            ReDim Preserve Words(0 To nbWords)
            Words(nbWords) = NewWord
        End If
    End Sub

    'Réduit un nom de fichier en Tête de Chaîne contenant les ".." ou "...." usuels
    Public Sub ReduitNomFichier(ByRef NomFichier As String, ByRef lReduction As Boolean)
        ' Each call replaces one more folder level after the three-character drive prefix with
        ' "..". "C:\Prog\Data\f.txt" becomes "C:\..\Data\f.txt", and a second call gives
        ' "C:\..\f.txt". When no backslash follows the prefix, lReduction stays False and the name
        ' is unchanged. Names shorter than three characters make Substring throw.
        lReduction = False
        Dim NomReduit As String
        NomReduit = NomFichier.Substring(0, 3) 'Lecteur
        Dim iPos1, iPos2 As Integer
        iPos1 = NomFichier.Substring(3).IndexOf("\")
        If iPos1 >= 0 Then
            lReduction = True
            If NomFichier.Substring(3, 2) = ".." Then
                iPos2 = NomFichier.Substring(4 + iPos1).IndexOf("\")
                NomReduit = NomFichier.Substring(0, 3 + iPos1) & NomFichier.Substring(iPos2 + iPos1 + 4)
            Else
                NomReduit &= ".." & NomFichier.Substring(iPos1 + 3)
            End If
            NomFichier = NomReduit
        End If
    End Sub

    'dessine LOGO.LOGICIEL
    Public Sub DrawLogoLogiciel(ByVal MyGr As Graphics, _
                                ByVal VersionLogiciel As String, ByVal lOmbre As Boolean, _
                                ByVal TailleT As Integer, ByVal TailleV As Integer, _
                                ByVal xPos As Single, ByVal yPos As Single, _
                                ByVal HAlign As HorizontalAlignment)

        ' Draws the title with its first letter in dark orange and the rest in dark gray. The rest
        ' is pulled left by 0.45 of the width of "x" so the two parts close up. The version goes
        ' below, at yPos + 1 + title height + a quarter of the version "x" height. Each string is
        ' placed from its own measured width, so with Center both are centred on xPos.
        Dim hTitreApp As Single
        Dim vOff As Single

        Dim MyOrange As New SolidBrush(Drawing.Color.DarkOrange)
        Dim MyGray As New SolidBrush(Drawing.Color.DarkGray)

        Dim MyBrushV As New SolidBrush(Drawing.Color.DarkGray)

        Dim MyTitreApp As String = APPTITLE

        Dim MyCourier As New Font("Arial", TailleT, FontStyle.Bold Or FontStyle.Italic)
        Dim MyArialV As New Font("Arial", TailleV, FontStyle.Bold Or FontStyle.Italic)

        Dim wCar0 As Single = MyGr.MeasureString(MyTitreApp.Substring(0, 1), MyCourier).Width
        hTitreApp = MyGr.MeasureString(MyTitreApp, MyCourier).Height
        Dim rDecal As Single = MyGr.MeasureString("x", MyCourier).Width * 0.45F
        vOff = MyGr.MeasureString("x", MyArialV).Height * 0.25F
        Dim rshift As Single = MyGr.MeasureString(MyTitreApp, MyCourier).Width

        'Calcul de Xpos avec le mode d'Alignement
        Dim xx As Single = Nothing

        Select Case HAlign

            Case HorizontalAlignment.Center
                xx = xPos - rshift / 2

            Case HorizontalAlignment.Left
                xx = xPos

            Case HorizontalAlignment.Right
                xx = xPos - rshift

        End Select

        ' The light gray shadow is drawn first and 1 unit down and to the right, so the coloured
        ' text drawn next covers it.
        If lOmbre Then
            MyGr.DrawString(MyTitreApp.Substring(0, 1), MyCourier, Brushes.LightGray, xx + 1, yPos + 1)
            MyGr.DrawString(MyTitreApp.Substring(1), MyCourier, Brushes.LightGray, xx + wCar0 - rDecal + 1, yPos + 1)
        End If

        MyGr.DrawString(MyTitreApp.Substring(0, 1), MyCourier, MyOrange, xx, yPos)
        MyGr.DrawString(MyTitreApp.Substring(1), MyCourier, MyGray, xx + wCar0 - rDecal, yPos)

        Dim y As Single = yPos + 1 + hTitreApp + vOff

        'Dimensions de la Version
        rshift = MyGr.MeasureString(VersionLogiciel, MyArialV).Width

        'Calcul de Xpos avec le mode d'Alignement
        Select Case HAlign

            Case HorizontalAlignment.Center
                xx = xPos - rshift / 2

            Case HorizontalAlignment.Left
                xx = xPos

            Case HorizontalAlignment.Right
                xx = xPos - rshift

        End Select

        If lOmbre Then
            MyGr.DrawString(VersionLogiciel, MyArialV, Brushes.LightGray, xx + 1, y + 1)
        End If

        MyGr.DrawString(VersionLogiciel, MyArialV, MyBrushV, xx, y)

        ' Only the brushes and fonts created in this method are disposed. Brushes.LightGray is a
        ' shared system brush and is left alone.
        MyOrange.Dispose()
        MyGray.Dispose()
        MyBrushV.Dispose()
        MyCourier.Dispose()
        MyArialV.Dispose()

    End Sub

    Public Structure StrucIndentification
        Public Utilisateur As String
        Public Societe As String
        Public Projet As String
        Public Section As String
        Public Comment As String
        'Nom du fichier d'identification
        Public FileName As String
    End Structure

End Module
