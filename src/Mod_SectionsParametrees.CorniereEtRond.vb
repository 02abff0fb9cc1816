' Builds closed polygon contours for two parametric cross-sections: an angle with legs that may be
' unequal, and a solid or hollow round. It can also fill a set of dimension lines that describe
' them. Each routine resets the STR_CONTOUR counters and oversizes its arrays. It then traces the
' outline with StartPoly, relative AddLineR/AddArcR steps and ClosePoly, trims every array to the
' final counts and flags each node and segment as border. Dimensions are produced only when Param
' is nonzero: Param 1 writes symbolic labels, and any other nonzero value writes the parameter
' divided by valuecoefdim.
Imports SectionProperties
Partial Module Mod_SectionsParametrees

#Region "Poly"
    ''' <summary>
    ''' Section Parametree Corniere d'ailes inégales POLY
    ''' </summary>
    ''' <param name="x0">ordre du point de la corniere que valide x0,y0</param>
    ''' <param name="y0">ordre du point de la corniere que valide x0,y0</param>
    Public Sub SectionCorniere_Poly(ByRef x0 As Single, _
                                    ByRef y0 As Single, _
                                    ByRef h1 As Single, _
                                    ByRef h2 As Single, _
                                    ByRef t1 As Single, _
                                    ByRef t2 As Single, _
                                    ByRef r1 As Single, _
                                    ByRef r2 As Single, _
                                    ByRef ri As Single, _
                                    ByRef re As Single, _
                                    ByRef discr As Integer, _
                                    ByRef contour As STR_CONTOUR, _
                                    ByRef Param As Short, _
                                    ByRef cotation As STR_COTATION, _
                                    ByRef valuecoefdim As Single)
        'permettre la cotation du corps de la section h1 et h2 sans dim
        'on cherche le bord le plus large
        Dim bordmaxi As Single
        ' The larger leg is passed to every arc call. Divided by COTATIONRAPSPACE, it also sets
        ' how far the dimension lines stand off the outline, so the spacing follows the biggest
        ' leg.
        bordmaxi = System.Math.Max(h1, h2)
        'discrétisation nb segment par secteur circulaire
        Dim discrcirculaire, nodecourant As Integer
        Dim i As Short
        discrcirculaire = discr
        'on initialise le contour
        contour.nodes.nbnodes = 0
        contour.segments.nbsegments = 0
        Dim matsize As Integer
        ' Fixed capacity: every node and segment the outline creates, including the points the
        ' four arcs add, has to fit under this upper bound. The arrays are cut back to the real
        ' counts at the end of the routine.
        matsize = 1000
        ReDim contour.nodes.x(matsize), contour.nodes.y(matsize)
        ReDim contour.segments.startnode(matsize), contour.segments.endnode(matsize)

        'debut du poly contour
        'on part du point bas à gauche de h1
        'on tourne dans le sens générateur
        'donc h1 à droite et h2 à gauche
        StartPoly(x0 + h1, y0, contour)

        ' Each straight step is shortened by the radii of the fillets on either side. Counting
        ' each quarter arc as one radius along each axis, the horizontal moves sum to
        ' -r1-(h1-r1-t2-ri)-ri-r2-(t2-r2) = -h1 and the vertical ones to
        ' (t1-r1)+r1+ri+(h2-r2-t1-ri)+r2 = h2. For example, h1=100, t1=10, r1=5, t2=8, ri=12 gives
        ' a first rise of 5 and a top run of 100-5-8-12 = 75.
        AddLineR(0, t1 - r1, contour)
        AddArcR(r1, 0, 90, discrcirculaire, bordmaxi, contour)
        AddLineR(-(h1 - r1 - t2 - ri), 0, contour)
        ' The root fillet ri has a negative sweep, the only clockwise turn in the outline, because
        ' it is the concave corner between the two legs. It starts at angle -90 from (x0+t2+ri,
        ' y0+t1), so its centre is (x0+t2+ri, y0+t1+ri), the point the ri dimension aims at.
        AddArcR(ri, -90, -90, discrcirculaire, bordmaxi, contour)
        AddLineR(0, h2 - r2 - t1 - ri, contour)
        AddArcR(r2, 0, 90, discrcirculaire, bordmaxi, contour)
        AddLineR(-(t2 - r2), 0, contour)
        ' The outer face drops only h2-re, so that the heel fillet, starting at 180 degrees, ends
        ' on the bottom edge at (x0+re, y0). ClosePoly then joins that point back to the start at
        ' (x0+h1, y0).
        AddLineR(0, -(h2 - re), contour)
        AddArcR(re, 180, 90, discrcirculaire, bordmaxi, contour)

        ClosePoly(contour)
        'fin du poly contour

        '------------------------------------------------------------------------
        'On a tout ce qu'il faut pour construire la géométrie du profil corniere
        '------------------------------------------------------------------------
        'cotation facultative

        If Not (Param = 0) Then
            'Param -> 1=cotation des caracteristiques geom au format texte
            '         2=cotation des caracteristiques geom au format numérique valuecoefdim
            Dim espacG_D As Single
            Dim justecote As Short
            Dim cotefont As Font
            Dim coteColor As Color
            Dim fleche As Color
            'mini
            '-----
            cotefont = New Font("Arial", COTATIONFONTSIZE)

            ' Stand-off distance used for every dimension line that is pushed away from the
            ' outline.
            espacG_D = bordmaxi / COTATIONRAPSPACE
            coteColor = Color.Blue
            fleche = Color.Red

            'cotation
            'si la corniére est équilatéral -> moins d'informations à coter
            If (h1 = h2 And t1 = t2 And r1 = r2) Then
                'généralement pour les entreprise (cours 2minutes)
                cotation.nbcotes = 5
                ' Slots 1 to nbcotes first receive the shared style: red arrows at both ends, blue
                ' Arial text at COTATIONFONTSIZE, and location and orientation 2. Each dimension
                ' below then overrides only what differs.
                ReDim cotation.cotes(cotation.nbcotes)
                For i = 1 To cotation.nbcotes
                    cotation.cotes(i).flechestart = True
                    cotation.cotes(i).flecheend = True
                    cotation.cotes(i).flechesinversees = False
                    cotation.cotes(i).flechecolor = fleche
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2
                    cotation.cotes(i).textfont = cotefont
                    cotation.cotes(i).textcolor = coteColor

                Next i
                ' i is reused as the running slot index, so each emitted dimension takes the next
                ' free slot and a skipped radius leaves no gap.
                i = 0
                'cotation de l'aile h1
                i = i + 1
                ' Horizontal dimension of the h1 leg, drawn along the bottom edge lowered by
                ' espacG_D below y0.
                cotation.cotes(i).startpoint.X = x0
                cotation.cotes(i).startpoint.Y = y0 - espacG_D
                cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + h1
                cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                If Param = 1 Then
                    cotation.cotes(i).cotevalue = "h"
                Else
                    ' Numeric mode writes the scaled value, for example h1=100 with
                    ' valuecoefdim=10 gives "10".
                    cotation.cotes(i).cotevalue = CStr(h1 / valuecoefdim)
                End If
                cotation.cotes(i).textlocation = 2
                cotation.cotes(i).textorientation = 2

                'cotation de l'ep
                i = i + 1
                ' The thickness is measured vertically across the h1 leg, from y0 to y0+t1, two
                ' thirds of the way along the leg plus the stand-off. This is the dimension
                ' flagged with inverted arrows.
                cotation.cotes(i).startpoint.X = x0 + 2 * h1 / 3 + espacG_D
                cotation.cotes(i).startpoint.Y = y0
                cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
                cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + t1
                If Param = 1 Then
                    cotation.cotes(i).cotevalue = " t"
                Else
                    cotation.cotes(i).cotevalue = CStr(t1 / valuecoefdim)
                End If
                cotation.cotes(i).textlocation = 4
                cotation.cotes(i).textorientation = 2
                cotation.cotes(i).flechesinversees = True
                'cotation du r1
                If r1 > 0 Then
                    i = i + 1
                    ' Starts at the toe fillet centre (x0+h1-r1, y0+t1-r1) and runs at 45 degrees
                    ' (0.707 being about cos 45°) out to the arc, so the line is r1 long. The
                    ' start arrow is switched off, leaving only the arrow on the arc.
                    cotation.cotes(i).startpoint.X = x0 + h1 - r1
                    cotation.cotes(i).startpoint.Y = y0 + t1 - r1
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + 0.707 * r1
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + 0.707 * r1
                    If Param = 1 Then
                        cotation.cotes(i).cotevalue = " r"
                    Else
                        cotation.cotes(i).cotevalue = CStr(r1 / valuecoefdim)
                    End If
                    cotation.cotes(i).textlocation = 4
                    cotation.cotes(i).textorientation = 2
                    cotation.cotes(i).flechesinversees = False
                    cotation.cotes(i).flechestart = False
                Else
                    ' A zero or negative r1 gives no dimension, so nbcotes drops while the array
                    ' keeps its allocated size. Readers must go by nbcotes, since the trailing
                    ' slots hold only the shared style.
                    cotation.nbcotes = cotation.nbcotes - 1
                End If

                ' cotation du ri
                If ri > 0 Then
                    i = i + 1
                    ' Runs from the root fillet's 45-degree point up to its centre (x0+t2+ri,
                    ' y0+t1+ri), keeping only the start arrow on the arc. For example, ri=12 puts
                    ' the start at x0+t2+3.516, y0+t1+3.516.
                    cotation.cotes(i).startpoint.X = x0 + t2 + ri - (0.707 * ri)
                    cotation.cotes(i).startpoint.Y = y0 + t1 + ri - (0.707 * ri)
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + 0.707 * ri
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + 0.707 * ri
                    If Param = 1 Then
                        cotation.cotes(i).cotevalue = "ri"
                    Else
                        cotation.cotes(i).cotevalue = CStr(ri / valuecoefdim)
                    End If
                    cotation.cotes(i).textlocation = 4
                    cotation.cotes(i).textorientation = 2
                    cotation.cotes(i).flechesinversees = False
                    cotation.cotes(i).flecheend = False

                Else
                    cotation.nbcotes = cotation.nbcotes - 1
                End If
                '                        /
                'cotation du re       --/
                If re > 0 Then
                    i = i + 1
                    ' The heel fillet is measured the same way, from its arc point (x0+0.293re,
                    ' y0+0.293re) to its centre (x0+re, y0+re), with the text at location 3
                    ' instead of 4.
                    cotation.cotes(i).startpoint.X = x0 + re - (0.707 * re)
                    cotation.cotes(i).startpoint.Y = y0 + re - (0.707 * re)
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + 0.707 * re
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + 0.707 * re
                    If Param = 1 Then
                        cotation.cotes(i).cotevalue = "re"
                    Else
                        cotation.cotes(i).cotevalue = CStr(re / valuecoefdim)
                    End If
                    cotation.cotes(i).textlocation = 3
                    cotation.cotes(i).textorientation = 2
                    cotation.cotes(i).flechesinversees = False
                    cotation.cotes(i).flecheend = False
                Else
                    cotation.nbcotes = cotation.nbcotes - 1
                End If

            Else  'la corniere est differente
                'exemple complet
                cotation.nbcotes = 6
                ReDim cotation.cotes(cotation.nbcotes)
                For i = 1 To cotation.nbcotes
                    cotation.cotes(i).flechestart = True
                    cotation.cotes(i).flecheend = True
                    cotation.cotes(i).flechesinversees = False
                    cotation.cotes(i).flechecolor = fleche
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2
                    cotation.cotes(i).textfont = cotefont
                    cotation.cotes(i).textcolor = coteColor
                Next i
                i = 0
                'cotation de l'aile h1
                i = i + 1
                cotation.cotes(i).startpoint.X = x0
                cotation.cotes(i).startpoint.Y = y0 - espacG_D
                cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + h1
                cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                If Param = 1 Then
                    cotation.cotes(i).cotevalue = "h1"
                Else
                    cotation.cotes(i).cotevalue = CStr(h1 / valuecoefdim)
                End If
                cotation.cotes(i).textlocation = 2
                cotation.cotes(i).textorientation = 2

                'cotation de l'aile h2
                i = i + 1
                ' Vertical dimension of the h2 leg, set to the left of the outer face by espacG_D
                ' and running from y0 to y0+h2.
                cotation.cotes(i).startpoint.X = x0 - espacG_D
                cotation.cotes(i).startpoint.Y = y0
                cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
                cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + h2
                If Param = 1 Then
                    cotation.cotes(i).cotevalue = "h2"
                Else
                    cotation.cotes(i).cotevalue = CStr(h2 / valuecoefdim)
                End If
                cotation.cotes(i).textlocation = 2
                cotation.cotes(i).textorientation = 2

                'cotation de l'ep
                i = i + 1
                cotation.cotes(i).startpoint.X = x0 + 2 * h1 / 3 + espacG_D
                cotation.cotes(i).startpoint.Y = y0
                cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
                cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + t1
                If Param = 1 Then
                    cotation.cotes(i).cotevalue = " t"
                Else
                    cotation.cotes(i).cotevalue = CStr(t1 / valuecoefdim)
                End If
                cotation.cotes(i).textlocation = 4
                cotation.cotes(i).textorientation = 2
                cotation.cotes(i).flechesinversees = True
                'cotation du r1
                If r1 > 0 Then
                    i = i + 1
                    cotation.cotes(i).startpoint.X = x0 + h1 - r1
                    cotation.cotes(i).startpoint.Y = y0 + t1 - r1
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + 0.707 * r1
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + 0.707 * r1
                    If Param = 1 Then
                        cotation.cotes(i).cotevalue = " r"
                    Else
                        cotation.cotes(i).cotevalue = CStr(r1 / valuecoefdim)
                    End If
                    cotation.cotes(i).textlocation = 4
                    cotation.cotes(i).textorientation = 2
                    cotation.cotes(i).flechesinversees = False
                    cotation.cotes(i).flechestart = False
                Else
                    ' Each absent radius decrements nbcotes, so with r1, ri and re all zero only
                    ' h1, h2 and t remain and nbcotes ends at 3.
                    cotation.nbcotes = cotation.nbcotes - 1
                End If

                ' cotation du ri
                If ri > 0 Then
                    i = i + 1
                    cotation.cotes(i).startpoint.X = x0 + t2 + ri - (0.707 * ri)
                    cotation.cotes(i).startpoint.Y = y0 + t1 + ri - (0.707 * ri)
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + 0.707 * ri
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + 0.707 * ri
                    If Param = 1 Then
                        cotation.cotes(i).cotevalue = "ri"
                    Else
                        cotation.cotes(i).cotevalue = CStr(ri / valuecoefdim)
                    End If
                    cotation.cotes(i).textlocation = 4
                    cotation.cotes(i).textorientation = 2
                    cotation.cotes(i).flechesinversees = False
                    cotation.cotes(i).flecheend = False
                Else
                    cotation.nbcotes = cotation.nbcotes - 1
                End If
                '                        /
                'cotation du re       --/
                If re > 0 Then
                    i = i + 1
                    cotation.cotes(i).startpoint.X = x0 + re - (0.707 * re)
                    cotation.cotes(i).startpoint.Y = y0 + re - (0.707 * re)
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + 0.707 * re
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + 0.707 * re
                    If Param = 1 Then
                        cotation.cotes(i).cotevalue = "re"
                    Else
                        cotation.cotes(i).cotevalue = CStr(re / valuecoefdim)
                    End If
                    cotation.cotes(i).textlocation = 3
                    cotation.cotes(i).textorientation = 2
                    cotation.cotes(i).flechesinversees = False
                    cotation.cotes(i).flecheend = False
                Else
                    cotation.nbcotes = cotation.nbcotes - 1
                End If

            End If
            'fin cotation
        End If 'fin du test parametre

        'on reduit la taille des tableaux
        ReDim Preserve contour.nodes.x(contour.nodes.nbnodes)
        ReDim Preserve contour.nodes.y(contour.nodes.nbnodes)
        ReDim Preserve contour.nodes.onborder(contour.nodes.nbnodes)

        ReDim Preserve contour.segments.startnode(contour.segments.nbsegments)
        ReDim Preserve contour.segments.endnode(contour.segments.nbsegments)
        ReDim Preserve contour.segments.onborder(contour.segments.nbsegments)

        'les segments et les noeuds SONT tous PARTIE INTEGRANTE du bord
        For i = 1 To contour.nodes.nbnodes
            contour.nodes.onborder(i) = True
        Next i

        For i = 1 To contour.segments.nbsegments
            contour.segments.onborder(i) = True
        Next i


    End Sub 'SectionCorniere_Poly

    ''' <summary>
    ''' Traces a disc of diameter d whose circle passes through (x0, y0) at angle 0. When t is
    ''' positive it adds a hole of wall thickness t, and when Param is nonzero it dimensions the
    ''' diameter and, for a hollow round, the wall.
    ''' </summary>
    Public Sub SectionRondPleinOuCreux_Poly(ByRef x0 As Single, _
                                            ByRef y0 As Single, _
                                            ByRef d As Single, _
                                            ByRef t As Single, _
                                            ByRef discr As Integer, _
                                            ByRef contour As STR_CONTOUR, _
                                            ByRef Param As Short, _
                                            ByRef cotation As STR_COTATION, _
                                            ByRef valuecoefdim As Single)

        Dim dext, dint As Single
        Dim bordmaxi As Single
        'on recopie les donnees locales
        'section circulaire 2 contours nécessaires, le cercle ext, et le cercle int si creux



        Dim discrcirculaire, nodecourant As Integer
        Dim i As Integer
        ' dext holds the outer radius d/2 and dint the inner radius dext-t. For example, d=60 and
        ' t=5 give 30 and 25.
        dext = d / 2
        dint = dext - t
        ' For a round, the dimension stand-off scales with the full diameter.
        bordmaxi = d
        discrcirculaire = discr
        'on initialise le contour : segment poly
        'Contour 1: circonférence
        'on initialise le contour
        contour.nodes.nbnodes = 0
        contour.segments.nbsegments = 0
        Dim matsize As Integer
        ' The capacity is twice the angle's because up to two full circles share the same node and
        ' segment arrays.
        matsize = 2000
        ReDim contour.nodes.x(matsize), contour.nodes.y(matsize)
        ReDim contour.segments.startnode(matsize), contour.segments.endnode(matsize)

        'debut du poly contour ext : on part de la droite vers la gauche de 360°
        StartPoly(x0, y0, contour)

        ' A 360-degree sweep from angle 0, starting at (x0, y0), spans x from x0-d to x0. This is
        ' the interval the diameter dimension covers, with the centre at (x0-dext, y0).
        AddArcR(dext, 0, 360, discrcirculaire, bordmaxi, contour)
        ClosePoly(contour)
        'fin du poly contour ext

        If (t > 0) Then
            'debut du poly contour int : on part de la droite vers la gauche de 360°
            StartPoly(x0 - t, y0, contour)
            ' The hole starts at x0-t, which is the angle-0 point of a circle of radius dint about
            ' the same centre (x0-dext+dint = x0-t). Its -360 sweep runs opposite to the outer
            ' circle, and its own StartPoly/ClosePoly make it a second loop in the same contour.
            AddArcR(dint, 0, -360, discrcirculaire, bordmaxi, contour)
            ClosePoly(contour)
        End If 'cercle int


        '------------------------------------------------------------------------
        'On a tout ce qu'il faut pour construire la géométrie du profil circulaire
        '------------------------------------------------------------------------
        'cotation facultative

        If Not Param = 0 Then 'cotation
            Dim espacG_D As Single
            Dim justecote As Short
            Dim cotefont As Font
            Dim coteColor, font2 As Color
            Dim fleche As Color
            cotefont = New Font("Arial", COTATIONFONTSIZE)

            ' As with the angle, espacG_D is the shared offset for every dimension line of the
            ' round.
            espacG_D = bordmaxi / COTATIONRAPSPACE 'on ajuste l'espacement des lignes de cote en ne prenant que le d

            coteColor = Color.Blue
            fleche = Color.Red

            'cotation
            If t = 0 Then 'circulaire plein
                ' A solid round needs only its diameter.
                cotation.nbcotes = 1
                ReDim cotation.cotes(cotation.nbcotes)
                For i = 1 To cotation.nbcotes
                    cotation.cotes(i).flechestart = True
                    cotation.cotes(i).flecheend = True
                    cotation.cotes(i).flechesinversees = False
                    cotation.cotes(i).flechecolor = fleche
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2
                    cotation.cotes(i).textfont = cotefont
                    cotation.cotes(i).textcolor = coteColor

                Next
                i = 0
                'cotation du diametre d
                i = i + 1
                ' The diameter line runs from x0-d to x0, one and a half stand-offs below the
                ' circle's lowest point y0-d/2. For example, d=60 and espacG_D=6 put it at y0-39.
                cotation.cotes(i).startpoint.X = x0 - d
                cotation.cotes(i).startpoint.Y = y0 - d / 2 - 1.5 * espacG_D
                cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + d
                cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                If Param = 1 Then
                    cotation.cotes(i).cotevalue = "d"
                Else
                    cotation.cotes(i).cotevalue = CStr(d / valuecoefdim)
                End If
                cotation.cotes(i).textlocation = 2
                cotation.cotes(i).textorientation = 2
            Else 'creux
                ' A hollow round gets two dimensions, the diameter and the wall thickness.
                cotation.nbcotes = 2
                ReDim cotation.cotes(cotation.nbcotes)
                For i = 1 To cotation.nbcotes
                    cotation.cotes(i).flechestart = True
                    cotation.cotes(i).flecheend = True
                    cotation.cotes(i).flechesinversees = False
                    cotation.cotes(i).flechecolor = fleche
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2
                    cotation.cotes(i).textfont = cotefont
                    cotation.cotes(i).textcolor = coteColor

                Next
                i = 0
                'cotation du diametre d
                i = i + 1
                cotation.cotes(i).startpoint.X = x0 - d
                cotation.cotes(i).startpoint.Y = y0 - d / 2 - 1.5 * espacG_D
                cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + d
                cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                If Param = 1 Then
                    cotation.cotes(i).cotevalue = "d"
                Else
                    cotation.cotes(i).cotevalue = CStr(d / valuecoefdim)
                End If
                cotation.cotes(i).textlocation = 2
                cotation.cotes(i).textorientation = 2
                'cotation de t
                i = i + 1
                ' The wall is dimensioned horizontally on the centre line, from the hole at x0-t
                ' to the outer circle at x0. It uses inverted arrows and text location 4, like the
                ' angle's thickness.
                cotation.cotes(i).startpoint.X = x0 - t
                cotation.cotes(i).startpoint.Y = y0
                cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + t
                cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                If Param = 1 Then
                    cotation.cotes(i).cotevalue = "t"
                Else
                    cotation.cotes(i).cotevalue = CStr(t / valuecoefdim)
                End If
                cotation.cotes(i).textlocation = 4
                cotation.cotes(i).textorientation = 2
                cotation.cotes(i).flechesinversees = True
            End If
        End If 'fin de cotation

        'on reduit la taille des tableaux
        ReDim Preserve contour.nodes.x(contour.nodes.nbnodes)
        ' The same trimming as the angle, after both loops are closed; for a hollow round the
        ' counts include the nodes and segments of both circles.
        ReDim Preserve contour.nodes.y(contour.nodes.nbnodes)
        ReDim Preserve contour.nodes.onborder(contour.nodes.nbnodes)

        ReDim Preserve contour.segments.startnode(contour.segments.nbsegments)
        ReDim Preserve contour.segments.endnode(contour.segments.nbsegments)
        ReDim Preserve contour.segments.onborder(contour.segments.nbsegments)

        'les segments et les noeuds SONT tous PARTIE INTEGRANTE du bord
        For i = 1 To contour.nodes.nbnodes
            ' Both the outer circle and the hole are marked as border.
            contour.nodes.onborder(i) = True
        Next i

        For i = 1 To contour.segments.nbsegments
            contour.segments.onborder(i) = True
        Next i
    End Sub ' sectionrondplein


#End Region

End Module
