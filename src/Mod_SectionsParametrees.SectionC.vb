' Builds the closed outline of a C (channel) cross-section as a polyline of straight and arc
' steps, one routine for parallel flanges and one for sloped inner flange faces, and can also fill
' a set of dimension annotations for the same shape. Each routine resets the contour counters,
' sizes its node and segment arrays to 1000 entries, traces the outline with StartPoly, AddLineR,
' AddArcR and ClosePoly, and then trims the arrays to the counts those helpers leave behind. Every
' node and segment is then flagged as lying on the border. When Param is not zero, the cotation
' array is filled. With Param = 1 the labels are symbols; any other nonzero value gives numbers
' divided by valuecoefdim.
Option Strict Off
Option Explicit On

Imports System.Math
Imports SectionProperties

Partial Module Mod_SectionsParametrees

#Region "Section parallele"
    ''' <summary>
    ''' Traces a parallel-flange channel whose bounding box runs from x0 to x0+b and from y0 to
    ''' y0+h, whatever the reference comment says. r rounds the inner tip of each flange, ri is the
    ''' root fillet between web and flange, and re rounds the two outer corners at the back of the
    ''' web. discr is passed to every arc, and wmax = max(h, b) is passed alongside it.
    ''' </summary>
    Public Sub SectionCparallele_Poly(ByRef x0 As Single, ByRef y0 As Single, ByRef h As Single, ByRef b As Single, _
    ByRef tf As Single, ByRef tw As Single, ByRef r As Single, ByRef ri As Single, ByRef re As Single, _
    ByRef discr As Integer, ByRef contour As STR_CONTOUR, ByRef Param As Short, ByRef cotation As STR_COTATION, ByRef valuecoefdim As Single)
        '++
        'Section C parallèle
        'Point de référence: centre h x b
        '--

        Dim wmax As Single
        Dim i As Short
        Dim Param1 As Integer
        Dim nbnodesmax, nbsegmentsmaxx As Integer
        Dim coefText As Single

        Dim fonthCot As Drawing.Font
        Dim backColorCot As Color
        Dim cColorCot As Color
        '
        Param1 = discr
        wmax = System.Math.Max(h, b)

        ' Resetting the counts before the ReDim calls makes StartPoly begin from an empty contour.
        ' Any outline left from an earlier call is discarded.
        contour.nodes.nbnodes = 0
        contour.segments.nbsegments = 0
        nbnodesmax = 1000
        ReDim contour.nodes.x(nbnodesmax)
        ReDim contour.nodes.y(nbnodesmax)
        nbsegmentsmaxx = 1000
        ReDim contour.segments.startnode(nbsegmentsmaxx)
        ReDim contour.segments.endnode(nbsegmentsmaxx)

        '## Section C parallèle
        StartPoly((x0 + b), y0, contour)
        ' The outline starts at the bottom-right flange tip (x0+b, y0) and runs counter-clockwise.
        ' The relative steps add up exactly: going up the right side, (tf−r) + r + ri +
        ' (h−2ri−2tf) + ri + r + (tf−r) = h.
        AddLineR(0, tf - r, contour)
        AddArcR(r, 0, 90, Param1, wmax, contour)
        ' The lower flange inner face runs left by b−r−tw−ri. With the r arc (−r) and the ri arc
        ' (−ri), this puts the web inner face at x0+tw, since x0+b−r−(b−r−tw−ri)−ri = x0+tw.
        AddLineR(-(b - r - tw - ri), 0, contour)
        AddArcR(ri, -90, -90, Param1, wmax, contour)
        ' This is the straight part of the web inner face. It is shortened by both flange
        ' thicknesses and both root fillets, so it only stays positive while h > 2·tf + 2·ri.
        AddLineR(0, h - 2 * ri - 2 * tf, contour)
        AddArcR(ri, 180, -90, Param1, wmax, contour)
        AddLineR(b - r - tw - ri, 0, contour)
        AddArcR(r, -90, 90, Param1, wmax, contour)
        AddLineR(0, tf - r, contour)
        ' The top edge goes left by b−re, stopping short of the back corner so that the re arc can
        ' turn the corner down the web back.
        AddLineR(-b + re, 0, contour)
        AddArcR(re, 90, 90, Param1, wmax, contour)
        AddLineR(0, -(h - 2 * re), contour)
        AddArcR(re, 180, 90, Param1, wmax, contour)
        ' No explicit bottom edge is drawn. After the re arc the position is (x0+re, y0), and the
        ' closing segment back to the start node forms the bottom edge.
        ClosePoly(contour)
        '
        '## Cotation section C parallèle
        If Param <> 0 Then
            '## Paramètres de la section en cours d'utilisation
            fonthCot = New Drawing.Font("Arial", COTATIONFONTSIZE)
            backColorCot = New Color
            cColorCot = New Color
            backColorCot = Color.Blue
            cColorCot = Color.Red
            ' coefText is the offset that places the h and b dimension lines outside the section,
            ' proportional to the larger of h and b.
            coefText = wmax / COTATIONRAPSPACE
            'Paramètre de la cotation
            cotation.nbcotes = 7
            ' Seven slots cover h, b, tw, tf, r, ri and re. Every slot first gets the default
            ' arrows, font and colours, and the code below then overrides only what differs per
            ' dimension.
            ReDim cotation.cotes(cotation.nbcotes)
            For i = 1 To cotation.nbcotes
                cotation.cotes(i).flechestart = True
                cotation.cotes(i).flecheend = True
                cotation.cotes(i).flechesinversees = False
                cotation.cotes(i).flechecolor = cColorCot
                cotation.cotes(i).textlocation = 2
                cotation.cotes(i).textorientation = 2
                cotation.cotes(i).textfont = fonthCot
                cotation.cotes(i).textcolor = backColorCot
            Next

            ' i only advances for dimensions that are actually written. A zero radius leaves its
            ' slot unused and lowers nbcotes, so the filled entries always stay packed at
            ' 1..nbcotes.
            i = 0
            'Cotation de h
            i = i + 1
            ' The h dimension is vertical, one coefText to the left of the web back, spanning y0
            ' to y0+h.
            cotation.cotes(i).startpoint.X = x0 - coefText
            cotation.cotes(i).startpoint.Y = y0
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + h
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "h"
            Else
                cotation.cotes(i).cotevalue = CStr(h / valuecoefdim)
            End If
            cotation.cotes(i).textlocation = 2
            cotation.cotes(i).textorientation = 2
            'Cotation de b
            i = i + 1
            cotation.cotes(i).startpoint.X = x0
            cotation.cotes(i).startpoint.Y = y0 - coefText
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + b
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "b"
            Else
                cotation.cotes(i).cotevalue = CStr(b / valuecoefdim)
            End If
            cotation.cotes(i).textlocation = 2
            cotation.cotes(i).textorientation = 2
            'Cotations de tw
            i = i + 1
            cotation.cotes(i).startpoint.X = x0
            ' tw is measured across the web at half height, from the outer face x0 to the inner
            ' face x0+tw.
            cotation.cotes(i).startpoint.Y = y0 + h / 2
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + tw
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
            If Param = 1 Then
                cotation.cotes(i).cotevalue = " tw"
            Else
                cotation.cotes(i).cotevalue = CStr(tw / valuecoefdim)
            End If
            cotation.cotes(i).textlocation = 4
            cotation.cotes(i).textorientation = 2
            cotation.cotes(i).flechesinversees = True
            'Cotation horizontal de tf
            i = i + 1
            ' tf is measured on the lower flange at two thirds of b plus the text offset, from y0
            ' to y0+tf.
            cotation.cotes(i).startpoint.X = x0 + 2 * b / 3 + coefText
            cotation.cotes(i).startpoint.Y = y0
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + tf
            If Param = 1 Then
                cotation.cotes(i).cotevalue = " tf"
            Else
                cotation.cotes(i).cotevalue = CStr(tf / valuecoefdim)
            End If
            cotation.cotes(i).textlocation = 4
            cotation.cotes(i).textorientation = 2
            cotation.cotes(i).flechesinversees = True
            'Cotation de r
            If r > 0 Then
                i = i + 1
                ' The r leader starts at the centre of the lower tip arc, (x0+b−r, y0+tf−r). It
                ' ends on the arc at 45°, since 0.707 ≈ cos 45°, and flechestart = False puts the
                ' single arrow on the arc.
                cotation.cotes(i).startpoint.X = x0 + b - r
                cotation.cotes(i).startpoint.Y = y0 + tf - r
                cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + 0.707 * r
                cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + 0.707 * r
                If Param = 1 Then
                    cotation.cotes(i).cotevalue = " r"
                Else
                    cotation.cotes(i).cotevalue = CStr(r / valuecoefdim)
                End If
                cotation.cotes(i).textlocation = 4
                cotation.cotes(i).textorientation = 2
                cotation.cotes(i).flechesinversees = False
                cotation.cotes(i).flechestart = False
            Else : cotation.nbcotes = cotation.nbcotes - 1
            End If
            '
            'Cotation de ri
            If ri > 0 Then
                i = i + 1
                ' This leader runs the other way. Its end is the centre of the lower root fillet,
                ' (x0+tw+ri, y0+tf+ri), and its start is the point on the fillet at 45°, so
                ' flecheend = False leaves the arrow on the arc.
                cotation.cotes(i).startpoint.X = x0 + tw + ri - 0.707 * ri
                cotation.cotes(i).startpoint.Y = y0 + tf + ri - 0.707 * ri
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
            Else : cotation.nbcotes = cotation.nbcotes - 1
            End If
            '
            'Cotation de re
            If re > 0 Then
                i = i + 1
                ' As with ri, this leader goes from the lower-left outer corner arc at 45° to its
                ' centre (x0+re, y0+re).
                cotation.cotes(i).startpoint.X = x0 + re - 0.707 * re
                cotation.cotes(i).startpoint.Y = y0 + re - 0.707 * re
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
            Else : cotation.nbcotes = cotation.nbcotes - 1
            End If
        End If
        '

        'Resizing the contour arrays
        ReDim Preserve contour.nodes.x(contour.nodes.nbnodes)
        ' The arrays are cut to exactly nbnodes and nbsegments; the onborder arrays get the same
        ' bounds here. The later loops use indices 1..n, so index 0 is never flagged by them.
        ReDim Preserve contour.nodes.y(contour.nodes.nbnodes)
        ReDim Preserve contour.nodes.onborder(contour.nodes.nbnodes)
        ReDim Preserve contour.segments.startnode(contour.segments.nbsegments)
        ReDim Preserve contour.segments.endnode(contour.segments.nbsegments)
        ReDim Preserve contour.segments.onborder(contour.segments.nbsegments)

        'Boundary nodes and segments
        For i = 1 To contour.nodes.nbnodes
            ' The shape is a single closed outline, so every node and every segment of it is
            ' marked as boundary.
            contour.nodes.onborder(i) = True
        Next
        For i = 1 To contour.segments.nbsegments
            contour.segments.onborder(i) = True
        Next

    End Sub
