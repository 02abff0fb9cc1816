' Builds the closed outline of an I-type profile (a single web, or two webs with a hole between
' them) as node and segment lists in contour, and can also fill cotation with dimension lines for
' that outline. The outline is traced by chains of StartPoly, AddLineR, AddArcR and ClosePoly
' calls. The offsets in each chain are relative to the previous point, so each chain must sum back
' to its start before ClosePoly. The AddArcR calls insert the web-to-flange fillets. One test on
' tf1, tf2, b2 and bw picks the outline, and a second test on the same inputs picks the dimension
' layout. Node and segment arrays are over-allocated before tracing, trimmed to the real counts at
' the end, and every node and segment is then flagged as border.
Imports SectionProperties
Partial Module Mod_SectionsParametrees
    '*********************************************************************************************************************************************
    Public Sub SectionIouIImono_Poly(ByRef x0 As Single, ByRef y0 As Single, ByRef h As Single, ByRef b1 As Single, ByRef tf1 As Single, ByRef r1 As Single, _
                                ByRef tw As Single, ByRef b2 As Single, ByRef tf2 As Single, ByRef r2 As Single, ByRef bw As Single, _
                                ByRef discr As Integer, ByRef contour As STR_CONTOUR, ByRef Param As Short, _
                                ByRef cotation As STR_COTATION, ByRef valuecoefdim As Single)
        Dim Ri As Single
        Dim M As Integer
        Dim n As Integer, i As Integer, cmpt As Integer
        Dim Xc As Single, Yc As Single
        Dim r As Single, statut As Integer
        Dim ajustside As Boolean, rayoncalcul As Single, x1 As Single, y1 As Single, x2 As Single, y2 As Single, xc1 As Single, yc1 As Single
        Dim icrinf As Single, jcrinf As Single, EpsJunction As Single
        Dim icrsup As Single, jcrsup As Single
        Dim xinfr1 As Single, yinfr1 As Single, xsupr1 As Single, ysupr1 As Single
        Dim epshu As Single, epshu1 As Single, wcr As Single, wcr1 As Single, Xt As Single
        Dim jt As Integer
        Dim icr As Integer, M1 As Integer, jcr As Integer, N1 As Integer, Yt As Single, jtcr As Integer
        Dim x3 As Single
        Dim xr3 As Single, yr3 As Single, d As Single, xcr3 As Single, ycr3 As Single, xrint As Single, yrint As Single
        Dim r3 As Single
        Dim pntax, pntbx, pntay, pntby As Single
        Dim pntcotex, pntcotey As Single
        ' pour cotation
        Dim Cote As Integer, nbcote As Integer, nbm As Integer, ncot As Integer
        Dim NewCote As Integer, dept As Integer, nbptc As Integer
        Dim alfarev As Single, dist As Single, valuecote As String
        Dim prac As Single, rac As Single, disr As Integer
        Dim normalislope As Boolean, layoutstartpoint As Drawing.PointF, layoutendpoint As Drawing.PointF
        Dim substartpoint As Drawing.PointF, subendpoint As Drawing.PointF, dimstartpoint As Drawing.PointF, dimendpoint As Drawing.PointF
        Dim substartx, substarty, subendx, subendy As Single, dimstartx, dimstarty, dimendx, dimendy As Single
        Dim newpoint As Integer, fond As Boolean, tailletext As Single, textfont As Drawing.Font
        Dim rr1, tt1, rr2, tt2 As Single, tx, ty, hauteur As Single
        Dim textcolor, linecolor As Drawing.Color
        Dim dd1, dd2 As Single, xx, yy, xxi, yyi, xxs, yys As Single

        Dim epshux, epshuy, xt3, yt3, xa, ya As Single
        Dim i1, i2, j1, j2, icrinf2, jcrinf2, icrsup2, jcrsup2 As Integer

        Dim maxrayp As Single, discr1, discr2 As Integer
        Dim xa2, ya2, xa1, ya1 As Single
        Dim xb, yb, xb2, yb2, xb1, yb1 As Single
        Dim xcc, ycc As Single
        Dim rinf, rsup As Single
        Dim m1x, afc, m1y, m2y, m2x, a1, b1x, a2, a2y As Single
        Dim dm1y, hc As Single
        Dim X_c, Y_c, X_inf, Y_inf, X_sup, Y_sup As Single
        Dim X_rad, Y_rad, Bias As Double
        Dim geoProp1 As SectionProperties.SectionGeoPoly

        ' maxrayp is the largest of h, b1 and b2. Every AddArcR call receives it, and it also
        ' scales the dimension offset rac, so spacing follows the overall size of the profile.
        maxrayp = h
        If b1 > maxrayp Then maxrayp = b1
        If b2 > maxrayp Then maxrayp = b2
        ' disr is a copy of discr, and only this copy is passed to AddArcR.
        disr = discr
        ' Counts are reset so the outline traced below starts from an empty contour even when
        ' contour is reused. The later read of x(nbnodes) as the last traced node depends on
        ' counting from zero here.
        contour.nodes.nbnodes = 0
        contour.segments.nbsegments = 0
        ' ReDim bounds are inclusive in VB, so each array gets NMAX + 1 slots before any node
        ' exists. The real sizes are only known after tracing and are applied by the ReDim
        ' Preserve block at the end.
        Dim NMAX As Integer = 2000
        ReDim contour.nodes.x(NMAX)
        ReDim contour.nodes.y(NMAX)
        ReDim contour.segments.startnode(NMAX)
        ReDim contour.segments.endnode(NMAX)
        ' With both flange thicknesses and b2 at zero there is no flange. The outline is a plain
        ' b1 by h rectangle with its lower-left corner at (x0, y0): three relative steps, then
        ' ClosePoly draws the left side.
        If tf1 = 0 And tf2 = 0 And b2 = 0 Then
            StartPoly(x0, y0, contour)
            AddLineR(b1, 0, contour)
            AddLineR(0, h, contour)
            AddLineR(-b1, 0, contour)
            ClosePoly(contour)
        ElseIf bw = 0 Then 'utilisation de cette géométrie imposée
            ' Pas d'ame visible : Profils en L oblique symétrique
            If tf2 > 0 Then
                StartPoly(x0, y0, contour)
                AddLineR(b2, 0, contour)
                AddLineR(0, tf2, contour)
                'Filet et congé
                AddLineR(-(b2 / 2 - tw / 2 - r2), 0, contour)
                AddArcR(r2, -90, -90, disr, maxrayp, contour)
                ' The straight web length h - tf1 - tf2 - r1 - r2 assumes both fillets fit in the
                ' clear height between the flanges. For example h = 200, tf1 = tf2 = 12, r1 = r2 =
                ' 10 gives 156.
                AddLineR(0, h - tf1 - tf2 - r1 - r2, contour)
                AddArcR(r1, -180, -90, disr, maxrayp, contour)
                AddLineR(b1 / 2 - tw / 2 - r1, 0, contour)
                AddLineR(0, tf1, contour)
                ' The step left by b1 spans the whole top flange. Together with the two side steps
                ' of b1/2 - tw/2 - r1, this places its edges at x0 + b2/2 - b1/2 and x0 + b2/2 +
                ' b1/2, so both flanges are centred on x0 + b2/2.
                AddLineR(-b1, 0, contour)
                AddLineR(0, -tf1, contour)
                AddLineR(b1 / 2 - tw / 2 - r1, 0, contour)
                AddArcR(r1, 90, -90, disr, maxrayp, contour)
                'Filet et congé
                AddLineR(0, -(h - tf1 - tf2 - r1 - r2), contour)
                ' This second bottom fillet and the last step left mirror the first pair. The
                ' point therefore returns to (x0, y0 + tf2), and ClosePoly supplies the left edge
                ' of the bottom flange.
                AddArcR(r2, 0, -90, disr, maxrayp, contour)
                AddLineR(-(b2 / 2 - tw / 2 - r2), 0, contour)

                ClosePoly(contour)
            Else
                ' No bottom flange: a stem b2 wide rises from (x0, y0) under a top flange. The
                ' flange edges come out at x0 + b2 - tw/2 - b1/2 and x0 + b2 - tw/2 + b1/2. The
                ' final arc ends at x0 + b2 - tw, and ClosePoly joins that point back to the
                ' start. The flange is therefore centred on the stem, and the stem's left face is
                ' vertical, only when b2 equals tw, which is the case the dimension block tests
                ' for.
                StartPoly(x0, y0, contour)
                AddLineR(b2, 0, contour)
                'Filet et congé
                AddLineR(0, h - tf1 - r1, contour)
                AddArcR(r1, -180, -90, disr, maxrayp, contour)
                AddLineR(b1 / 2 - tw / 2 - r1, 0, contour)
                AddLineR(0, tf1, contour)
                AddLineR(-b1, 0, contour)
                AddLineR(0, -tf1, contour)
                AddLineR(b1 / 2 - tw / 2 - r1, 0, contour)
                AddArcR(r1, 90, -90, disr, maxrayp, contour)

                ClosePoly(contour)
            End If
        Else 'utilisation de cette géométrie imposée
            ' Two webs. The hole's straight top and bottom have lengths bw - 2*tw - 2*r1 and bw -
            ' 2*tw - 2*r2, and this test keeps both positive. Example tw = 8, r1 = 12, r2 = 6: bw
            ' must exceed 16 + 24 = 40. When bw is positive but not large enough, no polygon is
            ' added and contour keeps zero nodes.
            If bw > (2 * tw + Math.Max(2 * r1, 2 * r2)) Then
                ' The bottom flange starts (b1 - b2)/2 to the right of x0. This makes the top
                ' flange span exactly x0 to x0 + b1, with both flanges centred on x0 + b1/2. For
                ' example b1 = 200, b2 = 160 starts at x0 + 20.
                StartPoly(x0 + (b1 - b2) / 2, y0, contour)

                AddLineR(b2, 0, contour)
                AddLineR(0, tf2, contour)
                'Filet et congé
                AddLineR(-(b2 / 2 - bw / 2 - r2), 0, contour)
                AddArcR(r2, -90, -90, disr, maxrayp, contour)
                AddLineR(0, h - tf1 - tf2 - r1 - r2, contour)
                AddArcR(r1, -180, -90, disr, maxrayp, contour)
                AddLineR(b1 / 2 - bw / 2 - r1, 0, contour)
                AddLineR(0, tf1, contour)
                AddLineR(-b1, 0, contour)
                AddLineR(0, -tf1, contour)
                AddLineR(b1 / 2 - bw / 2 - r1, 0, contour)
                AddArcR(r1, 90, -90, disr, maxrayp, contour)
                ' Right after the top-left fillet, the last node is where that fillet meets the
                ' left web's outer face, at x0 + b1/2 - bw/2 and height y0 + h - tf1 - r1. It is
                ' saved to anchor the hole, so this read must stay right after that AddArcR.
                pntax = contour.nodes.x(contour.nodes.nbnodes)
                pntay = contour.nodes.y(contour.nodes.nbnodes)
                'Filet et congé
                AddLineR(0, -(h - tf1 - tf2 - r1 - r2), contour)
                AddArcR(r2, 0, -90, disr, maxrayp, contour)
                AddLineR(-(b2 / 2 - bw / 2 - r2), 0, contour)

                ClosePoly(contour)
                ' The hole is a second closed polygon in the same contour, starting tw to the
                ' right of the saved point on the left web's inner face. Its sides therefore line
                ' up with the straight parts of the webs, and its top fillets also use r1. It runs
                ' right along the top, then down, which is the opposite direction to the outer
                ' outline.
                StartPoly(pntax + tw, pntay, contour)
                AddArcR(r1, 180, -90, disr, maxrayp, contour)
                ' Top of the hole. For example bw = 120, tw = 10, r1 = 15 gives a straight length
                ' of 120 - 20 - 30 = 70, and the second arc brings the point down onto the right
                ' web's inner face.
                AddLineR(bw - 2 * tw - 2 * r1, 0, contour)
                AddArcR(r1, 90, -90, disr, maxrayp, contour)
                'Filet et congé
                AddLineR(0, -(h - tf1 - tf2 - r1 - r2), contour)
                AddArcR(r2, 0, -90, disr, maxrayp, contour)
                ' The bottom of the hole uses r2, so its straight length differs from the top's
                ' whenever r1 and r2 differ. The last arc climbs back to the starting height,
                ' where ClosePoly closes the left side.
                AddLineR(-(bw - 2 * tw - 2 * r2), 0, contour)
                AddArcR(r2, -90, -90, disr, maxrayp, contour)
                ClosePoly(contour)
            End If

        End If

        ' Dimensions are built only when Param is non-zero. Param = 1 writes symbolic labels such
        ' as "b" or "tf1". Any other non-zero value writes the size divided by valuecoefdim as
        ' text: b1 = 150 with valuecoefdim = 10 gives "15".
        If Param <> 0 Then  'cotation
            ' A single Font object is created here, and every dimension entry below references
            ' that same instance.
            textfont = New Drawing.Font("Arial", CSng(COTATIONFONTSIZE))
            textcolor = New Drawing.Color
            linecolor = New Drawing.Color
            textcolor = Drawing.Color.Blue
            linecolor = Drawing.Color.Red
            ' rac is the gap between the outline and its dimension lines, proportional to the
            ' largest profile size. Top-flange widths in the single-web layouts sit at 4/5 of this
            ' gap.
            rac = (maxrayp) / COTATIONRAPSPACE
            ' This layout is chosen from tf1 and tf2 alone, before bw is looked at, and it writes
            ' only a width and a height.
            If tf1 = 0 And tf2 = 0 Then 'i.e. angle à branches égales
                'donc cotés : 2 + 1 = 3 cotés
                cotation.nbcotes = 2
                ' cotes is sized 0 to nbcotes and filled from index 1. This loop, and each later
                ' copy of it, first gives every entry the same defaults: arrows at both ends, not
                ' reversed, red arrows, blue text, location and orientation 2. Each dimension
                ' below then overrides only what differs.
                ReDim cotation.cotes(cotation.nbcotes)
                For n = 1 To cotation.nbcotes
                    cotation.cotes(n).flechestart = True
                    cotation.cotes(n).flecheend = True
                    cotation.cotes(n).flechesinversees = False
                    cotation.cotes(n).flechecolor = linecolor
                    cotation.cotes(n).textlocation = 2
                    cotation.cotes(n).textorientation = 2
                    cotation.cotes(n).textfont = textfont
                    cotation.cotes(n).textcolor = textcolor
                Next
                ' i is the slot being written. It is advanced just before each dimension, so the
                ' filled slots stay contiguous from 1.
                i = 0
                'calcul des cotes
                i = i + 1
                ' Width runs along the bottom at rac below y0. Height runs up the right side at
                ' rac beyond x0 + b1.
                cotation.cotes(i).startpoint.X = x0
                cotation.cotes(i).startpoint.Y = y0 - rac
                cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + b1
                cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                If Param = 1 Then cotation.cotes(i).cotevalue = "b" Else cotation.cotes(i).cotevalue = CStr(b1 / valuecoefdim)
                cotation.cotes(i).textlocation = 2
                cotation.cotes(i).textorientation = 2
                i = i + 1
                cotation.cotes(i).startpoint.X = x0 + b1 + rac
                cotation.cotes(i).startpoint.Y = y0
                cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
                cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + h
                'Cote hauteur
                If Param = 1 Then cotation.cotes(i).cotevalue = "h" Else cotation.cotes(i).cotevalue = CStr((h / valuecoefdim))
                cotation.cotes(i).textlocation = 2
                cotation.cotes(i).textorientation = 2
            ElseIf bw = 0 Then 'utilisation de cette géométrie imposée
                ' Pas d'ame visible : Profils en L oblique symétrique
                If b1 = b2 And tf1 = tf2 And r1 = r2 Then
                    'donc cotés : 5 +1= 6 cotés
                    'cf. imprimante couleur pour les différents existants pour cette géométrie
                    cotation.nbcotes = 5
                    ReDim cotation.cotes(cotation.nbcotes)
                    For n = 1 To cotation.nbcotes
                        cotation.cotes(n).flechestart = True
                        cotation.cotes(n).flecheend = True
                        cotation.cotes(n).flechesinversees = False
                        cotation.cotes(n).flechecolor = linecolor
                        cotation.cotes(n).textlocation = 2
                        cotation.cotes(n).textorientation = 2
                        cotation.cotes(n).textfont = textfont
                        cotation.cotes(n).textcolor = textcolor
                    Next
                    i = 0
                    'calcul des cotes
                    i = i + 1
                    cotation.cotes(i).startpoint.X = x0
                    cotation.cotes(i).startpoint.Y = y0 - rac
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + b2
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                    If Param = 1 Then cotation.cotes(i).cotevalue = "b" Else cotation.cotes(i).cotevalue = CStr((b2) / valuecoefdim)
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2
                    i = i + 1
                    cotation.cotes(i).startpoint.X = x0 + b2 + rac
                    cotation.cotes(i).startpoint.Y = y0
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + h
                    If Param = 1 Then cotation.cotes(i).cotevalue = "h" Else cotation.cotes(i).cotevalue = CStr((h / valuecoefdim))
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2
                    i = i + 1
                    ' Flange thickness sits on a vertical line rac to the left of x0. It overrides
                    ' the default text settings with 0 and reverses the arrows.
                    cotation.cotes(i).startpoint.X = x0 - rac
                    cotation.cotes(i).startpoint.Y = y0
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + tf2
                    If Param = 1 Then cotation.cotes(i).cotevalue = "tf" Else cotation.cotes(i).cotevalue = CStr((tf2 / valuecoefdim))
                    cotation.cotes(i).textlocation = 0
                    cotation.cotes(i).textorientation = 0
                    cotation.cotes(i).flechesinversees = True
                    'Cote epaisseur d'ame
                    i = i + 1
                    ' Web thickness spans the web at mid-height, from its left face x0 + b2/2 -
                    ' tw/2 across a width of tw. For example b2 = 100, tw = 10 runs from x0 + 45
                    ' to x0 + 55.
                    cotation.cotes(i).startpoint.X = x0 + b2 / 2 - tw / 2
                    cotation.cotes(i).startpoint.Y = y0 + h / 2
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + tw
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                    If Param = 1 Then cotation.cotes(i).cotevalue = "tw" Else cotation.cotes(i).cotevalue = CStr((tw / valuecoefdim))
                    cotation.cotes(i).textlocation = 4
                    cotation.cotes(i).textorientation = 2
                    cotation.cotes(i).flechesinversees = True
                    'cote de raccordement :
                    If r2 > 0 Then
                        i = i + 1
                        ' The radius leader starts at the centre of the bottom-left fillet, at
                        ' (web left face - r2, y0 + tf2 + r2). It moves 0.707*r2 in x and
                        ' -0.707*r2 in y: a 45-degree line of length about r2 that ends on the
                        ' arc. Only the end arrow is kept.
                        cotation.cotes(i).startpoint.X = x0 + b2 / 2 - tw / 2 - r2
                        cotation.cotes(i).startpoint.Y = y0 + tf2 + r2
                        cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + 0.707 * r2
                        cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y - 0.707 * r2
                        If Param = 1 Then cotation.cotes(i).cotevalue = "r" Else cotation.cotes(i).cotevalue = CStr(r2 / valuecoefdim)
                        cotation.cotes(i).textlocation = 3
                        cotation.cotes(i).textorientation = 0
                        cotation.cotes(i).flechesinversees = False
                        cotation.cotes(i).flechestart = False
                    Else
                        ' With no fillet the radius dimension is dropped by lowering nbcotes.
                        ' Because it is the last one written, slots 1 to nbcotes stay filled.
                        cotation.nbcotes = cotation.nbcotes - 1
                    End If

                ElseIf ((b1 <> b2) Or (tf1 <> tf2) Or (r1 <> r2)) And Math.Min(tf1, tf2) > 0 And Math.Min(b1, b2) > 0 Then
                    'donc cotés : 7 +1= 8 cotés
                    'cf. imprimante couleur pour les différents existants pour cette géométrie
                    cotation.nbcotes = 8
                    ReDim cotation.cotes(cotation.nbcotes)
                    For n = 1 To cotation.nbcotes
                        cotation.cotes(n).flechestart = True
                        cotation.cotes(n).flecheend = True
                        cotation.cotes(n).flechesinversees = False
                        cotation.cotes(n).flechecolor = linecolor
                        cotation.cotes(n).textlocation = 2
                        cotation.cotes(n).textorientation = 2
                        cotation.cotes(n).textfont = textfont
                        cotation.cotes(n).textcolor = textcolor
                    Next
                    i = 0
                    'calcul des cotes
                    'b1 de l'aile supérieure
                    i = i + 1
                    ' Top flange width, placed 4/5 of rac above the top edge. Its left end x0 -
                    ' (b1 - b2)/2 is the top flange's left edge in the single-web outline: b1 =
                    ' 200, b2 = 100 gives x0 - 50.
                    cotation.cotes(i).startpoint.X = x0 - (b1 - b2) / 2
                    cotation.cotes(i).startpoint.Y = y0 + h + 4 / 5 * rac
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + b1
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                    If Param = 1 Then cotation.cotes(i).cotevalue = "b1" Else cotation.cotes(i).cotevalue = CStr(b1 / valuecoefdim)
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2

                    'b2 de l'aile inférieure
                    i = i + 1
                    ' Bottom flange width at rac below y0. In the single-web outline this flange
                    ' always starts at x0.
                    cotation.cotes(i).startpoint.X = x0
                    cotation.cotes(i).startpoint.Y = y0 - rac
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + b2
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                    If Param = 1 Then cotation.cotes(i).cotevalue = "b2" Else cotation.cotes(i).cotevalue = CStr(b2 / valuecoefdim)
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2

                    i = i + 1
                    ' The height line clears whichever flange reaches further right: the bottom
                    ' one ends at x0 + b2, the top one at x0 + b2 + (b1 - b2)/2. With b1 = 200, b2
                    ' = 100 the top one wins, at x0 + 150.
                    cotation.cotes(i).startpoint.X = x0 + Math.Max(b2, b2 + (b1 - b2) / 2) + rac
                    cotation.cotes(i).startpoint.Y = y0
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + h
                    If Param = 1 Then cotation.cotes(i).cotevalue = "h" Else cotation.cotes(i).cotevalue = CStr((h / valuecoefdim))
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2

                    'cote d'aile supérieure
                    i = i + 1
                    ' Top flange thickness, placed rac left of the top flange's own left edge
                    ' rather than of x0. It stays outside the outline when b1 is wider than b2.
                    cotation.cotes(i).startpoint.X = x0 - (b1 - b2) / 2 - rac
                    cotation.cotes(i).startpoint.Y = y0 + h - tf1
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + tf1
                    If Param = 1 Then cotation.cotes(i).cotevalue = "tf1" Else cotation.cotes(i).cotevalue = CStr(tf1 / valuecoefdim)
                    cotation.cotes(i).textlocation = 0
                    cotation.cotes(i).textorientation = 0
                    cotation.cotes(i).flechesinversees = True

                    'cote d'aile inferieure
                    i = i + 1
                    ' Bottom flange thickness on a vertical line rac to the left of x0, the bottom
                    ' flange's left edge.
                    cotation.cotes(i).startpoint.X = x0 - rac
                    cotation.cotes(i).startpoint.Y = y0
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + tf2
                    If Param = 1 Then cotation.cotes(i).cotevalue = "tf2" Else cotation.cotes(i).cotevalue = CStr((tf2 / valuecoefdim))
                    cotation.cotes(i).textlocation = 0
                    cotation.cotes(i).textorientation = 0
                    cotation.cotes(i).flechesinversees = True

                    'Cote epaisseur d'ame
                    i = i + 1
                    ' Web thickness at mid-height, placed as in the symmetric layout.
                    cotation.cotes(i).startpoint.X = x0 + b2 / 2 - tw / 2
                    cotation.cotes(i).startpoint.Y = y0 + h / 2
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + tw
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                    If Param = 1 Then cotation.cotes(i).cotevalue = "tw" Else cotation.cotes(i).cotevalue = CStr((tw / valuecoefdim))
                    cotation.cotes(i).textlocation = 4
                    cotation.cotes(i).textorientation = 2
                    cotation.cotes(i).flechesinversees = True

                    'cote de raccordement r1:
                    If r1 > 0 Then
                        i = i + 1
                        ' The leader starts at the centre of the top-left fillet, r1 left of the
                        ' web and r1 below the top flange. It goes up and right by 0.707*r1,
                        ' reaching the 45-degree point on that arc.
                        cotation.cotes(i).startpoint.X = x0 + b2 / 2 - tw / 2 - r1
                        cotation.cotes(i).startpoint.Y = y0 + h - tf1 - r1
                        cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + 0.707 * r1
                        cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + 0.707 * r1
                        If Param = 1 Then cotation.cotes(i).cotevalue = "r1" Else cotation.cotes(i).cotevalue = CStr((r1 / valuecoefdim))
                        cotation.cotes(i).textlocation = 3
                        cotation.cotes(i).textorientation = 0
                        cotation.cotes(i).flechesinversees = False
                        cotation.cotes(i).flechestart = False
                    Else
                        cotation.nbcotes = cotation.nbcotes - 1
                    End If
                    'cote de raccordement r2:
                    If r2 > 0 Then
                        i = i + 1
                        cotation.cotes(i).startpoint.X = x0 + b2 / 2 - tw / 2 - r2
                        cotation.cotes(i).startpoint.Y = y0 + tf2 + r2
                        cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + 0.707 * r2
                        cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y - 0.707 * r2
                        If Param = 1 Then cotation.cotes(i).cotevalue = "r2" Else cotation.cotes(i).cotevalue = CStr((r2 / valuecoefdim))
                        cotation.cotes(i).textlocation = 3
                        cotation.cotes(i).textorientation = 0
                        cotation.cotes(i).flechesinversees = False
                        cotation.cotes(i).flechestart = False
                    Else
                        cotation.nbcotes = cotation.nbcotes - 1
                    End If
                ElseIf b2 = tw And tf2 = 0 And r2 = 0 And b1 > tw + 2 * r1 And tf1 > 0 And tw > 0 Then '=> L oblique
                    'donc 5 + 1 = 6 cotes
                    cotation.nbcotes = 5
                    ReDim cotation.cotes(cotation.nbcotes)
                    For n = 1 To cotation.nbcotes
                        cotation.cotes(n).flechestart = True
                        cotation.cotes(n).flecheend = True
                        cotation.cotes(n).flechesinversees = False
                        cotation.cotes(n).flechecolor = linecolor
                        cotation.cotes(n).textlocation = 2
                        cotation.cotes(n).textorientation = 2
                        cotation.cotes(n).textfont = textfont
                        cotation.cotes(n).textcolor = textcolor
                    Next
                    i = 0
                    'calcul des cotes
                    'b1 de l'aile supérieure
                    i = i + 1
                    cotation.cotes(i).startpoint.X = x0 - (b1 - b2) / 2
                    cotation.cotes(i).startpoint.Y = y0 + h + 4 / 5 * rac
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + b1
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                    If Param = 1 Then cotation.cotes(i).cotevalue = "b" Else cotation.cotes(i).cotevalue = CStr(b1 / valuecoefdim)
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2
                    'h de l'âme
                    i = i + 1
                    ' Height line placed as in the unequal-flange layout. With b1 wider than b2
                    ' the max picks the top flange's right edge.
                    cotation.cotes(i).startpoint.X = x0 + Math.Max(b2, b2 + (b1 - b2) / 2) + rac
                    cotation.cotes(i).startpoint.Y = y0
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + h
                    If Param = 1 Then cotation.cotes(i).cotevalue = "h" Else cotation.cotes(i).cotevalue = CStr((h / valuecoefdim))
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2
                    'cote d'aile supérieure
                    i = i + 1
                    cotation.cotes(i).startpoint.X = x0 - (b1 - b2) / 2 - rac
                    cotation.cotes(i).startpoint.Y = y0 + h - tf1
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + tf1
                    If Param = 1 Then cotation.cotes(i).cotevalue = "tf" Else cotation.cotes(i).cotevalue = CStr(tf1 / valuecoefdim)
                    cotation.cotes(i).textlocation = 0
                    cotation.cotes(i).textorientation = 0
                    cotation.cotes(i).flechesinversees = True

                    'Cote epaisseur d'ame
                    i = i + 1
                    ' Since b2 = tw, this starts at x0, so the line spans the whole stem at
                    ' mid-height.
                    cotation.cotes(i).startpoint.X = x0 + b2 / 2 - tw / 2
                    cotation.cotes(i).startpoint.Y = y0 + h / 2
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + tw
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                    If Param = 1 Then cotation.cotes(i).cotevalue = "tw" Else cotation.cotes(i).cotevalue = CStr((tw / valuecoefdim))
                    cotation.cotes(i).textlocation = 4
                    cotation.cotes(i).textorientation = 2
                    cotation.cotes(i).flechesinversees = True
                    'cote de raccordement r1: r entre ame et aile
                    If r1 > 0 Then
                        i = i + 1
                        ' Same fillet-centre leader as the unequal-flange layout. With b2 = tw the
                        ' centre lies at x0 - r1.
                        cotation.cotes(i).startpoint.X = x0 + b2 / 2 - tw / 2 - r1
                        cotation.cotes(i).startpoint.Y = y0 + h - tf1 - r1
                        cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + 0.707 * r1
                        cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + 0.707 * r1
                        If Param = 1 Then cotation.cotes(i).cotevalue = "r" Else cotation.cotes(i).cotevalue = CStr((r1 / valuecoefdim))
                        cotation.cotes(i).textlocation = 3
                        cotation.cotes(i).textorientation = 0
                        cotation.cotes(i).flechesinversees = False
                        cotation.cotes(i).flechestart = False
                    Else
                        cotation.nbcotes = cotation.nbcotes - 1
                    End If
                End If
            Else
                ' Two webs with identical flanges: six slots, for b, h, tf, tw, r and bw. The
                ' width test repeats the outline's, so these dimensions are only produced when a
                ' hole was traced.
                If bw > (2 * tw + Math.Max(2 * r1, 2 * r2)) And b1 = b2 And r1 = r2 And tf1 = tf2 Then
                    'donc cotés : 4 +2 = 6 cotés
                    cotation.nbcotes = 6
                    ReDim cotation.cotes(cotation.nbcotes)
                    For n = 1 To cotation.nbcotes
                        cotation.cotes(n).flechestart = True
                        cotation.cotes(n).flecheend = True
                        cotation.cotes(n).flechesinversees = False
                        cotation.cotes(n).flechecolor = linecolor
                        cotation.cotes(n).textlocation = 2
                        cotation.cotes(n).textorientation = 2
                        cotation.cotes(n).textfont = textfont
                        cotation.cotes(n).textcolor = textcolor
                    Next
                    i = 0
                    'calcul des cotes
                    'Cote largeur
                    i = i + 1
                    ' Bottom width b2 from x0. With b1 = b2 the bottom flange starts at x0 in the
                    ' two-web outline.
                    cotation.cotes(i).startpoint.X = x0
                    cotation.cotes(i).startpoint.Y = y0 - rac
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + b2
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                    If Param = 1 Then cotation.cotes(i).cotevalue = "b" Else cotation.cotes(i).cotevalue = CStr(b2 / valuecoefdim)
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2
                    'Cote hauteur
                    i = i + 1
                    cotation.cotes(i).startpoint.X = x0 + b2 + rac
                    cotation.cotes(i).startpoint.Y = y0
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + h
                    If Param = 1 Then cotation.cotes(i).cotevalue = "h" Else cotation.cotes(i).cotevalue = CStr(h / valuecoefdim)
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2
                    'cote d'aile
                    i = i + 1
                    ' Flange thickness taken on the bottom flange, rac to the left of x0.
                    cotation.cotes(i).startpoint.X = x0 - rac
                    cotation.cotes(i).startpoint.Y = y0
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + tf2
                    If Param = 1 Then cotation.cotes(i).cotevalue = "tf" Else cotation.cotes(i).cotevalue = CStr(tf2 / valuecoefdim)
                    cotation.cotes(i).textlocation = 0
                    cotation.cotes(i).textorientation = 0
                    cotation.cotes(i).flechesinversees = True
                    ' cote epaisseur d'ame tw
                    i = i + 1
                    ' Web thickness is measured on the right web at 3/8 of the height, from its
                    ' inner face x0 + b2/2 + bw/2 - tw to its outer face. With b1 = b2 the
                    ' outline's centre x0 + b1/2 equals x0 + b2/2.
                    cotation.cotes(i).startpoint.X = x0 + b2 / 2 + bw / 2 - tw
                    cotation.cotes(i).startpoint.Y = y0 + 3 * h / 8
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + tw
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                    If Param = 1 Then cotation.cotes(i).cotevalue = "tw" Else cotation.cotes(i).cotevalue = CStr(tw / valuecoefdim)
                    cotation.cotes(i).textlocation = 4
                    cotation.cotes(i).textorientation = 2
                    cotation.cotes(i).flechesinversees = True
                    'cote de raccordement :r entre ame et aile
                    If r2 > 0 Then
                        i = i + 1
                        ' The leader starts at the centre of the outer bottom-left fillet, r2 to
                        ' the left of the left web's outer face x0 + b2/2 - bw/2 and r2 above the
                        ' flange.
                        cotation.cotes(i).startpoint.X = x0 + b2 / 2 - bw / 2 - r2
                        cotation.cotes(i).startpoint.Y = y0 + tf2 + r2
                        cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + 0.707 * r2
                        cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y - 0.707 * r2
                        If Param = 1 Then cotation.cotes(i).cotevalue = "r" Else cotation.cotes(i).cotevalue = CStr((r2 / valuecoefdim))
                        cotation.cotes(i).textlocation = 3
                        cotation.cotes(i).textorientation = 0
                        cotation.cotes(i).flechesinversees = False
                        cotation.cotes(i).flechestart = False
                    Else
                        ' Here the radius is not the last dimension. Skipping it lowers nbcotes,
                        ' and bw, written next with i + 1, takes its slot, so slots 1 to 5 stay
                        ' filled.
                        cotation.nbcotes = cotation.nbcotes - 1
                    End If
                    'bw
                    i = i + 1
                    ' Overall web span bw, between the outer web faces, at 5/8 of the height. The
                    ' tw line sits at 3/8.
                    cotation.cotes(i).startpoint.X = x0 + b2 / 2 - bw / 2
                    cotation.cotes(i).startpoint.Y = y0 + 5 * h / 8
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + bw
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                    If Param = 1 Then cotation.cotes(i).cotevalue = "bw" Else cotation.cotes(i).cotevalue = CStr((bw / valuecoefdim))
                    cotation.cotes(i).flechesinversees = True
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2
                ElseIf bw > (2 * tw + Math.Max(2 * r1, 2 * r2)) Then
                    'donc cotés : 7+2 = 9 cotés
                    cotation.nbcotes = 9
                    ReDim cotation.cotes(cotation.nbcotes)
                    For n = 1 To cotation.nbcotes
                        cotation.cotes(n).flechestart = True
                        cotation.cotes(n).flecheend = True
                        cotation.cotes(n).flechesinversees = False
                        cotation.cotes(n).flechecolor = linecolor
                        cotation.cotes(n).textlocation = 2
                        cotation.cotes(n).textorientation = 2
                        cotation.cotes(n).textfont = textfont
                        cotation.cotes(n).textcolor = textcolor
                    Next
                    i = 0
                    'calcul des cotes
                    'Cote hauteur
                    i = i + 1
                    ' The height line is offset by rac from whichever flange reaches further to
                    ' the right: the top one at x0 + b1, the bottom one at x0 + (b1 + b2)/2.
                    cotation.cotes(i).startpoint.X = x0 + Math.Max(b1, (b1 + b2) / 2) + rac
                    cotation.cotes(i).startpoint.Y = y0
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + h
                    If Param = 1 Then cotation.cotes(i).cotevalue = "h" Else cotation.cotes(i).cotevalue = CStr(h / valuecoefdim)
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2
                    'Cote largeur sup
                    i = i + 1
                    ' Top width at rac above the top edge. In this outline the top flange starts
                    ' exactly at x0.
                    cotation.cotes(i).startpoint.X = x0
                    cotation.cotes(i).startpoint.Y = y0 + h + rac
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + b1
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                    If Param = 1 Then cotation.cotes(i).cotevalue = "b1" Else cotation.cotes(i).cotevalue = CStr(b1 / valuecoefdim)
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2
                    'Cote largeur inf
                    i = i + 1
                    ' Bottom width starts at the bottom flange's left edge. For example b1 = 240,
                    ' b2 = 200 gives x0 + 20.
                    cotation.cotes(i).startpoint.X = x0 + (b1 - b2) / 2
                    cotation.cotes(i).startpoint.Y = y0 - rac
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + b2
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                    If Param = 1 Then cotation.cotes(i).cotevalue = "b2" Else cotation.cotes(i).cotevalue = CStr(b2 / valuecoefdim)
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2
                    'Cote d'aile
                    'cote d'aile supérieure 'cote d'aile inferieure
                    i = i + 1
                    ' Both flange thicknesses share the vertical line x0 - rac, one at the top of
                    ' the section and one at the bottom. They use text location 3 and 4
                    ' respectively, with orientation 1.
                    cotation.cotes(i).startpoint.X = x0 - rac
                    cotation.cotes(i).startpoint.Y = y0 + h - tf1
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + tf1
                    If Param = 1 Then cotation.cotes(i).cotevalue = "tf1" Else cotation.cotes(i).cotevalue = CStr(tf1 / valuecoefdim)
                    cotation.cotes(i).textlocation = 3
                    cotation.cotes(i).textorientation = 1
                    cotation.cotes(i).flechesinversees = True
                    i = i + 1
                    cotation.cotes(i).startpoint.X = x0 - rac
                    cotation.cotes(i).startpoint.Y = y0
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + tf2
                    If Param = 1 Then cotation.cotes(i).cotevalue = "tf2" Else cotation.cotes(i).cotevalue = CStr(tf2 / valuecoefdim)
                    cotation.cotes(i).textlocation = 4
                    cotation.cotes(i).textorientation = 1
                    cotation.cotes(i).flechesinversees = True
                    'cote epaisseur d'ame tw
                    i = i + 1
                    ' Right web at 3/8 of the height, from its inner face x0 + b1/2 + bw/2 - tw to
                    ' its outer face.
                    cotation.cotes(i).startpoint.X = x0 + b1 / 2 + bw / 2 - tw
                    cotation.cotes(i).startpoint.Y = y0 + 3 * h / 8
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + tw
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                    If Param = 1 Then cotation.cotes(i).cotevalue = "tw" Else cotation.cotes(i).cotevalue = CStr(tw / valuecoefdim)
                    cotation.cotes(i).textlocation = 4
                    cotation.cotes(i).textorientation = 2
                    cotation.cotes(i).flechesinversees = True
                    'cote de raccordement : ame aile r1 et r2
                    If r1 > 0 Then
                        i = i + 1
                        ' The leaders start at the centres of the outer left fillets. The top one
                        ' lies r1 left of the web and r1 below the top flange and points up-right.
                        ' The bottom one lies r2 left of the web and r2 above the bottom flange
                        ' and points down-right.
                        cotation.cotes(i).startpoint.X = x0 + b1 / 2 - bw / 2 - r1
                        cotation.cotes(i).startpoint.Y = y0 + h - tf1 - r1
                        cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + 0.707 * r1
                        cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + 0.707 * r1
                        If Param = 1 Then cotation.cotes(i).cotevalue = "r1" Else cotation.cotes(i).cotevalue = CStr((r1 / valuecoefdim))
                        cotation.cotes(i).textlocation = 3
                        cotation.cotes(i).textorientation = 0
                        cotation.cotes(i).flechesinversees = False
                        cotation.cotes(i).flechestart = False
                    Else
                        cotation.nbcotes = cotation.nbcotes - 1
                    End If
                    ' Each missing radius lowers nbcotes by one, and the following dimensions
                    ' close the gap. For example r1 = 0 and r2 = 0 leaves seven slots, with bw in
                    ' slot 7.
                    If r2 > 0 Then
                        i = i + 1
                        cotation.cotes(i).startpoint.X = x0 + b1 / 2 - bw / 2 - r2
                        cotation.cotes(i).startpoint.Y = y0 + tf2 + r2
                        cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + 0.707 * r2
                        cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y - 0.707 * r2
                        If Param = 1 Then cotation.cotes(i).cotevalue = "r2" Else cotation.cotes(i).cotevalue = CStr((r2 / valuecoefdim))
                        cotation.cotes(i).textlocation = 3
                        cotation.cotes(i).textorientation = 0
                        cotation.cotes(i).flechesinversees = False
                        cotation.cotes(i).flechestart = False
                    Else
                        cotation.nbcotes = cotation.nbcotes - 1
                    End If
                    'bw
                    i = i + 1
                    cotation.cotes(i).startpoint.X = x0 + b1 / 2 - bw / 2
                    cotation.cotes(i).startpoint.Y = y0 + 5 * h / 8
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + bw
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
                    If Param = 1 Then cotation.cotes(i).cotevalue = "bw" Else cotation.cotes(i).cotevalue = CStr(bw / valuecoefdim)
                    cotation.cotes(i).flechesinversees = True
                    cotation.cotes(i).textlocation = 2
                    cotation.cotes(i).textorientation = 2
                Else
                    'trop mince pour cotation
                End If
            End If
        End If
        ' The arrays are trimmed to the real counts, and Preserve keeps the traced coordinates and
        ' connectivity. The onborder arrays get the same bounds here, giving one flag per node and
        ' per segment.
        ReDim Preserve contour.nodes.x(contour.nodes.nbnodes)
        ReDim Preserve contour.nodes.y(contour.nodes.nbnodes)
        ReDim Preserve contour.nodes.onborder(contour.nodes.nbnodes)
        ReDim Preserve contour.segments.startnode(contour.segments.nbsegments)
        ReDim Preserve contour.segments.endnode(contour.segments.nbsegments)
        ReDim Preserve contour.segments.onborder(contour.segments.nbsegments)
        ' The loops start at 1, matching the use of index nbnodes as the last node. Every node and
        ' segment, of the outer outline and of the hole alike, is marked as border.
        For i = 1 To contour.nodes.nbnodes
            contour.nodes.onborder(i) = True
        Next
        For i = 1 To contour.segments.nbsegments
            contour.segments.onborder(i) = True
        Next i
    End Sub
End Module
