Module Mod_Tools


    ''' <summary>
    ''' Formate la notation pointée à partir de la notation à virgule : 3,4 -> 3.4
    ''' </summary>
    Public Function PFormat(ByRef x As String) As String

        ' Formatting 2.2 in the current culture puts its decimal separator at the second
        ' character, so y is either "." or ",".
        Dim y As String = Mid(Format(2.2, "0.0"), 2, 1)
        Dim p As Int16 = InStr(x, y) ' position du séparateur décimal (point ou virgule)
        If p > 0 Then
            ' Only the first separator is replaced, so "3,4" gives "3.4". Text without a separator
            ' comes back as given.
            Return Left(x, p - 1) & "." & Mid(x, p + 1)
        Else
            Return x
        End If

    End Function


    ''' <summary>
    ''' Example: x = 12.3456, plage 4, nbdecimales 2 gives "12.35", which is 5 characters and too
    ''' wide. The scientific form "1.2346E+01" is used instead and the width grows to 10, so the
    ''' value is never cut short.
    ''' </summary>
    Public Function FrmtPlage(ByRef x As Double, ByRef plage As Int16, ByRef nbdecimales As Int16) As String
        '---------------------------------------------------------------
        'Renvoie une chaine format string de la valeur x 
        'PLAGE est la plage initiale du format
        'nbdecimales : nombre de décimales
        'NbDecimales peut être supérieur au nombre de décimales initiales dans PLAGE
        '---------------------------------------------------------------
        Dim CStrValue As String ' str(x)
        Dim SFormat As String ' string majorant
        Dim s As String ' format string 
        Dim CStrToDisplay As String ' str(x) à afficher dans une chaine de format plage
        Dim PlageInScr As Int16 ' plage maximale en caractères nécessaire pour afficher str(x)
        Dim NPlage As Int16 ' plage minimale en caractères résultante pour afficher x 
        '---------------------------------------------------------------

        ' Phase initiale
        NPlage = plage

        ' format string pour déterminer la longueur de str(x)
        If nbdecimales > 0 Then
            ' nbdecimales = 3 gives the pattern "0.000".
            SFormat = "0." & New String("0", nbdecimales)
        Else
            SFormat = "0"
        End If

        CStrToDisplay = Format(x, SFormat)

        ' longueur de str(x)
        PlageInScr = Len(CStrToDisplay)

        ' si str(x) dépasse
        If PlageInScr > NPlage Then

            ' changement de format. 
            CStrToDisplay = Format(x, "0.000#E+00")

            ' longueur de str(x)
            PlageInScr = Len(CStrToDisplay)

            'Portée minimale en caractères nécessaire 
            If PlageInScr > NPlage Then NPlage = PlageInScr
        End If

        ' chaine de format identique à un format Access ou Excel
        s = New String("@", NPlage)

        CStrValue = Format(CStrToDisplay, s)
        ' Format writes the culture separator; the returned text always uses a point.
        Return PFormat(CStrValue)

    End Function

    ''' <summary>
    ''' verification de l'existence d'un fichier
    ''' </summary>
    ''' <history>
    ''' ajout quelques verifications 09/12/2009
    ''' </history>
    Public Function FileExist(ByRef nomfile As String) As Boolean

        Dim n As Long

        ' A blank or all-space name returns False without touching the file system.
        If Trim(nomfile) = "" Then Return False

        ' GetAttr raises an error for a missing path. Any error here, not only a missing file,
        ' makes the result False.
        On Error GoTo err_Diversa
        n = GetAttr(nomfile)
        Return True
