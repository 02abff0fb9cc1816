' Builds the outline of an I-section with an added plate hung below its bottom flange, separated
' by a small gap, and optionally the dimension lines that describe it. One procedure appends
' straight and arc steps to a shared contour through StartPoly, AddLineR, AddArcR and ClosePoly,
' each loop starting at an absolute point and then moving by relative offsets. The first loop
' covers the I-profile together with the plate and the gap, and a second thin loop spans the gap
' minus a width d at each end. When Param is non-zero the same dimensions fill the cotation array,
' and the contour arrays are then trimmed to the counts actually used.
Partial Module Mod_SectionsParametrees
    ''' <summary>
    ''' Draws with (x0, y0) as the lower-left corner of the bottom flange; the plate lies below that
    ''' level. The three branches cover bs narrower than, equal to, or wider than b.
    ''' </summary>
    Public Sub SectionIavecSemelleAdd_Poly(ByRef x0 As Single, ByRef y0 As Single, ByRef h As Single, ByRef b As Single, ByRef tf As Single, ByRef r As Single, ByRef tw As Single, ByRef bs As Single, ByRef ts As Single, ByRef d As Single, ByRef discr As Integer, ByRef contour As SectionProperties.STR_CONTOUR, ByRef Param As Short, ByRef cotation As STR_COTATION, ByRef valuecoefdim As Single)
        Dim delta As Single
        Dim h2 As Single
        Dim hmax As Single
        Dim nb As Integer
        Dim dec2 As Single
        Dim i As Integer
        Dim di As Integer
        Dim fnt As Font
        Dim fontcolor As System.Drawing.Color
        Dim markcolor As System.Drawing.Color
        Dim x As Single
        Dim y As Single

        ' Height of the gap between the bottom flange and the plate; it also sets the height of
        ' the second loop.
        delta = 0.01

        ' h2 is the larger of the overall height and the widest plate. For example, h=300, ts=10,
        ' b=150 and bs=200 give 310.01, which beats 200. It is passed to every arc and scales the
        ' dimension offsets.
        h2 = h + ts + delta
        hmax = Math.Max(b, bs)
        If hmax > h2 Then h2 = hmax
        di = discr
        contour.nodes.nbnodes = 0
        contour.segments.nbsegments = 0
        ' Arrays are sized generously up front and cut back to the real node and segment counts at
        ' the end.
        nb = 2000
        ReDim contour.nodes.x(nb)
        ReDim contour.nodes.y(nb)
        ReDim contour.segments.startnode(nb)
        ReDim contour.segments.endnode(nb)
        StartPoly(x0, y0, contour)
        '*************************************************************
        'trace le contour de la section a renforcer
        '*************************************************************
        If bs < b Then 'semelle Additionelle < semelle de la demanet
            ' In these calls the value in y is passed first and the one in x second, the reverse
            ' of what the names suggest. For bs<b the path steps right (b-bs)/2 and down ts+delta.
            ' It then crosses bs, climbs back up and ends at x0+b, level with y0.
            x = (b - bs) / 2
            y = 0
            AddLineR(x, y, contour)
            y = 0
            x = -(ts + delta)
            AddLineR(y, x, contour)
            AddLineR(bs, y, contour)
            y = 0
            x = (ts + delta)
            AddLineR(y, x, contour)
            y = (b - bs) / 2
            x = 0
            AddLineR(y, x, contour)
        ElseIf bs = b Then
            y = 0
            x = -(ts + delta)
            AddLineR(y, x, contour)
            AddLineR(bs, y, contour)
            y = 0
            x = (ts + delta)
            AddLineR(y, x, contour)
        Else 'semelle Additionelle > semelle de la demanet
            ' For bs>b the path first drops delta to reach the plate top. It then runs out
            ' (bs-b)/2 past the flange edge, down ts, across bs, up ts, and back in. Finally it
            ' climbs delta to (x0+b, y0).
            y = 0
            x = -delta
            AddLineR(y, x, contour)
            y = -(bs - b) / 2
            x = 0
            AddLineR(y, x, contour)
            y = 0
            x = -ts
            AddLineR(y, x, contour)
            AddLineR(bs, y, contour)
            y = 0
            x = ts
            AddLineR(y, x, contour)
            y = -(bs - b) / 2
            x = 0
            AddLineR(y, x, contour)
            y = 0
            x = delta
            AddLineR(y, x, contour)
        End If
        ' From (x0+b, y0) the I-profile is traced anticlockwise: up the bottom flange edge, in to
        ' the right fillet, and up the web. It then goes round the top flange and back down the
        ' left side, ending at (x0, y0+tf) so that ClosePoly drops to the start.
        y = 0
        x = tf
        AddLineR(y, x, contour)
        y = -(b / 2 - tw / 2 - r)
        x = 0
        AddLineR(y, x, contour)
        ' Each fillet is a quarter turn (sweep -90) of radius r, broken into discr steps.
        AddArcR(r, -90, -90, di, h2, contour)
        y = 0
        ' The straight web part excludes both flanges and both fillets. For example, h=300, tf=15
        ' and r=20 leave 300-30-40=230.
        x = h - tf - tf - r - r
        AddLineR(y, x, contour)
        AddArcR(r, -180, -90, di, h2, contour)
        y = b / 2 - tw / 2 - r
        x = 0
        AddLineR(y, x, contour)
        y = 0
        x = tf
        AddLineR(y, x, contour)
        y = -b
        x = 0
        AddLineR(y, x, contour)
        y = 0
        x = -tf
        AddLineR(y, x, contour)
        y = b / 2 - tw / 2 - r
        x = 0
        AddLineR(y, x, contour)
        AddArcR(r, 90, -90, di, h2, contour)
        y = 0
        x = -(h - tf - tf - r - r)
        AddLineR(y, x, contour)
        AddArcR(r, 0, -90, di, h2, contour)
        y = -(b / 2 - tw / 2 - r)
        x = 0
        AddLineR(y, x, contour)
        ' Closing here completes the outer loop before a new StartPoly opens the gap loop.
        ClosePoly(contour)
        '*************************************************************
        'trace le contour de la section additionnelle
        '*************************************************************
        If bs < b Then 'semelle Additionelle < semelle de la demanet
            ' The gap loop starts d in from the plate's left edge. It has width bs-2d and height
            ' delta, so the first loop keeps only a width d of gap at each end.
            x = x0 + (b - bs) / 2 + d
            StartPoly(x, y0, contour)
            y = bs - 2 * d
            x = 0
            AddLineR(y, x, contour)
            y = 0
            x = -delta
            AddLineR(y, x, contour)
            y = -(bs - 2 * d)
            x = 0
            AddLineR(y, x, contour)
            ClosePoly(contour)
        ElseIf bs = b Then
            x = x0 + d
            StartPoly(x, y0, contour)
            y = bs - 2 * d
            x = 0
            AddLineR(y, x, contour)
            y = 0
            x = -delta
            AddLineR(y, x, contour)
            y = -(bs - 2 * d)
            x = 0
            AddLineR(y, x, contour)
            ClosePoly(contour)
        Else 'semelle Additionelle > semelle de la demanet
            ' When the plate is wider than the flange, the gap only spans the flange, so the inset
            ' is measured from the flange edges and the width is b-2d.
            x = x0 + d
            StartPoly(x, y0, contour)
            y = b - 2 * d
            x = 0
            AddLineR(y, x, contour)
            y = 0
            x = -delta
            AddLineR(y, x, contour)
            y = -(b - 2 * d)
            x = 0
            AddLineR(y, x, contour)
            ClosePoly(contour)
        End If
        ' Param 0 skips dimensions. Param 1 labels them with the parameter names, and any other
        ' value shows the size divided by valuecoefdim.
        If Param <> 0 Then
            fnt = New Font("Arial", COTATIONFONTSIZE)
            fontcolor = New System.Drawing.Color
            markcolor = New System.Drawing.Color
            fontcolor = System.Drawing.Color.Blue
            markcolor = System.Drawing.Color.Red
            ' Dimension lines stand off from the outline by a fixed fraction of h2, so the spacing
            ' grows with the section.
            dec2 = h2 / COTATIONRAPSPACE
            ' The array gets indices 0..8 and slots 1..8 are filled. Element 0 stays unused, which
            ' matches the 1-based loops.
            cotation.nbcotes = 8
            ReDim cotation.cotes(cotation.nbcotes)
            ' Shared defaults are set for every slot first. Each dimension below then overrides
            ' only the fields it needs.
            For i = 1 To cotation.nbcotes
                cotation.cotes(i).flechestart = True
                cotation.cotes(i).flecheend = True
                cotation.cotes(i).flechesinversees = False
                cotation.cotes(i).flechecolor = markcolor
                cotation.cotes(i).textlocation = 2
                cotation.cotes(i).textorientation = 2
                cotation.cotes(i).textfont = fnt
                cotation.cotes(i).textcolor = fontcolor
            Next i
            i = 0
            'cote b
            i = i + 1
            cotation.cotes(i).startpoint.X = x0
            cotation.cotes(i).startpoint.Y = y0 + h + dec2
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + b
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "b"
            Else
                cotation.cotes(i).cotevalue = b / valuecoefdim
            End If
            cotation.cotes(i).textlocation = 2
            cotation.cotes(i).textorientation = 2
            'cote bs
            i = i + 1
            cotation.cotes(i).startpoint.X = x0 + (b - bs) / 2
            cotation.cotes(i).startpoint.Y = y0 - delta - ts - dec2
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + bs
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "bs"
            Else
                cotation.cotes(i).cotevalue = bs / valuecoefdim
            End If
            cotation.cotes(i).textlocation = 2
            cotation.cotes(i).textorientation = 2
            'cote h
            i = i + 1
            cotation.cotes(i).startpoint.X = x0 + b + dec2
            cotation.cotes(i).startpoint.Y = y0
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + h
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "h"
            Else
                cotation.cotes(i).cotevalue = h / valuecoefdim
            End If
            cotation.cotes(i).textlocation = 2
            cotation.cotes(i).textorientation = 2
            'cote tf
            i = i + 1
            cotation.cotes(i).startpoint.X = x0 - dec2
            cotation.cotes(i).startpoint.Y = y0 + h - tf
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + tf
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "tf"
            Else
                cotation.cotes(i).cotevalue = tf / valuecoefdim
            End If
            cotation.cotes(i).textlocation = 0
            cotation.cotes(i).textorientation = 0
            cotation.cotes(i).flechesinversees = True
            'cote ts
            i = i + 1
            ' The ts dimension moves further left by (bs-b)/2 when the plate overhangs, so it
            ' stays clear of the plate; Max(0, …) leaves it at x0-dec2 otherwise.
            cotation.cotes(i).startpoint.X = x0 - Math.Max(0, (bs - b) / 2) - dec2
            cotation.cotes(i).startpoint.Y = y0 - delta - ts
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + ts
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "ts"
            Else
                cotation.cotes(i).cotevalue = ts / valuecoefdim
            End If
            cotation.cotes(i).textlocation = 0
            cotation.cotes(i).textorientation = 0
            cotation.cotes(i).flechesinversees = True
            'cote tw
            i = i + 1
            cotation.cotes(i).startpoint.X = x0 + b / 2 - tw / 2
            cotation.cotes(i).startpoint.Y = y0 + h / 2
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + tw
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "tw"
            Else
                cotation.cotes(i).cotevalue = tw / valuecoefdim
            End If
            cotation.cotes(i).textlocation = 4
            cotation.cotes(i).textorientation = 2
            cotation.cotes(i).flechesinversees = True
            'cote r
            If r > 0 Then
                i = i + 1
                cotation.cotes(i).startpoint.X = x0 + b / 2 - tw / 2 - r
                cotation.cotes(i).startpoint.Y = y0 + tf + r
                ' 0.707 approximates cos 45°, so the leader runs diagonally down-right, with
                ' length about r, and ends on the fillet arc.
                cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + 0.707 * r
                cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y - 0.707 * r
                If Param = 1 Then
                    cotation.cotes(i).cotevalue = "r"
                Else
                    cotation.cotes(i).cotevalue = r / valuecoefdim
                End If
                cotation.cotes(i).textlocation = 3
                cotation.cotes(i).textorientation = 0
                cotation.cotes(i).flechesinversees = False
                cotation.cotes(i).flechestart = False
            Else
                ' With no radius the count drops to 7 and the d dimension lands in slot 7. Slot 8
                ' keeps only the shared defaults but falls outside nbcotes.
                cotation.nbcotes = cotation.nbcotes - 1
            End If
            'cote d
            i = i + 1
            ' The d dimension starts at whichever edge the gap inset is measured from: the plate
            ' edge when bs<b, otherwise the flange edge at x0.
            cotation.cotes(i).startpoint.X = x0 + Math.Max(0, (b - bs) / 2)
            cotation.cotes(i).startpoint.Y = y0 - delta - ts / 2
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + d
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "d"
            Else
                cotation.cotes(i).cotevalue = d / valuecoefdim
            End If
            cotation.cotes(i).textlocation = 4
            cotation.cotes(i).textorientation = 2
            cotation.cotes(i).flechesinversees = True
        End If

        ' Cuts the arrays down to index nbnodes or nbsegments. The onborder arrays are sized here
        ' for the first time.
        ReDim Preserve contour.nodes.x(contour.nodes.nbnodes)
        ReDim Preserve contour.nodes.y(contour.nodes.nbnodes)
        ReDim Preserve contour.nodes.onborder(contour.nodes.nbnodes)
        ReDim Preserve contour.segments.startnode(contour.segments.nbsegments)
        ReDim Preserve contour.segments.endnode(contour.segments.nbsegments)
        ReDim Preserve contour.segments.onborder(contour.segments.nbsegments)
        ' Every node and segment of both loops is flagged as lying on the border.
        For i = 1 To contour.nodes.nbnodes
            contour.nodes.onborder(i) = True
        Next i
        For i = 1 To contour.segments.nbsegments
            contour.segments.onborder(i) = True
        Next i

    End Sub

End Module
