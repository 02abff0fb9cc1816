' Builds the outline of two parametric cross-sections, a regular polygon with rounded corners that
' may be solid or hollow and a hollow rectangle with rounded corners, into a STR_CONTOUR, and can
' also fill a STR_COTATION with dimension lines. Each routine resets the contour counters and
' preallocates its arrays. It then traces a closed outer loop with StartPoly, AddLineR, AddArcR
' and ClosePoly, and a second closed loop for the hole that turns the opposite way. Dimensions are
' built only when Param is nonzero: 1 gives symbolic labels, any other value gives the size
' divided by valuecoefdim. Last, the arrays are trimmed to the filled counts and every node and
' segment is marked as lying on the border.
Imports System.Math
Imports SectionProperties

Partial Module Mod_SectionsParametrees

    '*****************************************************************************************************************************
    '*******************  SECTION POLY REGULIER PLEIN ou CREUX (POLY)   *******************************************************
    '*****************************************************************************************************************************
    Sub SectionPolygonePleinOuCreux_Poly(ByRef x0 As Single, ByRef y0 As Single, ByRef nbcotés As Integer, ByRef p As Single, ByRef re As Single, ByRef t As Single, ByRef discr As Double, ByRef contour As STR_CONTOUR, Optional ByRef Param As Short = 0, Optional ByRef cotation As STR_COTATION = Nothing, Optional ByRef valuecoefdim As Single = 1)
        'x0,y0 : Centre de l'octogone
        'p : distance d'une face à l'axe orthonormée passant par le centre de l'octogone. 
        'Le centre de l'octogone sera défini comme le point d'intersection des deux axes de symétrie "Y" et "Z" cartésiens
        'discr: pas angulaire de discretisation (en degrés)
        Dim Angle, cadiag, clohinf, discrang As Double
        Dim chainf As Single
        Dim i, N As Integer
        Dim clohext, xi, yi As Single
        Dim colortext, HATCHFILLCOLOR As Color
        Dim fonttext As Font

        ' Fewer than three sides cannot form a polygon, so the contour and cotation are returned
        ' untouched.
        If nbcotés < 3 Then Exit Sub

        ' The inner corner radius is concentric with the outer one, so it is re - t, clamped at
        ' zero when the wall is at least as thick as the outer radius.
        chainf = Max(0, re - t)
        Angle = 2 * Pi / nbcotés
        ' Straight length of one outer face: the full face 2·p·tan(Angle/2) minus the two corner
        ' roundings. For 4 sides, p = 50 and re = 10, this gives 2·40·1 = 80.
        cadiag = 2 * (p - re) * Tan(Angle / 2)
        ' With rounded inner corners the inner straight length is 2·((p-t)-(re-t))·tan(Angle/2),
        ' which equals cadiag. With sharp inner corners the whole inner face is straight. For 4
        ' sides, p = 50, re = 10 and t = 12, chainf is 0 and clohinf = 2·38 = 76.
        If re = 0 OrElse chainf = 0 Then
            clohinf = 2 * (p - t) * Tan(Angle / 2)
        Else
            clohinf = cadiag
        End If
        clohext = 2 * p
        discrang = discr
        contour.nodes.nbnodes = 0
        contour.Segments.NbSegments = 0
        ' The node and segment arrays are sized to index 2000 here and shrunk to the real counts
        ' at the end, once the helpers have filled them.
        N = 2000
        ReDim contour.Nodes.x(N), contour.Nodes.y(N), contour.Segments.StartNode(N), contour.Segments.EndNode(N)
        ' Tracing starts at (x0, y0), the middle of a face, and the first step goes straight up by
        ' half a face. The p dimension below runs from x0 - p to x0.
        StartPoly(x0, y0, contour)
        For i = 1 To nbcotés
            ' The straight part of face i is drawn as two halves that meet at its midpoint. This
            ' line is the half that leads into corner i. The direction rotates by Angle for each
            ' side.
            xi = -cadiag / 2 * Sin((i - 1) * Angle) : yi = cadiag / 2 * Cos((i - 1) * Angle)
            AddLineR(xi, yi, contour)
            AddArcR(re, (i - 1) * Angle * 180 / Pi, Angle * 180 / Pi, discrang, clohext, contour)
            ' The last side skips the half face that would return to the start, because ClosePoly
            ' closes that gap.
            If i < nbcotés Then
                xi = -cadiag / 2 * Sin(i * Angle) : yi = cadiag / 2 * Cos(i * Angle)
                AddLineR(xi, yi, contour)
            End If
        Next i
        ClosePoly(contour)
        ' A hollow section is drawn only for a positive thickness. With t = 0 the contour keeps
        ' the outer loop alone.
        If t > 0 Then
            ' The hole loop starts t inward from the outer start point. It steps downward first
            ' and uses negative arc sweeps, so it runs in the opposite direction to the outer
            ' loop.
            StartPoly(x0 - t, y0, contour)
            For i = 1 To nbcotés
                xi = -clohinf / 2 * Sin((i - 1) * Angle) : yi = -clohinf / 2 * Cos((i - 1) * Angle)
                AddLineR(xi, yi, contour)
                AddArcR(chainf, (-(i - 1)) * Angle * 180 / Pi, -Angle * 180 / Pi, discrang, clohext, contour)
                If i < nbcotés Then
                    xi = -clohinf / 2 * Sin(i * Angle) : yi = -clohinf / 2 * Cos(i * Angle)
                    AddLineR(xi, yi, contour)
                End If
            Next i
            ClosePoly(contour)
        End If

        '-------------------------------------------------------------
        '                     COTATION
        '-------------------------------------------------------------
        If Param <> 0 Then
            Dim Rapspace As Single = clohext / COTATIONRAPSPACE
            Dim fontsize As Single = COTATIONFONTSIZE
            fonttext = New Font("Arial", fontsize)
            colortext = Color.Blue
            HATCHFILLCOLOR = Color.Red
            ' A solid polygon gets the p and re dimensions. A hollow one gets a t dimension as
            ' well. In both cases re is dropped when it is zero.
            If t = 0 Then
                cotation.nbcotes = 2
                ReDim cotation.Cotes(cotation.nbcotes)

                ' Every slot first gets the common defaults: arrows at both ends, red arrows and
                ' blue Arial text. The blocks below override these per dimension. Slot 0 of Cotes
                ' is never used.
                For i = 1 To cotation.nbcotes
                    cotation.Cotes(i).flechestart = True
                    cotation.Cotes(i).flecheend = True
                    cotation.Cotes(i).flechesinversees = False
                    cotation.Cotes(i).flechecolor = HATCHFILLCOLOR
                    cotation.Cotes(i).TextLocation = 2
                    cotation.Cotes(i).TextOrientation = 2
                    cotation.Cotes(i).textFont = fonttext
                    cotation.Cotes(i).TextColor = colortext
                Next i

                i = 0
                i += 1
                cotation.Cotes(i).startpoint.X = x0 - p : cotation.Cotes(i).startpoint.Y = y0
                cotation.Cotes(i).endpoint.X = cotation.Cotes(i).startpoint.X + p : cotation.Cotes(i).endpoint.Y = cotation.Cotes(i).startpoint.Y
                ' Param = 1 shows the parameter name as the label. Any other nonzero Param shows
                ' the value scaled by valuecoefdim.
                If Param = 1 Then cotation.Cotes(i).Cotevalue = "p" Else cotation.Cotes(i).Cotevalue = p / valuecoefdim
                cotation.Cotes(i).TextLocation = 2
                cotation.Cotes(i).TextOrientation = 2
                If re > 0 Then
                    i += 1
                    ' The start point lies at the middle of the first corner arc, whose centre is
                    ' (x0 - re, y0 + cadiag/2). From there the dimension points outward along the
                    ' corner bisector for a length of 2p/15, with an arrow only at its start.
                    cotation.Cotes(i).startpoint.X = x0 - re * (1 - Cos(Angle / 2)) : cotation.Cotes(i).startpoint.Y = y0 + cadiag / 2 + re * Sin(Angle / 2)
                    cotation.Cotes(i).endpoint.X = cotation.Cotes(i).startpoint.X + clohext / 15 * Cos(Angle / 2) : cotation.Cotes(i).endpoint.Y = cotation.Cotes(i).startpoint.Y + clohext / 15 * Sin(Angle / 2)
                    If Param = 1 Then cotation.Cotes(i).Cotevalue = "re" Else cotation.Cotes(i).Cotevalue = re / valuecoefdim
                    cotation.Cotes(i).TextLocation = 4
                    cotation.Cotes(i).TextOrientation = 2
                    cotation.Cotes(i).flechestart = True
                    cotation.Cotes(i).flecheend = False
                Else
                    ' Without a corner radius the count drops by one, so the last preset slot
                    ' falls outside nbcotes.
                    cotation.nbcotes -= 1
                End If
            Else
                cotation.nbcotes = 3
                ReDim cotation.Cotes(cotation.nbcotes)

                For i = 1 To cotation.nbcotes
                    cotation.Cotes(i).flechestart = True
                    cotation.Cotes(i).flecheend = True
                    cotation.Cotes(i).flechesinversees = False
                    cotation.Cotes(i).flechecolor = HATCHFILLCOLOR
                    cotation.Cotes(i).TextLocation = 2
                    cotation.Cotes(i).TextOrientation = 2
                    cotation.Cotes(i).textFont = fonttext
                    cotation.Cotes(i).TextColor = colortext
                Next i

                i = 0
                i += 1
                cotation.Cotes(i).startpoint.X = x0 - p : cotation.Cotes(i).startpoint.Y = y0
                cotation.Cotes(i).endpoint.X = cotation.Cotes(i).startpoint.X + p : cotation.Cotes(i).endpoint.Y = cotation.Cotes(i).startpoint.Y
                If Param = 1 Then cotation.Cotes(i).Cotevalue = "p" Else cotation.Cotes(i).Cotevalue = p / valuecoefdim
                cotation.Cotes(i).TextLocation = 2
                cotation.Cotes(i).TextOrientation = 2
                If re > 0 Then
                    i += 1
                    cotation.Cotes(i).startpoint.X = x0 - re * (1 - Cos(Angle / 2)) : cotation.Cotes(i).startpoint.Y = y0 + cadiag / 2 + re * Sin(Angle / 2)
                    cotation.Cotes(i).endpoint.X = cotation.Cotes(i).startpoint.X + clohext / 15 * Cos(Angle / 2) : cotation.Cotes(i).endpoint.Y = cotation.Cotes(i).startpoint.Y + clohext / 15 * Sin(Angle / 2)
                    If Param = 1 Then cotation.Cotes(i).Cotevalue = "re" Else cotation.Cotes(i).Cotevalue = re / valuecoefdim
                    cotation.Cotes(i).TextLocation = 4
                    cotation.Cotes(i).TextOrientation = 2
                    cotation.Cotes(i).flechestart = True
                    cotation.Cotes(i).flecheend = False
                Else
                    cotation.nbcotes -= 1
                End If
                ' When re is 0, i is still 1 here, so the t dimension moves into slot 2.
                i += 1
                ' The t dimension spans the wall horizontally from the hole face to the outer
                ' face. It sits two thirds of the way up the inner half face, and its arrows are
                ' inverted.
                cotation.Cotes(i).startpoint.X = x0 - t : cotation.Cotes(i).startpoint.Y = y0 + (2 / 3) * (clohinf / 2)
                cotation.Cotes(i).endpoint.X = cotation.Cotes(i).startpoint.X + t : cotation.Cotes(i).endpoint.Y = cotation.Cotes(i).startpoint.Y
                If Param = 1 Then cotation.Cotes(i).Cotevalue = "t" Else cotation.Cotes(i).Cotevalue = t / valuecoefdim
                cotation.Cotes(i).TextLocation = 3
                cotation.Cotes(i).TextOrientation = 2
                cotation.Cotes(i).flechesinversees = True
            End If
        End If

        ' The arrays are trimmed to the counts the helpers left. onborder is created here for the
        ' first time, sized to match.
        ReDim Preserve contour.Nodes.x(contour.Nodes.nbnodes), contour.Nodes.y(contour.Nodes.nbnodes), contour.Nodes.onborder(contour.Nodes.nbnodes), contour.Segments.StartNode(contour.Segments.NbSegments), contour.Segments.EndNode(contour.Segments.NbSegments), contour.Segments.onborder(contour.Segments.NbSegments)
        ' Every node and segment from index 1 up is flagged as a border item, because both loops
        ' are section boundaries.
        For i = 1 To contour.nodes.nbnodes
            contour.Nodes.onborder(i) = True
        Next i
        For i = 1 To contour.Segments.NbSegments
            contour.Segments.onborder(i) = True
        Next i

    End Sub
    '*****************************************************************************************************************************
    '*******************  SECTION RECTANGULAIRE CREUX (POLY)   *******************************************************
    '*****************************************************************************************************************************
    Sub SectionRectangleCreux_Poly(ByRef x0 As Single, ByRef y0 As Single, ByRef h As Single, ByRef b As Single, ByRef t As Single, ByRef ri As Single, ByRef re As Single, ByRef discr As Integer, ByRef contour As STR_CONTOUR, Optional ByRef Param As Short = 0, Optional ByRef cotation As STR_COTATION = Nothing, Optional ByRef valuecoefdim As Single = 1)
        ' h : hauteur extérieure
        ' b : largeur extérieure
        ' t : épaisseur de la plaque
        ' ri: rayon intérieur
        ' re: rayon extérieur
        ' discr: discrétisation (nbre de segment de droites) utilisée pour simuler les arcs de cercles par des lignes brisées
        Dim largeurana As Single = b - 2 * t
        ' Inner opening dimensions: the outer size less one wall on each side. For h = 200, b =
        ' 100 and t = 10, the opening is 180 by 80.
        Dim hauteurana As Single = h - 2 * t

        ' The larger outer size is passed to every arc and sets the outward offset Rapspace of the
        ' h and b dimensions.
        Dim clohext As Single = Max(h, b)
        Dim i As Integer
        Dim discrang As Integer = discr

        contour.nodes.nbnodes = 0
        contour.Segments.NbSegments = 0
        Dim N As Integer = 2000
        ReDim contour.Nodes.x(N), contour.Nodes.y(N), contour.Segments.StartNode(N), contour.Segments.EndNode(N)
        ' (x0, y0) is the lower-left corner of the bounding box. The outer loop starts at the
        ' middle of the bottom edge and runs right, then up, then left, then down, with a quarter
        ' arc at each corner. With b = 100 and re = 15 the first step is 35.
        StartPoly(x0 + b / 2, y0, contour)
        AddLineR(b / 2 - re, 0, contour)

        AddArcR(re, -90, 90, discrang, clohext, contour)
        AddLineR(0, h - 2 * re, contour)
        AddArcR(re, 0, 90, discrang, clohext, contour)
        AddLineR(-(b - 2 * re), 0, contour)
        AddArcR(re, 90, 90, discrang, clohext, contour)
        AddLineR(0, -(h - 2 * re), contour)
        AddArcR(re, 180, 90, discrang, clohext, contour)
        ' ClosePoly draws the remaining b/2 - re of the bottom edge back to the start.
        ClosePoly(contour)

        ' The hole starts one wall thickness above the outer start. It heads left with -90°
        ' sweeps, the reverse direction of the outer loop.
        StartPoly(x0 + b / 2, y0 + t, contour)
        AddLineR(-(largeurana / 2 - ri), 0, contour)

        AddArcR(ri, -90, -90, discrang, clohext, contour)
        AddLineR(0, hauteurana - 2 * ri, contour)
        AddArcR(ri, 180, -90, discrang, clohext, contour)
        AddLineR(largeurana - 2 * ri, 0, contour)
        AddArcR(ri, 90, -90, discrang, clohext, contour)
        AddLineR(0, -(hauteurana - 2 * ri), contour)
        AddArcR(ri, 0, -90, discrang, clohext, contour)
        ClosePoly(contour)

        '         -------------------------------------------------------------
        '                             COTATION
        '         -------------------------------------------------------------
        If Param <> 0 Then

            Dim fonttext As Font
            Dim colortext, HATCHFILLCOLOR As Color
            Dim Rapspace As Single = clohext / COTATIONRAPSPACE
            Dim fontsize As Single = COTATIONFONTSIZE
            fonttext = New Font("Arial", fontsize)
            colortext = Color.Blue
            HATCHFILLCOLOR = Color.Red
            ' Five slots are prepared, for h, b, t, ri and re. Each zero radius removes one from
            ' the count, so when ri is 0 the re dimension fills slot 4.
            cotation.nbcotes = 5
            ReDim cotation.Cotes(cotation.nbcotes)

            For i = 1 To cotation.nbcotes
                cotation.Cotes(i).flechestart = True
                cotation.Cotes(i).flecheend = True
                cotation.Cotes(i).flechesinversees = False
                cotation.Cotes(i).flechecolor = HATCHFILLCOLOR
                cotation.Cotes(i).TextLocation = 2
                cotation.Cotes(i).TextOrientation = 2
                cotation.Cotes(i).textFont = fonttext
                cotation.Cotes(i).TextColor = colortext
            Next i
            i = 0
            i += 1
            ' h is dimensioned on a vertical line Rapspace to the right of x0 + b, and b on a
            ' horizontal line Rapspace below y0.
            cotation.Cotes(i).startpoint.X = x0 + b + Rapspace : cotation.Cotes(i).startpoint.Y = y0
            cotation.Cotes(i).endpoint.X = cotation.Cotes(i).startpoint.X : cotation.Cotes(i).endpoint.Y = cotation.Cotes(i).startpoint.Y + h
            If Param = 1 Then cotation.Cotes(i).Cotevalue = "h" Else cotation.Cotes(i).Cotevalue = h / valuecoefdim
            cotation.Cotes(i).TextLocation = 2
            cotation.Cotes(i).TextOrientation = 2

            i += 1
            cotation.Cotes(i).startpoint.X = x0 : cotation.Cotes(i).startpoint.Y = y0 - Rapspace
            cotation.Cotes(i).endpoint.X = cotation.Cotes(i).startpoint.X + b : cotation.Cotes(i).endpoint.Y = cotation.Cotes(i).startpoint.Y
            If Param = 1 Then cotation.Cotes(i).Cotevalue = "b" Else cotation.Cotes(i).Cotevalue = b / valuecoefdim
            cotation.Cotes(i).TextLocation = 2
            cotation.Cotes(i).TextOrientation = 2

            i += 1
            ' The t dimension crosses the bottom wall at mid-width, from y0 up to y0 + t, with
            ' inverted arrows.
            cotation.Cotes(i).startpoint.X = x0 + b / 2 : cotation.Cotes(i).startpoint.Y = y0
            cotation.Cotes(i).endpoint.X = cotation.Cotes(i).startpoint.X : cotation.Cotes(i).endpoint.Y = cotation.Cotes(i).startpoint.Y + t
            If Param = 1 Then cotation.Cotes(i).Cotevalue = " t" Else cotation.Cotes(i).Cotevalue = t / valuecoefdim
            cotation.Cotes(i).TextLocation = 4
            cotation.Cotes(i).TextOrientation = 2
            cotation.Cotes(i).flechesinversees = True

            If ri > 0 Then
                i += 1
                ' 0.707 approximates cos 45°. The dimension starts on the lower-left inner arc at
                ' 45° and ends exactly at that arc's centre (x0 + t + ri, y0 + t + ri), with an
                ' arrow only at the arc.
                cotation.Cotes(i).startpoint.X = x0 + t + ri - 0.707 * ri : cotation.Cotes(i).startpoint.Y = y0 + t + ri - 0.707 * ri
                cotation.Cotes(i).endpoint.X = cotation.Cotes(i).startpoint.X + 0.707 * ri : cotation.Cotes(i).endpoint.Y = cotation.Cotes(i).startpoint.Y + 0.707 * ri
                If Param = 1 Then cotation.Cotes(i).Cotevalue = "ri" Else cotation.Cotes(i).Cotevalue = ri / valuecoefdim
                cotation.Cotes(i).TextLocation = 4
                cotation.Cotes(i).TextOrientation = 2
                cotation.Cotes(i).flechesinversees = False
                cotation.Cotes(i).flecheend = False
            Else
                cotation.nbcotes -= 1
            End If
            If re > 0 Then
                i += 1
                ' This uses the same 45° construction on the lower-left outer arc, ending at its
                ' centre (x0 + re, y0 + re).
                cotation.Cotes(i).startpoint.X = x0 + re - 0.707 * re : cotation.Cotes(i).startpoint.Y = y0 + re - 0.707 * re
                cotation.Cotes(i).endpoint.X = cotation.Cotes(i).startpoint.X + 0.707 * re : cotation.Cotes(i).endpoint.Y = cotation.Cotes(i).startpoint.Y + 0.707 * re
                If Param = 1 Then cotation.Cotes(i).Cotevalue = "re" Else cotation.Cotes(i).Cotevalue = re / valuecoefdim
                cotation.Cotes(i).TextLocation = 3
                cotation.Cotes(i).TextOrientation = 2
                cotation.Cotes(i).flechesinversees = False
                cotation.Cotes(i).flecheend = False
            Else
                cotation.nbcotes -= 1
            End If
        End If
        ' As in the polygon routine, the arrays are trimmed to the filled counts and every node
        ' and segment is marked as a border item.
        ReDim Preserve contour.Nodes.x(contour.Nodes.nbnodes), contour.Nodes.y(contour.Nodes.nbnodes), contour.Nodes.onborder(contour.Nodes.nbnodes), contour.Segments.StartNode(contour.Segments.NbSegments), contour.Segments.EndNode(contour.Segments.NbSegments), contour.Segments.onborder(contour.Segments.NbSegments)
        For i = 1 To contour.nodes.nbnodes
            contour.Nodes.onborder(i) = True
        Next i
        For i = 1 To contour.Segments.NbSegments
            contour.Segments.onborder(i) = True
        Next i

    End Sub

End Module