err_Diversa:
        Return False
    End Function


    ''' <summary>
    ''' Efface une image
    ''' </summary>
    ''' <param name="Img">Contrôle picturebox dans lequel on a dessiner l'image et qu'on veut effacer</param>
    ''' <remarks></remarks>
    Public Sub Img_Clear(ByVal Img As PictureBox)

        Dim hImgG As System.Drawing.Graphics

        ' Clears only what is on the screen now; a later repaint of the control draws its content
        ' again.
        hImgG = Img.CreateGraphics()

        hImgG.Clear(Img.BackColor)


    End Sub

    ' Formatage de valeurs
    '     ___                           _   __     __    _            
    '    |  _|___ _____ _____ ___ ___ _| |_|  |___|  |  |_|_ _ ___   
    '    |  _| . |     |     | .'|  _| . | | | | .'|  |__| | | | -_|  
    '    |_| |___|_|_|_|_|_|_|__,|_| |___|_| |_|__,|_____|_|___|___|  

    ''' <summary>
    ''' Fonction de formattage de la valeur selon des position de format limite
    ''' Exemple : 1000 > 10³
    ''' </summary>
    ''' <param name="CStrValue">Valeur du champ (Text)</param>
    ''' <param name="nbchifsignif">Nombre de chiffres significatifs</param>
    ''' <param name="nbdecimalesfixes">Nombre de décimales</param>
    ''' <param name="limExpplus">exposant max avant de passer en notation scientifique</param>
    ''' <param name="limExpmoins">exposant min avant de passer en notation scientifique</param>
    ''' <param name="valmininulle">seuil au dessous duquel la val est remplacée par 0</param>
    ''' <returns>chaine de caractere correspon à la valeur du champ (Text) formatée</returns>
    ''' <remarks></remarks>
    Public Function FormatValue(ByRef CStrValue As String, ByRef nbchifsignif As Int16, ByRef nbdecimalesfixes As Int16, ByRef limExpplus As Int16, ByRef limExpmoins As Int16, ByRef valmininulle As Double) As String

        ' Any runtime error jumps to err_Diversa, which returns the input text unchanged.
        On Error GoTo err_Diversa

        Dim signe As String = ""
        Dim sformat As String
        Dim Sval As String
        Dim s As String
        Dim sdec As String
        Dim iP As Int16
        Dim id As Int16
        Dim id0 As Int16
        Dim y As String = Mid(Format(2.2, "0.0"), 2, 1) ' determine le séparateur décimal (point ou virgule)

        Sval = ""
        ' Val reads only a point as decimal separator and stops at the first other character, so
        ' the text is converted first.
        s = PFormat(CStrValue)
        Dim x As Double = Val(s)

        ' Zero and negative values take the Else branch, but zero never shows the sign because it
        ' returns "0" below. Assigning the Double to s writes it back with the culture separator.
        If x > 0 Then s = x : signe = "" Else s = Math.Abs(x) : signe = "-"
        x = Val(PFormat(s)) ' changement du séparateur décimal en format pointé

        ' For a value of at least 1, iP - 1 is the number of integer digits. iP is 0 when the text
        ' has no separator.
        iP = InStr(s, y) ' position du séparateur décimal (point ou virgule)

        'Valeur nulle
        If x = 0 Then Return "0"

        'Valeur < 1
        If x < 1 Then
            id = 1
            sdec = ""
            ' Skips the leading zeros and the separator. For "0.00345" the loop ends with id = 5
            ' on the first non-zero digit and sdec = "345".
            While Mid(s, id, 1) = "0" Or Mid(s, id, 1) = y
                sdec = Mid(s, id + 1)
                id = id + 1
            End While
            'décimales supérieures aux nombre de chiffre significatifs
            If Len(sdec) > nbchifsignif Then sdec = Math.Round(Val(PFormat(sdec)) / 10 ^ (Len(sdec) - nbchifsignif))
            'second nombre significatifs
            Sval = "0." & New String("0", id - 3) & sdec
            ' With nbchifsignif = 2, sdec "345" was rounded to Round(34.5) = 34, because
            ' Math.Round sends halves to even. Sval is then "0." plus id - 3 = 2 zeros plus "34",
            ' which is "0.0034".
            Sval = Val(PFormat(Sval))
        Else
            'Valeur >= 1
            If iP > 0 And iP <= nbchifsignif + 1 Then
                'nbre de chiffre significatif = aux nombre de décimales affichées
                x = Math.Round(x, nbchifsignif + 1 - iP)
            End If
            ' The branch above keeps nbchifsignif digits by rounding decimals: 12.3456 with 4
            ' digits has iP = 3 and rounds to 12.35. This branch handles an integer part longer
            ' than nbchifsignif: 123456.7 with 3 digits has iP = 7 and id = 3, giving 123000. A
            ' value written without a separator skips both branches and keeps all its digits.
            If iP > nbchifsignif + 1 Then
                'Les décimales fixées ne sont pas affichées
                id = iP - nbchifsignif - 1
                x = Math.Round(x / 10 ^ id) * 10 ^ id
            End If
            Sval = x
        End If

        'Formatage
        If x >= 10 ^ limExpplus Or x < 10 ^ (-limExpmoins) Then
            'Notation scientifique
            If nbdecimalesfixes > -1 Then
                'Décimales fixées par l'utilisateur
                s = New String("0", nbdecimalesfixes)
                ' The threshold test above uses x, which for values below 1 is still unrounded.
                ' Sval holds the culture separator, so it is converted again before Val.
                Sval = Format(Val(PFormat(Sval)), "0." & s & "E+00")
            Else
                'Nombre de décimales égales à [le nombre de chiffres significatifs - 1]
                s = New String("0", nbchifsignif - 1)
                Sval = Format(Val(PFormat(Sval)), "0." & s & "E+00")
                ' The last four characters are taken as the exponent, such as "E+05", so this
                ' relies on a two-digit exponent. id0 points at the last mantissa character.
                id0 = Len(Sval) - 4
                While Mid(Sval, id0, 1) = "0"
                    ' Each pass drops one trailing mantissa zero: "1.200E+05" becomes "1.20E+05",
                    ' then "1.2E+05".
                    Sval = Left(Sval, Len(Sval) - 5) & Right(Sval, 4)
                    id0 = Len(Sval) - 4
                End While
            End If
        Else
            'Notation réelle
            If nbdecimalesfixes > -1 Then
                'Décimales fixées par l'utilisateur
                s = New String("0", nbdecimalesfixes)
                ' A nbdecimalesfixes of -1 or below means no fixed decimals, and the Else branch
                ' decides the format.
                Sval = Format(Val(PFormat(Sval)), "0." & s)
            Else
                'Le formatage est déterminé par la fonction "CStr()" (format General Number)
                Sval = Val(PFormat(Sval))
            End If
        End If

        ' The sign is added only after formatting, since all the work above uses the absolute
        ' value. The threshold test that follows uses <=, so a value equal to valmininulle also
        ' gives "0".
        Sval = signe & Sval

        'Retour si la valeur est inférieure à la valeur minimale non nulle que l'utilisateur a réglé
        If Math.Abs(Val(PFormat(Sval))) <= valmininulle Then Return "0"

        'Chaine de retour
        Return Sval

        'Gestion des erreurs
err_Diversa:
        Return CStrValue

    End Function

    ''' <summary>
    ''' Traitement de la chaine string à copier dans un objet CRes. sx_textvalue doit être une valeur numérique
    ''' </summary>
    ''' <param name="Chaine">chaine en entrée</param>
    ''' <returns>chaine en sortie</returns>
    ''' <remarks></remarks>
    Public Function TraiteReal(ByVal Chaine As String) As String

        ' Virgule ou point
        '*****************
        Dim OldSepD As String = Mid(Format(1.1, "0.0"), 2, 1)

        ' Only the first point or comma is swapped for the culture separator. In a comma culture
        ' "1.5" becomes "1,5", but "1.234.5" becomes "1,234.5". Any other culture separator leaves
        ' the text as given.
        If OldSepD = "," Then
            ' Sépateur décimal : virgule
            Dim NumSepD As Integer = InStr(Chaine, ".")
            If NumSepD > 0 Then Mid(Chaine, NumSepD, 1) = ","
        ElseIf OldSepD = "." Then
            ' Sépateur décimal : point
            Dim NumSepD As Integer = InStr(Chaine, ",")
            If NumSepD > 0 Then Mid(Chaine, NumSepD, 1) = "."
        End If
        Return Chaine

    End Function

    Public Function FilePath(ByRef filename As String) As String
        ' "/" compte aussi : les dialogues de fichiers de Mono rendent des chemins avec "/"
        Dim ip As Int16 = Math.Max(InStrRev(filename, "\"), InStrRev(filename, "/"))
        ' Returns the folder without its trailing backslash, so "C:\a\b.txt" gives "C:\a". No
        ' backslash, or one only in first position, gives "".
        If ip > 1 Then Return Mid(filename, 1, ip - 1) Else Return ""
    End Function

    Public Function FileBaseNameShort(ByRef filename As String) As String
        ' "/" compte aussi : les dialogues de fichiers de Mono rendent des chemins avec "/"
        Dim ip As Int16 = Math.Max(InStrRev(filename, "\"), InStrRev(filename, "/"))
        Dim iD As Int16 = InStrRev(filename, ".")
        ' The extension is stripped only when the dot lies after the last backslash and leaves at
        ' least two characters of name. "C:\d\file.txt" gives "file", "C:\d\a.txt" gives "a.txt",
        ' and "a.txt" without a folder gives "".
        If iD > ip + 2 Then Return Mid(filename, ip + 1, iD - ip - 1)
        If ip > 0 Then Return Mid(filename, ip + 1)
        If ip = 0 And iD = 0 Then Return filename Else Return ""
    End Function

    Public Function FileBaseNameLong(ByRef filename As String) As String
        Dim ip As Int16 = InStrRev(filename, "\")
        ' With no backslash ip is 0, so the whole string comes back, extension included.
        Return Mid(filename, ip + 1)
    End Function



    'Autre Maths

    ''' <summary>
    ''' renvoie l'angle d'un segment (0 <= angle <= 2.Pi)
    ''' </summary>
    ''' <param name="x1">origine x</param>
    ''' <param name="y1">origine y</param>
    ''' <param name="x2">extrémité x</param>
    ''' <param name="y2">extrémité y</param>
    ''' <returns>-PI < ANGLE <= PI</returns>
    ''' <remarks></remarks>
    Public Function SegmentAngle(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double) As Double

        Dim z As Double = (x2 - x1) ^ 2 + (y2 - y1) ^ 2

        Dim l As Double = z ^ 0.5

        ' A zero-length segment returns 0 before the divisions by l.
        If z = 0 Then Return 0

        Dim s As Double = (y2 - y1) / l
        Dim c As Double = (x2 - x1) / l
        ' Asin gives -Pi/2..Pi/2, so the branches below map the left half-plane. The result lies
        ' in (-Pi, Pi].
        Dim a As Double = Math.Asin(s)

        If c >= 0 Then
            Return a
        ElseIf c = -1 Then
            Return Math.PI
        Else
            ' Example: (0,0) to (-1,1) gives s = 0.707 and a = Pi/4, so the result is 3Pi/4. (0,0)
            ' to (-1,-1) gives -3Pi/4.
            Return Math.Sign(s) * Math.PI - a
        End If

    End Function

    ''' <summary>
    ''' renvoie les coordonnées du point d'intersection des 2 segments
    ''' </summary>
    ''' <param name="x1">origine 1, x</param>
    ''' <param name="y1">origine 1, y</param>
    ''' <param name="x2">extrémité 1, x</param>
    ''' <param name="y2">extrémité 1, y</param>
    ''' <param name="x3">origine 2, x</param>
    ''' <param name="y3">origine 2, y</param>
    ''' <param name="x4">extrémité 2, x</param>
    ''' <param name="y4">extrémité 2, y</param>
    ''' <param name="xi">point intersection, x</param>
    ''' <param name="yi">point intersection, y</param>
    ''' <returns>true si intersection, voir xi et yi pour les coordonnés</returns>
    ''' <remarks></remarks>
    Public Function IntersectionSegments(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, _
                                         ByRef x3 As Double, ByRef y3 As Double, ByRef x4 As Double, ByRef y4 As Double, _
                                         ByRef xi As Double, ByRef yi As Double) As Boolean

        Dim EPSILON As Double = 0.000001
        ' This is the intersection of the two infinite lines through the segments. Parallel lines
        ' make the denominator zero, and EPSILON replaces it so the division stays finite. The
        ' range checks below then decide.
        xi = ((x3 * y4 - x4 * y3) * (x1 - x2) - (x1 * y2 - x2 * y1) * (x3 - x4)) / IIf((y1 - y2) * (x3 - x4) - (y3 - y4) * (x1 - x2) = 0, EPSILON, (y1 - y2) * (x3 - x4) - (y3 - y4) * (x1 - x2))

        ' intersection avec l'axe y
        If x2 <> x1 Then
            ' yi comes from the first line unless that line is vertical; then it comes from the
            ' second.
            yi = y1 + (xi - x1) * (y2 - y1) / (x2 - x1)
        ElseIf x4 <> x3 Then
            yi = y3 + (xi - x3) * (y4 - y3) / (x4 - x3)
        Else
            ' Both segments are vertical: 1E20 makes the y checks below fail unless a segment
            ' reaches that far.
            yi = 10 ^ 20
        End If

        ' The point must lie within the x and y extents of both segments, with EPSILON tolerance,
        ' so touching at an endpoint counts. The y checks matter for vertical segments, whose x
        ' extent is a single value.
        Dim flag As Boolean = True

        'Est-ce que le point d'intersection appartient à la 1e droite
        If ((xi - Math.Min(x1, x2) < -EPSILON) Or (xi - Math.Max(x1, x2) > EPSILON)) Then flag = False

        'Est-ce que le point d'intersection appartient à la 2nd droite
        If ((xi - Math.Min(x3, x4) < -EPSILON) Or (xi - Math.Max(x3, x4) > EPSILON)) Then flag = False

        'Est-ce que le point d'intersection appartient à la 1e droite
        If ((yi - Math.Min(y1, y2) < -EPSILON) Or (yi - Math.Max(y1, y2) > EPSILON)) Then flag = False

        'Est-ce que le point d'intersection appartient à la 2e droite
        If ((yi - Math.Min(y3, y4) < -EPSILON) Or (yi - Math.Max(y3, y4) > EPSILON)) Then flag = False

        ' xi and yi are written even when the result is False.
        Return flag

    End Function

    ''' <summary>
    ''' Permet de mettre en forme la chaine souhaitée dans le Richtextbox
    ''' </summary>
    ''' <param name="rtb">RichtextBox (passage par adressage)</param>
    ''' <param name="fontname">Nom de la police souhaitée (Tahoma, Arial...)</param>
    ''' <param name="chaine">Chaine à mettre en forme</param>
    ''' <param name="numoccurence">numéro d'occurence de la chaine à mettre en forme : 0=toute,1=1ere,2=2eme, </param>
    ''' <param name="fontsize">Taille du caractère à mettre</param>
    ''' <param name="bold">Gras ?</param>
    ''' <param name="italic">Italique ?</param>
    ''' <param name="underline">Souligné ?</param>
    ''' <remarks></remarks>
    Public Sub RichTextBox_MiseEnFormeTexte(ByRef rtb As RichTextBox, ByRef chaine As String, ByRef numoccurence As Int32, ByRef fontname As String, ByVal fontsize As Single, ByRef bold As Boolean, ByVal italic As Boolean, ByVal underline As Boolean)

        ' Any exception ends the styling silently; the caller gets no signal.
        Try
            Dim ipos, icursor As Int32
            Dim FontStyleBIU As FontStyle
            Dim ntextRtb As String
            Dim nbocc As Int32

            With rtb
                '0. verification des champs required
                If chaine = "" Then Exit Sub
                ' numoccurence 0 styles every occurrence and n > 0 only the n-th; negative values
                ' do nothing.
                If numoccurence < 0 Then Exit Sub

                '1. recupere les valeurs possible des styles
                If bold = True Then
                    ' FontStyleBIU starts at 0 (FontStyle.Regular) and collects the requested
                    ' styles.
                    FontStyleBIU = FontStyleBIU Or FontStyle.Bold
                End If
                If italic = True Then
                    FontStyleBIU = FontStyleBIU Or FontStyle.Italic
                End If
                If underline = True Then
                    FontStyleBIU = FontStyleBIU Or FontStyle.Underline
                End If

                '2. Recuperer le texte du RTB et la position du textbox dans la chaine sx_textvalue
                ntextRtb = .Text

                '3. Lecture Magasin
                If numoccurence = 0 Then

                    '3.1 rechercher la 1ère position de la chaine du mtm
                    icursor = 0
                    ipos = InStr(ntextRtb, chaine) 'position début

                    ' ntextRtb is cut after each match, and icursor counts the characters cut off.
                    ' That maps InStr's 1-based position in the rest to the 0-based SelectionStart
                    ' as ipos - 1 + icursor: "abXcdX" with "X" styles positions 2 and 5. Matches
                    ' never overlap, so "XX" in "XXX" is found once.
                    While (ipos > 0 And ntextRtb <> "")
                        'selection de texte recherche dans le RTB
                        .SelectionStart = ipos - 1 + icursor

                        .SelectionLength = Len(chaine)
                        .SelectionFont = New Font(fontname, fontsize, FontStyleBIU)

                        'incremente la position du cursuer : courante + position + longueur de la chaine recherchee -1
                        icursor = icursor + ipos + Len(chaine) - 1

                        'Decale le curseur de position 1 pour supprimer la position actuelle
                        ntextRtb = Mid(ntextRtb, ipos + Len(chaine))

                        'Nouveau debut de position
                        ipos = InStr(ntextRtb, chaine) 'position début
                    End While

                    'Rafraichit la position du texte : place le curser en debut de champs
                    .SelectionStart = 0
                    .SelectionLength = 0


                    '4. Lecture STANDARD
                Else
                    nbocc = 0
                    ' Counts non-overlapping matches from the start. icursor ends on the 1-based
                    ' start of the last match found.
                    ipos = InStr(ntextRtb, chaine) 'position début occurence ( = position du curseur )

                    'rechercher la première position de la chaine du mtm a partir de IPOS
                    While ipos > 0 And nbocc < numoccurence
                        ' incremente le no d'occurence courant
                        nbocc = nbocc + 1
                        ' incremente la position du cursuer : position + longueur de la chaine recherchee
                        icursor = ipos
                        ipos = ipos + Len(chaine)

                        ' on charche la position a partir d'iPos
                        ipos = InStr(ipos, ntextRtb, chaine)
                    End While

                    ' With fewer than numoccurence matches nothing is styled.
                    If nbocc = numoccurence Then
                        'selection de texte recherche dans le RTB
                        .SelectionStart = icursor - 1
                        .SelectionLength = Len(chaine)
                        ' Only this branch turns a literal "CHRW(969)" into ω, replacing every
                        ' occurrence at once, after the styling.
                        .SelectionFont = New Font(fontname, fontsize, FontStyleBIU)
                        'Applique le caractère oméga
                        If InStr(ntextRtb, "CHRW(969)") > 0 Then .Text = .Text.Replace("CHRW(969)", "ω")
                    End If

                    'Rafraichit la position du texte : place le curser en debut de champs
                    .SelectionStart = 0
                    .SelectionLength = 0
                End If

            End With

        Catch ex As Exception
            'Controle tacite
        End Try
    End Sub


    'Contrôles : vérification des valeurs des TextBox
    '   _____         _           _       _____     _ _ _ ___           
    '  |     |___ ___| |_ ___ _ _| |___  |_   _|___| |_| |   |_ _ _ _ _ 
    '  |   --| . |   |  _|  _| | | | -_|   | | | -_| | | | | . |_'_| | |
    '  |_____|___|_|_|_| |_| |___|_|___|   |_| |___|_|_|_|___|_,_|_____|

    Public Function CheckValueTextBox(ByRef txtSaisie As String, ByVal lValMin As Boolean, ByVal lEgalMin As Boolean, ByVal ValMin As Double, _
                                      ByVal lValMax As Boolean, ByVal lEgalMax As Boolean, ByVal ValMax As Double, ByVal kUnit As Double, _
                                      ByVal lInteger As Boolean, ByRef ValNum As Double) As Integer
        ' Return codes are 0 valid, -1 empty, -2 not numeric, -3 below the minimum, -4 above the
        ' maximum, -5 not an integer. ValNum is written only on paths that reach the limit checks.
        Dim EPSILON As Double = 0.000001

        ' The caller's text is replaced by the separator-corrected form whatever the result.
        Dim str As String = TraiteReal(txtSaisie) : txtSaisie = str
        If str = "" Then
            Return -1 ' valeur vide
        ElseIf Not IsNumeric(str) Then
            Return -2 ' valeur non numérique
        ElseIf lInteger And Not CLng(str) = CDbl(str) Then
            Return -5 ' valeur non entière
        Else
            ' The limits are compared with the divided value: "25" with kUnit 10 gives 2.5. kUnit
            ' must not be zero.
            ValNum = CDbl(str) / kUnit
            If lValMin Then
                ' An inclusive limit accepts values up to EPSILON beyond it. An exclusive limit
                ' has no tolerance, so a value equal to the limit fails. AndAlso binds tighter
                ' than OrElse, so each half covers one limit mode.
                If (lEgalMin AndAlso (ValNum + EPSILON < ValMin) OrElse (Not lEgalMin AndAlso ValNum <= ValMin)) Then Return -3 ' limite inférieure
            End If
            If lValMax Then
                ' Same rule as the minimum, mirrored.
                If (lEgalMax AndAlso (ValNum - EPSILON > ValMax) OrElse (Not lEgalMax AndAlso ValNum >= ValMax)) Then Return -4 ' limite supérieure
            End If
            Return 0

        End If

    End Function

    ''' <summary>
    ''' permet de dessiner un symbole d'erreur à coté des contrôles
    ''' </summary>
    ''' <param name="MyControl">Controle où on dessine un symbole d'erreur dans ...</param>
    ''' <param name="iValid">... le cas où iValid est different de 0 (valide)</param>
    ''' <param name="MyErrorProv"></param>
    ''' <param name="lMin">Limite inférieure</param>
    ''' <param name="lEgalMin">Valeur minimale inclue, sinon exclue</param>
    ''' <param name="VMin">Valeur minimale</param>
    ''' <param name="lMax">Limite supérieure</param>
    ''' <param name="lEgalMax">Valeur maximale inclue, sinon exclue</param>
    ''' <param name="VMax">Valeur maximale</param>
    ''' <param name="UnitType">Type d'unité</param>
    ''' <param name="Symbole">Symbole de la grandeur</param>
    ''' <remarks></remarks>
    Public Sub ErrorTextBox(ByRef MyControl As Control, ByVal iValid As Integer, ByRef MyErrorProv As ErrorProvider, _
                            ByVal lMin As Boolean, ByVal lEgalMin As Boolean, ByVal VMin As Double, _
                            ByVal lMax As Boolean, ByVal lEgalMax As Boolean, ByVal VMax As Double, ByVal UnitType As enu_UnitTypes, ByVal Symbole As String, _
                            strErrValeur As String, strErrValNum As String, strErrValLim As String, strErrValInt As String)

        ' Code 0, or any unlisted code, leaves the control's current error as it is. Both -3 and
        ' -4 show the full allowed range, in the form "strErrValLim : min < Symbole <= max".
        Select Case iValid
            'Case 0 : pas d'erreur
            Case -1
                MyErrorProv.SetError(MyControl, strErrValeur)
            Case -2
                MyErrorProv.SetError(MyControl, strErrValNum)
            Case -3, -4
                Dim str As String = strErrValLim & " : "
                If lMin Then
                    str += GetStringWithUnit(VMin, UnitType, True)
                    If lEgalMin Then str += " <= " Else str += " < "
                End If
                str += Symbole
                If lMax Then
                    If lEgalMax Then str += " <= " Else str += " < "
                    str += GetStringWithUnit(VMax, UnitType, True)
                End If
                MyErrorProv.SetError(MyControl, str)
            Case -5
                MyErrorProv.SetError(MyControl, strErrValInt)

        End Select

    End Sub

    Public Sub ErrorDataGridView(ByVal MyCell As DataGridViewCell, ByVal iValid As Integer, _
                        ByVal lMin As Boolean, ByVal lEgalMin As Boolean, ByVal VMin As Double, _
                        ByVal lMax As Boolean, ByVal lEgalMax As Boolean, ByVal VMax As Double, ByVal UnitType As enu_UnitTypes, ByVal Symbole As String, _
                        strErrValeur As String, strErrValNum As String, strErrValLim As String, strErrValInt As String)

        ' Same messages as ErrorTextBox, set on the cell; 0 leaves the cell's ErrorText unchanged.
        Select Case iValid
            'Case 0 : pas d'erreur
            Case -1
                MyCell.ErrorText = strErrValeur
            Case -2
                MyCell.ErrorText = strErrValNum
            Case -3, -4
                Dim str As String = strErrValLim & " : "
                If lMin Then
                    str += GetStringWithUnit(VMin, UnitType, True)
                    If lEgalMin Then str += " <= " Else str += " < "
                End If
                str += Symbole
                If lMax Then
                    If lEgalMax Then str += " <= " Else str += " < "
                    str += GetStringWithUnit(VMax, UnitType, True)
                End If
                MyCell.ErrorText = str
            Case -5
                MyCell.ErrorText = strErrValInt

        End Select

    End Sub

    ''' <summary>
    ''' Retourne la chaine formatée (arrondie) avec unité suivant le type d'unité
    ''' </summary>
    ''' <param name="Valeur">Valeur à retourner</param>
    ''' <param name="Type">Type de la valeur</param>
    ''' <returns>Valeur formattée</returns>
    ''' <remarks></remarks>
    Public Function GetStringWithUnit(ByVal Valeur As Double, ByVal Type As enu_UnitTypes, ByVal lShowUnit As Boolean) As String

        Dim strfmt As String ' formatage
        Dim ka As Double
        Dim str As Double
        Dim tfmt As String ' Format string de la valeur
        Dim strunit As String = String.Empty

        ' Any other Type leaves ka at 0, so the result is "0".
        Select Case Type

            Case enu_UnitTypes.leng
                ' The unit factor and the unit name come from the same selected index of
                ' Frm_Main.Lst_DataUnits.
                ka = kLengthUnits(Frm_Main.Lst_DataUnits.SelectedIndex)
                strunit = " " & tabLengthUnits(Frm_Main.Lst_DataUnits.SelectedIndex)

            Case enu_UnitTypes.ang
                ka = 1.0
                strunit = " °"

            Case enu_UnitTypes.coef
                ka = 1.0
                strunit = String.Empty

        End Select

        ' Formatage de la valeur convertie selon l'unité de l'utilisateur
        str = Valeur * ka

        ' Fewer decimals are shown as the magnitude grows, with scientific notation below 0.001
        ' and from 1E6 up. 0.0123 gives "0.0123", 12.3456 gives "12.35", and 12345.6 gives
        ' "12346".
        If Math.Abs(str) = 0 Then
            strfmt = "0" ' 0
        ElseIf Math.Abs(str) < 0.001 Then
            ' "E-0" shows a sign only for negative exponents: 0.00015 gives "1.500E-4".
            strfmt = "0.000E-0" ' 0.001E ; exposant sur 1 chiffre
        ElseIf Math.Abs(str) < 1 Then
            strfmt = "0.0000" ' 0.[0000]
        ElseIf Math.Abs(str) < 10 Then
            strfmt = "0.000" ' 1.[000]
        ElseIf Math.Abs(str) < 1000 Then
            strfmt = "0.00" ' 10x.[00]
        ElseIf Math.Abs(str) < 10000 Then
            strfmt = "0.0" ' 100x.[0]
        ElseIf Math.Abs(str) < 1000000 Then
            strfmt = "0" ' 1000x
        Else : strfmt = "0.000E+0" ' → infini
        End If

        tfmt = Format(str, strfmt)

        ' pour remplacer les 0000 à la suite éventuelle du . par une string vide
        Dim posdp As Integer = tfmt.LastIndexOf(SEPARATOR_DECIMAL)
        ' Trailing zeros, then a bare separator, are dropped from the mantissa only: "0.0500"
        ' gives "0.05", "2.000" gives "2" and "1.500E-4" gives "1.5E-4". Text without a separator
        ' is not trimmed, so "12000" keeps its zeros. Format writes the culture separator, so
        ' trimming happens only when it equals SEPARATOR_DECIMAL.
        If posdp > -1 Then
            Dim posE As Integer = tfmt.ToUpper.LastIndexOf("E")
            If posE = -1 Then posE = tfmt.Length
            For j As Integer = posE - 1 To posdp Step -1
                If tfmt(j) = "0" Or tfmt(j) = SEPARATOR_DECIMAL Then
                    tfmt = tfmt.Remove(j, 1)
                Else : Exit For
                End If
            Next
        End If

        If lShowUnit Then
            Return tfmt & strunit
        Else : Return tfmt
        End If
    End Function
End Module
