''' <summary>
''' Note de calcul : lignes de balisage rangées page par page, comme les modules Mod_NoteDeCalcul
''' les découpent, et leur mise en page sur une feuille A4 portrait (DessinePage).
''' </summary>
Public Class Cls_Rapport
    Implements IDisposable

    'Feuille A4 (mm) : largeur, marges gauche et droite, largeur du texte
    Private Const LARGEURA4 As Single = 210
    Private Const MARGELATERALE As Single = 20
    Private Const LARGEURTEXTE As Single = LARGEURA4 - 2 * MARGELATERALE
    'Retrait du texte dans une cellule de tableau (mm)
    Private Const MARGECELLULE As Single = 1
    'Lettres de la police Symbol et caractères grecs qu'elles donnent
    Private Const LATIN As String = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ"
    Private Const GREC As String = "αβχδεφγηιϕκλμνοπθρστυϖωξψζΑΒΧΔΕΦΓΗΙϑΚΛΜΝΟΠΘΡΣΤΥςΩΞΨΖ"

    Private ReadOnly pages As New List(Of List(Of String))
    Private ReadOnly etiquettes(4, 1) As String
    'Ligne \TABLEAU et première rangée (entête) du tableau en cours : elles sont reprises en haut
    'de la page suivante quand une rangée du tableau ne tient plus dans la page
    Private ReadOnly TableauEnCours As New List(Of String)
    Private lEnteteTableau As Boolean
    Private hEnteteTableau As Single
    'Dessins de section déjà faits (cotat, axecg, trian)
    Private ReadOnly Images As New Dictionary(Of String, Bitmap)

    Public Police As String
    Public Interligne As Single
    Public MargeHaut, MargeBas As Integer   'en cm
    Public nbLignes As Single
    Public lPageGarde As Boolean
    Public EntetePrincipal As String = ""
    Public EnteteSecond As String = ""

    'Tracé en cours : surface, coin de la feuille et unités de la surface par mm
    Private Gr As Graphics
    Private Origine As PointF
    Private Echelle As Single

    'Style courant du texte balisé
    Private Structure StyleTexte
        Public Style As FontStyle
        Public Symbole As Boolean
        Public Decalage As Integer      '-1 indice, 1 exposant
        Public Couleur As Boolean
    End Structure

    Private Shared ReadOnly Typo As New StringFormat(StringFormat.GenericTypographic) With {
        .FormatFlags = StringFormat.GenericTypographic.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces}

    Public Sub New(ByVal Police As String, ByVal Interligne As Single, ByVal MargeHaut As Integer, ByVal MargeBas As Integer)
        Me.Police = Police
        Me.Interligne = Interligne
        Me.MargeHaut = MargeHaut
        Me.MargeBas = MargeBas
        'Mots d'alignement des cellules (CELL / CELF)
        ClePos(PositionTexteInCell.Centre) = "Centre"
        ClePos(PositionTexteInCell.Gauche) = "Gauche"
        ClePos(PositionTexteInCell.Droite) = "Droite"
        Clear()
    End Sub

    Public ReadOnly Property NombrePages As Integer
        Get
            Return pages.Count
        End Get
    End Property

    ''' <summary>
    ''' Lignes de balisage de la page NumPage (de 1 à NombrePages).
    ''' </summary>
    Public ReadOnly Property Page(ByVal NumPage As Integer) As List(Of String)
        Get
            Return pages(NumPage - 1)
        End Get
    End Property

    Public Property EtiquetteLigne(ByVal i As Integer, ByVal j As Integer) As String
        Get
            Return etiquettes(i, j)
        End Get
        Set(value As String)
            etiquettes(i, j) = value
        End Set
    End Property

    Public Sub Clear()
        pages.Clear()
        nbLignes = 0
        lPageGarde = False
        TableauEnCours.Clear()
        lEnteteTableau = False
        For Each Image As Bitmap In Images.Values
            Image.Dispose()
        Next
        Images.Clear()
    End Sub

    ''' <summary>
    ''' Les appelants comptent les lignes, sauf la hauteur des images (\IMG), comptée ici, et ne
    ''' testent pas la fin de page avant une rangée de tableau (LTAB) : une rangée qui ne tient plus
    ''' passe à la page suivante, où le tableau reprend avec sa ligne \TABLEAU et son entête.
    ''' </summary>
    Public Sub AddLigneInRapport(ByVal Ligne As String)
        If pages.Count = 0 Then pages.Add(New List(Of String))
        Dim Mots() As String = Nothing
        Dim nbMots As Integer
        DecomposeLine(Ligne, SEPARATEURS_1, Mots, nbMots)
        If Ligne.StartsWith("\IMG") Then
            'Hauteur de l'image en % de la hauteur de texte de la page
            Dim hImage As Single = CSng(Mots(5)) * MAXLIGNEPPAG / 100
            If nbLignes + hImage > MAXLIGNEPPAG Then SautePage()
            nbLignes += hImage
        ElseIf Ligne.StartsWith("\TABLEAU") Then
            TableauEnCours.Clear()
            lEnteteTableau = True
            hEnteteTableau = 0
        ElseIf Ligne.StartsWith("LTAB") Then
            If nbLignes + CSng(Mots(3)) > MAXLIGNEPPAG Then
                SautePage()
                pages(pages.Count - 1).AddRange(TableauEnCours)
                If TableauEnCours.Count > 0 Then nbLignes = 1 + hEnteteTableau
            End If
            If hEnteteTableau > 0 Then lEnteteTableau = False Else hEnteteTableau = CSng(Mots(3))
        ElseIf Ligne = "\ETA" Then
            TableauEnCours.Clear()
            lEnteteTableau = False
        End If
        If lEnteteTableau Then TableauEnCours.Add(Ligne)
        pages(pages.Count - 1).Add(Ligne)
    End Sub

    Public Sub SauteLigne()
        AddLigneInRapport("")
        nbLignes += 1
    End Sub

    Public Sub SautePage()
        pages.Add(New List(Of String))
        nbLignes = 0
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clear()
    End Sub