#End Region

#Region "Section inclinée"
    ''' <summary>
    ''' This routine gives the same channel outline, but with flange inner faces sloped at pbeta (a
    ''' tangent: 0.08 means 8%). tf is the flange thickness measured at horizontal distance u from
    ''' the tip, and d is the height of the straight part of the tip face that results from it.
    ''' </summary>
    Public Sub SectionCincline_Poly(ByRef x0 As Single, ByRef y0 As Single, ByRef h As Single, ByRef b As Single, _
    ByRef tf As Single, ByRef u As Single, ByRef pbeta As Single, _
    ByRef tw As Single, ByRef r As Single, ByRef ri As Single, ByRef re As Single, ByRef discr As Integer, _
    ByRef contour As STR_CONTOUR, ByRef Param As Short, ByRef cotation As STR_COTATION, ByRef valuecoefdim As Single)
        '
        'Section C inclinée
        'Point de référence: centre h x b

        Dim wmax, beta, alpha, d As Single
        Dim i As Short
        Dim Param1 As Integer
        Dim nbnodesmax, nbsegmentsmaxx As Integer
        Dim rd, RI1, RI2 As Single
        Dim coefText As Single
        Dim fonthCot As Drawing.Font
        Dim backColorCot As Color
        Dim cColorCot As Color
        '
        Param1 = discr
        wmax = System.Math.Max(h, b)
        ' beta is the slope angle in radians, and alpha is the same angle in degrees, for the
        ' AddArcR angle arguments.
        beta = ATan(pbeta)
        alpha = beta * 180 / PI
        ' d is tf minus what the tip arc and the sloped face rise before distance u. The tip arc
        ' sweeps 90°−alpha and rises r·sin(π/2−β); it moves r·(1−cos(π/2−β)) inward, and the rest
        ' of u climbs at tan β. Example: tf=10, r=5, u=40, pbeta=0.08 gives 10 − 4.984 −
        ' 35.399·0.08 ≈ 2.184.
        d = tf - r * Sin(PI / 2 - beta) - (u - r * (1 - Cos(PI / 2 - beta))) * Tan(beta)
        contour.nodes.nbnodes = 0
        contour.segments.nbsegments = 0
        nbnodesmax = 1000
        ReDim contour.nodes.x(nbnodesmax)
        ReDim contour.nodes.y(nbnodesmax)
        nbsegmentsmaxx = 1000
        ReDim contour.segments.startnode(nbsegmentsmaxx)
        ReDim contour.segments.endnode(nbsegmentsmaxx)

        StartPoly((x0 + b), y0, contour)
        AddLineR(0, d, contour)
        ' The tip arc turns only 90°−alpha, leaving the tangent along the sloped inner face
        ' instead of horizontal.
        AddArcR(r, 0, 90 - alpha, Param1, wmax, contour)
        ' RI1 is the horizontal run of the sloped face between the two arcs, and RI2 = RI1·pbeta
        ' is its rise. Both arcs take up (r+ri)·(1−cos(π/2−β)) horizontally, so subtracting that
        ' puts the web inner face exactly at x0+tw.
        RI1 = b - tw - (r + ri) * (1 - Cos(PI / 2 - beta))
        RI2 = RI1 * pbeta
        ' rd is the height from y0 to where the straight web face begins. It is the sum of d, the
        ' slope rise and the vertical extent of both arcs, and the web line below uses h−2·rd
        ' because the upper flange mirrors the lower one.
        rd = d + RI2 + (r + ri) * Sin(PI / 2 - beta)
        AddLineR(-RI1, RI2, contour)
        AddArcR(ri, -90 - alpha, -90 + alpha, Param1, wmax, contour)
        AddLineR(0, h - 2 * rd, contour)
        AddArcR(ri, 180, -90 + alpha, Param1, wmax, contour)
        ' The upper flange face is drawn going right and up by the same RI1 and RI2, giving the
        ' mirror image of the lower slope. The tip arc and d line then bring the outline to y0+h.
        AddLineR(RI1, RI2, contour)
        AddArcR(r, -90 + alpha, 90 - alpha, Param1, wmax, contour)
        AddLineR(0, d, contour)
        ' The back of the web with its two re corners is traced exactly as in the parallel
        ' section, and ClosePoly again supplies the bottom edge.
        AddLineR(-b + re, 0, contour)
        AddArcR(re, 90, 90, Param1, wmax, contour)
        AddLineR(0, -(h - 2 * re), contour)
        AddArcR(re, 180, 90, Param1, wmax, contour)
        ClosePoly(contour)
        '
        'Cotation
        If Param <> 0 Then
            '## Paramètres de la section en cours d'utilisation
            fonthCot = New Drawing.Font("Arial", COTATIONFONTSIZE)
            backColorCot = New Color
            cColorCot = New Color
            backColorCot = Color.Blue
            cColorCot = Color.Red
            coefText = wmax / COTATIONRAPSPACE
            'Paramètre de la cotation
            cotation.nbcotes = 10
            ReDim cotation.cotes(cotation.nbcotes)
            For i = 1 To cotation.nbcotes
                cotation.cotes(i).flechestart = True
                cotation.cotes(i).flecheend = True
                cotation.cotes(i).flechesinversees = False
                cotation.cotes(i).flechecolor = cColorCot
                cotation.cotes(i).textlocation = 2
                cotation.cotes(i).textorientation = 2
                cotation.cotes(i).textfont = fonthCot
                cotation.cotes(i).textcolor = backColorCot
            Next

            i = 0
            'Cotation de h
            i = i + 1
            ' h sits at 1.5·coefText, further out than in the parallel case, which gives more
            ' spacing from the outline.
            cotation.cotes(i).startpoint.X = x0 - 1.5 * coefText
            cotation.cotes(i).startpoint.Y = y0
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + h
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "h"
            Else
                cotation.cotes(i).cotevalue = CStr(h / valuecoefdim)
            End If
            cotation.cotes(i).textlocation = 2
            cotation.cotes(i).textorientation = 2
            'Cotation de b
            i = i + 1
            cotation.cotes(i).startpoint.X = x0
            cotation.cotes(i).startpoint.Y = y0 - coefText
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + b
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "b"
            Else
                cotation.cotes(i).cotevalue = CStr(b / valuecoefdim)
            End If
            cotation.cotes(i).textlocation = 2
            cotation.cotes(i).textorientation = 2
            'Cotations de tw
            i = i + 1
            cotation.cotes(i).startpoint.X = x0
            cotation.cotes(i).startpoint.Y = y0 + h / 2
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + tw
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
            If Param = 1 Then
                cotation.cotes(i).cotevalue = " tw"
            Else
                cotation.cotes(i).cotevalue = CStr(tw / valuecoefdim)
            End If
            cotation.cotes(i).textlocation = 4
            cotation.cotes(i).textorientation = 2
            cotation.cotes(i).flechesinversees = True
            'Cotation de u
            i = i + 1
            ' u is drawn just below the upper flange, from x0+b−u to the tip. This is the distance
            ' at which tf is measured.
            cotation.cotes(i).startpoint.X = x0 + b - u
            cotation.cotes(i).startpoint.Y = y0 + h - tf - coefText
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + u
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
            If Param = 1 Then
                cotation.cotes(i).cotevalue = " u"
            Else
                cotation.cotes(i).cotevalue = CStr(u / valuecoefdim)
            End If
            cotation.cotes(i).textlocation = 2
            cotation.cotes(i).textorientation = 2
            cotation.cotes(i).flechesinversees = False
            'Cotation de tf
            i = i + 1
            ' tf is measured vertically at x0+b−u on the upper flange, which matches the
            ' definition used to compute d.
            cotation.cotes(i).startpoint.X = x0 + b - u
            cotation.cotes(i).startpoint.Y = y0 + h - tf
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + tf
            If Param = 1 Then
                cotation.cotes(i).cotevalue = " tf"
            Else
                cotation.cotes(i).cotevalue = CStr(tf / valuecoefdim)
            End If
            cotation.cotes(i).textlocation = 4
            cotation.cotes(i).textorientation = 0
            cotation.cotes(i).flechesinversees = True
            'Cotation de d
            If d > 0 Then
                i = i + 1
                ' d is shown on the right of the tip, from y0 to y0+d. Its number is formatted to
                ' three decimals because it is derived, not entered.
                cotation.cotes(i).startpoint.X = x0 + b + 1.5 * coefText
                cotation.cotes(i).startpoint.Y = y0
                cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
                cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + d
                If Param = 1 Then
                    cotation.cotes(i).cotevalue = " d"
                Else
                    cotation.cotes(i).cotevalue = Format(d / valuecoefdim, "0.000")
                End If
                cotation.cotes(i).textlocation = 4
                cotation.cotes(i).textorientation = 2
                cotation.cotes(i).flechesinversees = True
            Else
                cotation.nbcotes = cotation.nbcotes - 1
            End If
            'Cotation de p
            i = i + 1
            ' The slope marker is placed at the middle of the lower sloped face, at half of RI1
            ' and RI2 beyond the tip arc. It is drawn 2·tw long with one arrow.
            cotation.cotes(i).startpoint.X = x0 + tw + ri * (1 - Cos(PI / 2 - beta)) + RI1 / 2
            cotation.cotes(i).startpoint.Y = y0 + d + r * Sin(PI / 2 - beta) + RI2 / 2
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + 2 * tw
            If Param = 1 Then
                cotation.cotes(i).cotevalue = " p%"
            Else
                ' The slope is shown as a percentage of pbeta itself and is not divided by
                ' valuecoefdim, since it is a ratio: 0.08 shows as "8.0%".
                cotation.cotes(i).cotevalue = Format(pbeta, "0.0%")

            End If
            cotation.cotes(i).textlocation = 4
            cotation.cotes(i).textorientation = 0
            cotation.cotes(i).flecheend = False
            cotation.cotes(i).flechesinversees = False
            'Cotation de r
            If r > 0 Then
                i = i + 1
                ' The centre of the lower tip arc lies at (x0+b−r, y0+d), directly left of the top
                ' of the d line. The leader goes from there to the arc at 45°.
                cotation.cotes(i).startpoint.X = x0 + b - r
                cotation.cotes(i).startpoint.Y = y0 + d
                cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + 0.707 * r
                cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + 0.707 * r
                If Param = 1 Then
                    cotation.cotes(i).cotevalue = " r"
                Else
                    cotation.cotes(i).cotevalue = CStr(r / valuecoefdim)
                End If
                cotation.cotes(i).textlocation = 4
                cotation.cotes(i).textorientation = 2
                cotation.cotes(i).flechesinversees = False
                cotation.cotes(i).flechestart = False
            Else : cotation.nbcotes = cotation.nbcotes - 1
            End If
            '
            'Cotation de ri
            If ri > 0 Then
                i = i + 1
                cotation.cotes(i).startpoint.X = x0 + tw + ri - 0.707 * ri
                ' The leader ends at (x0+tw+ri, y0+rd). This is the root-fillet centre level with
                ' the start of the straight web face, and the arrow sits on the fillet.
                cotation.cotes(i).startpoint.Y = y0 + rd - 0.707 * ri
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
            Else : cotation.nbcotes = cotation.nbcotes - 1
            End If
            'Cotation de re
            If re > 0 Then
                i = i + 1
                ' The re leader is placed exactly as in the parallel section, since the outer
                ' corners do not depend on the slope.
                cotation.cotes(i).startpoint.X = x0 + re - 0.707 * re
                cotation.cotes(i).startpoint.Y = y0 + re - 0.707 * re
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
            Else : cotation.nbcotes = cotation.nbcotes - 1
            End If
        End If

        'Resizing the contour arrays
        ReDim Preserve contour.nodes.x(contour.nodes.nbnodes)
        ' The arrays are trimmed to the used counts and onborder is created at the same size, as
        ' in the parallel routine.
        ReDim Preserve contour.nodes.y(contour.nodes.nbnodes)
        ReDim Preserve contour.nodes.onborder(contour.nodes.nbnodes)
        ReDim Preserve contour.segments.startnode(contour.segments.nbsegments)
        ReDim Preserve contour.segments.endnode(contour.segments.nbsegments)
        ReDim Preserve contour.segments.onborder(contour.segments.nbsegments)

        'Boundary nodes and segments
        For i = 1 To contour.nodes.nbnodes
            ' Every node and segment of the single closed outline is flagged as lying on the
            ' border.
            contour.nodes.onborder(i) = True
        Next
        For i = 1 To contour.segments.nbsegments
            contour.segments.onborder(i) = True
        Next

    End Sub
#End Region

End Module