#Region "Mise en page"

    'Hauteur d'une ligne (mm) : le texte entre les marges haute et basse compte MAXLIGNEPPAG lignes
    Private ReadOnly Property hUnite As Single
        Get
            Return (LARGEURA4 * RAPPORTA4 - 10 * (MargeHaut + MargeBas)) / MAXLIGNEPPAG
        End Get
    End Property

    ''' <summary>
    ''' Dessine la page NumPage dans la plus grande feuille A4 portrait que contient Feuille (en unités
    ''' de Graph) : entête (sauf sur la page de garde, qui a le cartouche d'identification), lignes de
    ''' la page et pied de page.
    ''' </summary>
    Public Sub DessinePage(ByVal Graph As Graphics, ByVal NumPage As Integer, ByVal Feuille As RectangleF)
        Gr = Graph
        Echelle = Math.Min(Feuille.Width / LARGEURA4, Feuille.Height / (LARGEURA4 * RAPPORTA4))
        Origine = New PointF(Feuille.X + (Feuille.Width - Echelle * LARGEURA4) / 2, Feuille.Y + (Feuille.Height - Echelle * LARGEURA4 * RAPPORTA4) / 2)
        Gr.FillRectangle(Brushes.White, Zone(0, 0, LARGEURA4, LARGEURA4 * RAPPORTA4))
        Dim Taille As Single = hUnite / Interligne
        Dim yBas As Single = LARGEURA4 * RAPPORTA4 - 10 * MargeBas
        Using Plume As New Pen(Color.Black, 0.2F * Echelle)
            If NumPage = 1 And lPageGarde Then
                'Cartouche d'identification en bas de la page de garde
                Dim Cartouche As New List(Of String) From {"\TABLEAU 16"}
                For i As Integer = 0 To 4
                    Cartouche.Add("LTAB 2 " & HLIGNE.ToString & " L=69")
                    Cartouche.Add("CELF 20 " & Bordures.Tous & " " & ClePos(PositionTexteInCell.Gauche) & " :\G" & etiquettes(i, 0) & "\g")
                    Cartouche.Add("CELL 49 " & Bordures.Tous & " " & ClePos(PositionTexteInCell.Gauche) & " :" & etiquettes(i, 1))
                Next
                DessineLignes(Cartouche, yBas - (1 + 5 * HLIGNE) * hUnite)
            Else
                EcritLigne("\G" & EntetePrincipal, MARGELATERALE, 10 * MargeHaut - 4 * hUnite, hUnite, Taille)
                EcritLigne(EnteteSecond, MARGELATERALE, 10 * MargeHaut - 3 * hUnite, hUnite, Taille)
                Trait(Plume, MARGELATERALE, 10 * MargeHaut - 1.5F * hUnite, LARGEURA4 - MARGELATERALE, 10 * MargeHaut - 1.5F * hUnite)
            End If
            Trait(Plume, MARGELATERALE, yBas + 1.5F * hUnite, LARGEURA4 - MARGELATERALE, yBas + 1.5F * hUnite)
        End Using
        EcritLigne(APPTITLE & "\C50Page " & NumPage & " / " & NombrePages, MARGELATERALE, yBas + 2 * hUnite, hUnite, Taille)
        DessineLignes(pages(NumPage - 1), 10 * MargeHaut)
    End Sub

    ''' <summary>
    ''' Dessine les lignes de balisage à partir de y (mm), chacune avec la hauteur que les modules
    ''' Mod_NoteDeCalcul lui comptent (en lignes de hUnite). Une ligne finie par \NOS laisse la
    ''' suivante continuer sur la même ligne imprimée.
    ''' </summary>
    Private Sub DessineLignes(ByVal Lignes As List(Of String), ByVal y As Single)
        Dim Taille As Single = hUnite / Interligne
        Dim xSuite As Single = MARGELATERALE
        Dim xTableau, xCellule, yRangee, hRangee As Single
        Dim Mots() As String = Nothing
        Dim nbMots As Integer
        For Each Ligne As String In Lignes
            Dim lNoSaut As Boolean = Ligne.EndsWith("\NOS")
            If lNoSaut Then Ligne = Ligne.Substring(0, Ligne.Length - 4)
            Dim x As Single = xSuite
            xSuite = MARGELATERALE
            Dim h As Single = 1
            Dim Style As New StyleTexte With {.Style = FontStyle.Bold}
            DecomposeLine(Ligne, SEPARATEURS_1, Mots, nbMots)
            If Ligne.StartsWith("\NOS\W0") Then
                'Titre sans les lignes d'espacement
                Ecrit(Ligne.Substring(8), MARGELATERALE, y + (hUnite - Taille * 1.15F) / 2, Taille, Style, True)
            ElseIf Ligne.StartsWith("\TI") Then
                'Titre du document (niveau 0 : titre, 1 : sous-titre), centré
                Dim Niveau As Integer = CInt(Val(Ligne.Substring(3, 1)))
                Dim TailleTitre As Single = Taille * (2.4F - 0.8F * Niveau)
                Dim Copie As StyleTexte = Style
                Dim Largeur As Single = Ecrit(Ligne.Substring(4), 0, 0, TailleTitre, Copie, False)
                h = 2 * (2 - Niveau)
                Ecrit(Ligne.Substring(4), (LARGEURA4 - Largeur) / 2, y + (h * hUnite - TailleTitre * 1.15F) / 2, TailleTitre, Style, True)
            ElseIf Ligne.StartsWith("\W0") Then
                'Titre de niveau 1 (principal, souligné d'un trait) à 4
                Dim Niveau As Integer = CInt(Val(Ligne.Substring(3, 1)))
                Dim TailleTitre As Single = Taille * (1 + 0.4F / Niveau)
                h = 2 + 1 / Niveau
                Ecrit(Ligne.Substring(4), MARGELATERALE, y + (h * hUnite - TailleTitre * 1.15F) / 2, TailleTitre, Style, True)
                If Niveau = 1 Then
                    Using Plume As New Pen(Color.Black, 0.3F * Echelle)
                        Trait(Plume, MARGELATERALE, y + (h - 0.5F) * hUnite, LARGEURA4 - MARGELATERALE, y + (h - 0.5F) * hUnite)
                    End Using
                End If
            ElseIf Ligne.StartsWith("\IMG") Then
                '\IMG SECTION x l h [NoCadre] quoi : x et l en % de la largeur de texte, h en % de sa hauteur
                h = CSng(Mots(5)) * MAXLIGNEPPAG / 100
                Dim Cadre As New RectangleF(MARGELATERALE + CSng(Mots(3)) * LARGEURTEXTE / 100, y, CSng(Mots(4)) * LARGEURTEXTE / 100, h * hUnite)
                If Not Images.ContainsKey(Mots(nbMots)) Then
                    'Image à 96 points par pouce, comme l'écran pour lequel le dessin est fait
                    Images(Mots(nbMots)) = DessinSection(Mots(nbMots), CInt(Cadre.Width / 25.4F * 96), CInt(Cadre.Height / 25.4F * 96))
                End If
                Cadre = Zone(Cadre.X, Cadre.Y, Cadre.Width, Cadre.Height)
                Gr.DrawImage(Images(Mots(nbMots)), Cadre)
                If Mots(6) <> "NoCadre" Then Gr.DrawRectangle(Pens.Black, Cadre.X, Cadre.Y, Cadre.Width, Cadre.Height)
            ElseIf Ligne.StartsWith("\TABLEAU") Then
                'Début de tableau, décalé de x % de la largeur de texte
                xTableau = MARGELATERALE + CSng(Mots(2)) * LARGEURTEXTE / 100
            ElseIf Ligne.StartsWith("LTAB") Then
                'Rangée : LTAB n h [L=largeur] [FOND] [BSUP] [BINF]
                h = CSng(Mots(3))
                xCellule = xTableau
                yRangee = y
                hRangee = h * hUnite
                Dim Largeur As Single = 0
                If nbMots >= 5 AndAlso Mots(4) = "L" Then Largeur = CSng(Mots(5)) * LARGEURTEXTE / 100
                If Array.IndexOf(Mots, "FOND") > 0 Then Gr.FillRectangle(Brushes.Gainsboro, Zone(xTableau, y, Largeur, hRangee))
                Using Plume As New Pen(Color.Black, 0.2F * Echelle)
                    If Array.IndexOf(Mots, "BSUP") > 0 Then Trait(Plume, xTableau, y, xTableau + Largeur, y)
                    If Array.IndexOf(Mots, "BINF") > 0 Then Trait(Plume, xTableau, y + hRangee, xTableau + Largeur, y + hRangee)
                End Using
            ElseIf Ligne.StartsWith("CELL") Or Ligne.StartsWith("CELF") Then
                xCellule += DessineCellule(Ligne, xCellule, yRangee, hRangee, Taille)
                h = 0
            ElseIf Ligne = "\ETA" Then
                h = 0
            Else
                Dim xFin As Single = EcritLigne(Ligne, x, y, hUnite, Taille)
                If lNoSaut Then xSuite = xFin
            End If
            If Not lNoSaut Then y += h * hUnite
        Next
    End Sub

    ''' <summary>
    ''' Cellule "CELL largeur bordures position :texte" (CELF : fond grisé) de la rangée en cours ;
    ''' largeur en % de la largeur de texte, bordures selon Bordures, position selon ClePos. Un texte
    ''' trop large est réduit à la largeur de la cellule. Retourne la largeur de la cellule (mm).
    ''' </summary>
    Private Function DessineCellule(ByVal Ligne As String, ByVal x As Single, ByVal y As Single, ByVal h As Single, ByVal Taille As Single) As Single
        Dim Mots() As String = Nothing
        Dim nbMots As Integer
        Dim iTexte As Integer = Ligne.IndexOf(":")
        DecomposeLine(Ligne.Substring(0, iTexte), SEPARATEURS_1, Mots, nbMots)
        Dim Texte As String = Ligne.Substring(iTexte + 1)
        Dim Largeur As Single = CSng(Mots(2)) * LARGEURTEXTE / 100
        Dim Bords As Integer = CInt(Mots(3))
        If Mots(1) = "CELF" Then Gr.FillRectangle(Brushes.Gainsboro, Zone(x, y, Largeur, h))
        Using Plume As New Pen(Color.Black, 0.2F * Echelle)
            If (Bords And Bordures.Gauche) <> 0 Then Trait(Plume, x, y, x, y + h)
            If (Bords And Bordures.Haut) <> 0 Then Trait(Plume, x, y, x + Largeur, y)
            If (Bords And Bordures.Droite) <> 0 Then Trait(Plume, x + Largeur, y, x + Largeur, y + h)
            If (Bords And Bordures.Bas) <> 0 Then Trait(Plume, x, y + h, x + Largeur, y + h)
        End Using
        Dim Style As New StyleTexte
        Dim Copie As StyleTexte = Style
        Dim wTexte As Single = Ecrit(Texte, 0, 0, Taille, Copie, False)
        If wTexte > Largeur - 2 * MARGECELLULE Then
            Taille *= (Largeur - 2 * MARGECELLULE) / wTexte
            wTexte = Largeur - 2 * MARGECELLULE
        End If
        Dim xTexte As Single = x + (Largeur - wTexte) / 2
        If Mots(4) = ClePos(PositionTexteInCell.Gauche) Then xTexte = x + MARGECELLULE
        If Mots(4) = ClePos(PositionTexteInCell.Droite) Then xTexte = x + Largeur - MARGECELLULE - wTexte
        Ecrit(Texte, xTexte, y + (h - Taille * 1.15F) / 2, Taille, Style, True)
        Return Largeur
    End Function

    ''' <summary>
    ''' Écrit une ligne de texte balisé dans la bande [y, y + hBande] à partir de x (mm). Les
    ''' tabulations sont en % de la largeur de texte : \Tnn aligne à gauche (une tabulation déjà
    ''' dépassée laisse une espace), \Bnn à droite, ou sur le séparateur décimal d'un nombre marqué
    ''' \N, \Cnn centre. Retourne la fin du texte (mm).
    ''' </summary>
    Private Function EcritLigne(ByVal Texte As String, ByVal x As Single, ByVal y As Single, ByVal hBande As Single, ByVal Taille As Single) As Single
        Dim Morceaux() As String = Text.RegularExpressions.Regex.Split(Texte, "(\\[TBC]\d\d)")
        Dim Style As New StyleTexte
        Dim Tabulation As String = ""
        For i As Integer = 0 To Morceaux.Length - 1
            If i Mod 2 = 1 Then
                Tabulation = Morceaux(i)
                Continue For
            End If
            Dim Copie As StyleTexte = Style
            Dim Largeur As Single = Ecrit(Morceaux(i), 0, 0, Taille, Copie, False)
            If Tabulation <> "" Then
                Dim Position As Single = MARGELATERALE + CSng(Tabulation.Substring(2)) * LARGEURTEXTE / 100
                Select Case Tabulation.Substring(1, 1)
                    Case "T"
                        x = If(x > Position, x + Taille / 3, Position)
                    Case "B"
                        Dim iDecimal As Integer = Morceaux(i).IndexOf(SepDecimal)
                        Copie = Style
                        If Morceaux(i).Contains("\N") And iDecimal > 0 Then Largeur = Ecrit(Morceaux(i).Substring(0, iDecimal), 0, 0, Taille, Copie, False)
                        x = Position - Largeur
                    Case "C"
                        x = Position - Largeur / 2
                End Select
            End If
            x += Ecrit(Morceaux(i), x, y + (hBande - Taille * 1.15F) / 2, Taille, Style, True)
        Next
        Return x
    End Function

    ''' <summary>
    ''' Écrit (lDessine) ou mesure seulement un texte balisé sans tabulation, le haut des lettres à
    ''' yHaut (mm) ; Style suit les codes rencontrés : \G \g gras, \I \i italique, \U \u souligné,
    ''' \S \s police Symbol, \- indice, \+ exposant, \= retour à la normale, \1 \0 valeur en couleur,
    ''' \N nombre. Retourne la largeur du texte (mm).
    ''' </summary>
    Private Function Ecrit(ByVal Texte As String, ByVal x As Single, ByVal yHaut As Single, ByVal Taille As Single, ByRef Style As StyleTexte, ByVal lDessine As Boolean) As Single
        Dim Largeur As Single = 0
        Dim i As Integer = 0
        Do
            Dim j As Integer = Texte.IndexOf("\", i)
            If j < 0 Or j = Texte.Length - 1 Then j = Texte.Length
            If j > i Then Largeur += EcritMorceau(Texte.Substring(i, j - i), x + Largeur, yHaut, Taille, Style, lDessine)
            If j >= Texte.Length Then Exit Do
            Select Case Texte.Substring(j + 1, 1)
                Case "G" : Style.Style = Style.Style Or FontStyle.Bold
                Case "g" : Style.Style = Style.Style And Not FontStyle.Bold
                Case "I" : Style.Style = Style.Style Or FontStyle.Italic
                Case "i" : Style.Style = Style.Style And Not FontStyle.Italic
                Case "U" : Style.Style = Style.Style Or FontStyle.Underline
                Case "u" : Style.Style = Style.Style And Not FontStyle.Underline
                Case "S" : Style.Symbole = True
                Case "s" : Style.Symbole = False
                Case "-" : Style.Decalage = -1
                Case "+" : Style.Decalage = 1
                Case "=" : Style.Decalage = 0
                Case "1" : Style.Couleur = True
                Case "0" : Style.Couleur = False
                Case "N"
                Case Else : Largeur += EcritMorceau(Texte.Substring(j, 2), x + Largeur, yHaut, Taille, Style, lDessine)
            End Select
            i = j + 2
        Loop
        Return Largeur
    End Function

    Private Function EcritMorceau(ByVal Texte As String, ByVal x As Single, ByVal yHaut As Single, ByVal Taille As Single, ByVal Style As StyleTexte, ByVal lDessine As Boolean) As Single
        If Style.Symbole Then
            Dim Lettres() As Char = Texte.ToCharArray
            For i As Integer = 0 To Lettres.Length - 1
                If LATIN.IndexOf(Lettres(i)) >= 0 Then Lettres(i) = GREC(LATIN.IndexOf(Lettres(i)))
            Next
            Texte = New String(Lettres)
        End If
        If Style.Decalage <> 0 Then
            yHaut += If(Style.Decalage < 0, 0.45F, -0.1F) * Taille
            Taille *= 0.7F
        End If
        Using Fonte As New Font(Police, Taille * Echelle, Style.Style, GraphicsUnit.World)
            If lDessine Then
                Using Pinceau As New SolidBrush(If(Style.Couleur, Color.DarkBlue, Color.Black))
                    Gr.DrawString(Texte, Fonte, Pinceau, Origine.X + x * Echelle, Origine.Y + yHaut * Echelle, Typo)
                End Using
            End If
            Return Gr.MeasureString(Texte, Fonte, PointF.Empty, Typo).Width / Echelle
        End Using
    End Function

    ''' <summary>
    ''' Dessin de la section des résultats de Frm_Main par les routines Convert_* et Draw_Drawing,
    ''' cadré sur le maillage, dans une image de sWI x sHI pixels : cotat = contour et cotes, axecg =
    ''' contour, repères, G, S et axes neutres plastiques, trian = maillage des résultats (NDC_Mesh).
    ''' </summary>
    Private Function DessinSection(ByVal Quoi As String, ByVal sWI As Integer, ByVal sHI As Integer) As Bitmap
        Dim Image As New Bitmap(sWI, sHI)
        Dim MyGr As Graphics = Graphics.FromImage(Image)
        Dim Dessin As STR_DRAWING
        Dim ParAff As STR_PLOT
        Dim Cadre As STR_RECTANGLEF
        Dim Axes As STR_AXESANDPOINTS
        Dim CRed As Double
        Axes.drawyiIzi = (Quoi = "axecg")
        Axes.drawyOz = Axes.drawyiIzi
        Axes.drawYGZ = Axes.drawyiIzi
        Axes.drawANP = Axes.drawyiIzi
        Axes.drawShearCentre = Axes.drawyiIzi
        ReDim Dessin.layers(1)
        With Frm_Main
            .RectangleExinscritL(.NDC_Mesh, Cadre)
            GetMyParAff(MyGr, sWI, sHI, 0, 0, 1, Cadre, Nothing, ParAff)
            'Comme dans Draw_Section, le dessin est refait tant que Draw_Drawing change l'échelle
            'à laquelle les cotes ont été converties
            Do
                CRed = ParAff.CRed
                MyGr.Clear(Color.White)
                Initialize_DrawingLayer(Dessin.layers(1))
                If Quoi = "cotat" Then Convert_Cotation(MyGr, ParAff, .cotation, Dessin.layers(1))
                Convert_Contour_Polygons(MyGr, .contour, Dessin.layers(1))
                If Quoi = "trian" Then Convert_Mesh(MyGr, .NDC_Mesh, Dessin.layers(1))
                Convert_AxesAndPoints(.contour, .yU, .zU, .alphaU, MyGr, .section, Axes, Dessin.layers(1), .NDC_Mesh)
                Draw_Drawing(MyGr, sWI, sHI, ParAff, 0, 0, 1, Cadre, Dessin)
            Loop Until ParAff.CRed = CRed
        End With
        MyGr.Dispose()
        Return Image
    End Function

    'Rectangle de la surface de tracé pour un rectangle de la feuille (mm)
    Private Function Zone(ByVal x As Single, ByVal y As Single, ByVal Largeur As Single, ByVal Hauteur As Single) As RectangleF
        Return New RectangleF(Origine.X + x * Echelle, Origine.Y + y * Echelle, Largeur * Echelle, Hauteur * Echelle)
    End Function

    Private Sub Trait(ByVal Plume As Pen, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        Gr.DrawLine(Plume, Origine.X + x1 * Echelle, Origine.Y + y1 * Echelle, Origine.X + x2 * Echelle, Origine.Y + y2 * Echelle)
    End Sub

#End Region

End Class
