Imports System.Math
Partial Module Mod_SectionsParametrees

    Public Sub SectionIbisymRenfort_Poly(ByRef x0!, ByRef y0!, ByRef h!, ByRef b!, ByRef tf!, ByRef r!, ByRef tw!, ByRef hr!, ByRef discr%, ByRef contour As SectionProperties.STR_CONTOUR, ByRef Param As Short, ByRef cotation As STR_COTATION, ByRef valuecoefdim!)
        Dim MaxDimHtot!, Rmax!, discre%
        Dim i%
        Dim p As Font
        Dim CouleurFlecheCotation As System.Drawing.Color
        Dim CouleurValeurCotation As System.Drawing.Color
        Dim decal!

        ' MaxDimHtot is the full height, stub plus I. Rmax is the larger of that height and b, and
        ' it drives both the arcs and the dimension offset; for example h=400, hr=200, b=300 gives
        ' Rmax=600.
        MaxDimHtot = h + hr
        Rmax = MaxDimHtot
        If b > Rmax Then
            Rmax = b
        End If
        discre = discr

        'Nodes and segments of section boundary
        contour.nodes.nbnodes = 0
        contour.segments.nbsegments = 0
        Dim DimMax As Integer
        DimMax = 1000
        ' Capacity is fixed at 1000 entries. The onborder arrays are not allocated here, only in
        ' the final trim.
        ReDim contour.nodes.x(DimMax), contour.nodes.y(DimMax)
        ReDim contour.segments.startnode(DimMax), contour.segments.endnode(DimMax)


        'contour exterieur
        If hr > Max(1.5 * tf, tf + r) Then
            ' The outline is built only when hr exceeds both 1.5*tf and tf+r; with tf=20 and r=15
            ' the threshold is 35. Otherwise the contour stays empty and the final trim leaves
            ' zero nodes.
            StartPoly(x0, y0, contour)
            ' The first steps trace the stub flange (b by tf). The next steps go up the right side
            ' of the stub web, with a fillet of radius r where the web meets the flange.
            AddLineR(b, 0, contour)
            AddLineR(0, tf, contour)
            AddLineR(-(b / 2 - tw / 2 - r), 0, contour)
            AddArcR(r, -90, -90, discre, Rmax, contour)
            AddLineR(0, hr - tf - r, contour)
            AddLineR(b / 2 - tw / 2, 0, contour)
            AddLineR(0, tf, contour)
            AddLineR(-(b / 2 - tw / 2 - r), 0, contour)
            AddArcR(r, -90, -90, discre, Rmax, contour)
            ' The straight part of the web is h-2*tf-2*r long, because the two fillets and the two
            ' flanges take up the rest of h.
            AddLineR(0, h - 2 * tf - 2 * r, contour)
            AddArcR(r, -180, -90, discre, Rmax, contour)
            AddLineR(b / 2 - tw / 2 - r, 0, contour)
            AddLineR(0, tf, contour)
            ' The top edge spans the full width b; the steps that follow mirror the right side
            ' down the left side.
            AddLineR(-b, 0, contour)
            AddLineR(0, -tf, contour)
            AddLineR(b / 2 - tw / 2 - r, 0, contour)
            AddArcR(r, 90, -90, discre, Rmax, contour)
            AddLineR(0, -(h - 2 * tf - 2 * r), contour)
            AddArcR(r, 0, -90, discre, Rmax, contour)
            AddLineR(-(b / 2 - tw / 2 - r), 0, contour)
            AddLineR(0, -tf, contour)
            ' The left side of the stub web runs down to y0+tf+r, so the last arc and line return
            ' to x0 on the flange.
            AddLineR(b / 2 - tw / 2, 0, contour)
            AddLineR(0, -(hr - tf - r), contour)
            AddArcR(r, 0, -90, discre, Rmax, contour)
            AddLineR(-(b / 2 - tw / 2 - r), 0, contour)

            ' ClosePoly runs after every side has been added, with x and y back at x0, y0.
            ClosePoly(contour)
        End If

        If Param <> 0 Then
            'Calcul des cotes
            p = New Font("Arial", COTATIONFONTSIZE)
            CouleurValeurCotation = New System.Drawing.Color
            CouleurFlecheCotation = New System.Drawing.Color
            CouleurValeurCotation = Drawing.Color.Blue
            CouleurFlecheCotation = Drawing.Color.Red
            ' The offset is proportional to Rmax, so the dimension lines sit clear of the shape
            ' whatever its size.
            decal = Rmax / COTATIONRAPSPACE
            'b , h, tw, r, tf
            cotation.nbcotes = 10
            ReDim cotation.cotes(cotation.nbcotes)

            ' These are defaults for every slot; the individual dimensions below override text
            ' placement and arrow direction.
            For i = 1 To cotation.nbcotes
                cotation.cotes(i).flechestart = True
                cotation.cotes(i).flecheend = True
                cotation.cotes(i).flechesinversees = False
                cotation.cotes(i).flechecolor = CouleurFlecheCotation
                cotation.cotes(i).textlocation = 2
                cotation.cotes(i).textorientation = 2
                cotation.cotes(i).textfont = p
                cotation.cotes(i).textcolor = CouleurValeurCotation
            Next

            i = 0
            '**********************  TABLIER ************************
            'cotation b tablier
            i = i + 1
            ' This b dimension lies outside the y0 edge, on the stub flange side.
            cotation.cotes(i).startpoint.X = x0
            cotation.cotes(i).startpoint.Y = y0 - decal
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + b
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "b"
            Else
                ' For any Param other than 1, the value shown is the length divided by
                ' valuecoefdim.
                cotation.cotes(i).cotevalue = CType(b / valuecoefdim, String)
            End If
            cotation.cotes(i).textlocation = 2
            cotation.cotes(i).textorientation = 2

            'cotation b inf
            i = i + 1
            cotation.cotes(i).startpoint.X = x0
            ' The second b dimension lies beyond the opposite edge, at y0 plus the full height.
            cotation.cotes(i).startpoint.Y = y0 + MaxDimHtot + decal
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + b
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "b"
            Else
                cotation.cotes(i).cotevalue = CType(b / valuecoefdim, String)
            End If
            cotation.cotes(i).textlocation = 2
            cotation.cotes(i).textorientation = 2

            'cotation H totale
            i = i + 1
            cotation.cotes(i).startpoint.X = x0 + b + decal
            cotation.cotes(i).startpoint.Y = y0 + hr
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + h
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "h"
            Else
                cotation.cotes(i).cotevalue = CType(h / valuecoefdim, String)
            End If
            cotation.cotes(i).textlocation = 2
            cotation.cotes(i).textorientation = 2

            '**********************  SEMELLE ************************
            i = i + 1
            ' Each tf dimension is on the left side with reversed arrows. This one covers the stub
            ' flange, and the next covers the lower flange of the I.
            cotation.cotes(i).startpoint.X = x0 - decal
            cotation.cotes(i).startpoint.Y = y0
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + tf
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "tf"
            Else
                cotation.cotes(i).cotevalue = CType(tf / valuecoefdim, String)
            End If
            cotation.cotes(i).textlocation = 0
            cotation.cotes(i).textorientation = 0
            cotation.cotes(i).flechesinversees = True

            i = i + 1
            cotation.cotes(i).startpoint.X = x0 - decal
            cotation.cotes(i).startpoint.Y = y0 + hr
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + tf
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "tf"
            Else
                cotation.cotes(i).cotevalue = CType(tf / valuecoefdim, String)
            End If
            cotation.cotes(i).textlocation = 0
            cotation.cotes(i).textorientation = 0
            cotation.cotes(i).flechesinversees = True

            'tw
            i = i + 1
            cotation.cotes(i).startpoint.X = x0 + b / 2 - tw / 2
            cotation.cotes(i).startpoint.Y = y0 + hr + h / 2
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + tw
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "tw"
            Else
                cotation.cotes(i).cotevalue = CType(tw / valuecoefdim, String)
            End If
            cotation.cotes(i).textlocation = 4
            cotation.cotes(i).textorientation = 2
            cotation.cotes(i).flechesinversees = True


            i = i + 1
            cotation.cotes(i).startpoint.X = x0 + b / 2 - tw / 2
            ' The second tw dimension crosses the straight stub web at its midpoint, (y0+tf+r +
            ' y0+hr)/2, which equals y0+hr-(hr-r-tf)/2.
            cotation.cotes(i).startpoint.Y = y0 + hr - (hr - r - tf) / 2
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + tw
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "tw"
            Else
                cotation.cotes(i).cotevalue = CType(tw / valuecoefdim, String)
            End If
            cotation.cotes(i).textlocation = 4
            cotation.cotes(i).textorientation = 2
            cotation.cotes(i).flechesinversees = True

            'R
            If r > 0 Then
                i = i + 1
                ' The start point is the centre of the left fillet at the stub flange. With 0.707
                ' on both axes the leader runs at 45 degrees with a length of about r, and only
                ' its end carries an arrow.
                cotation.cotes(i).startpoint.X = x0 + b / 2 - tw / 2 - r
                cotation.cotes(i).startpoint.Y = y0 + tf + r
                cotation.cotes(i).endpoint.X = CSng(cotation.cotes(i).startpoint.X + 0.707 * r)
                cotation.cotes(i).endpoint.Y = CSng(cotation.cotes(i).startpoint.Y - 0.707 * r)
                If Param = 1 Then
                    cotation.cotes(i).cotevalue = "r"
                Else
                    cotation.cotes(i).cotevalue = CType(r / valuecoefdim, String)
                End If
                cotation.cotes(i).textlocation = 3
                cotation.cotes(i).textorientation = 0
                cotation.cotes(i).flechesinversees = False
                cotation.cotes(i).flechestart = False
            Else
                ' Skipping a slot also shrinks nbcotes. With r=0 the count drops to 8, and the hr
                ' dimension below lands at i=8, so the used slots stay contiguous.
                cotation.nbcotes = cotation.nbcotes - 1
            End If
            If r > 0 Then
                i = i + 1
                cotation.cotes(i).startpoint.X = x0 + b / 2 - tw / 2 - r
                ' This is the centre of the left fillet at the lower flange of the I.
                cotation.cotes(i).startpoint.Y = y0 + hr + tf + r
                cotation.cotes(i).endpoint.X = CSng(cotation.cotes(i).startpoint.X + 0.707 * r)
                cotation.cotes(i).endpoint.Y = CSng(cotation.cotes(i).startpoint.Y - 0.707 * r)
                If Param = 1 Then
                    cotation.cotes(i).cotevalue = "r"
                Else
                    cotation.cotes(i).cotevalue = CType(r / valuecoefdim, String)
                End If
                cotation.cotes(i).textlocation = 3
                cotation.cotes(i).textorientation = 0
                cotation.cotes(i).flechesinversees = False
                cotation.cotes(i).flechestart = False
            Else
                cotation.nbcotes = cotation.nbcotes - 1
            End If

            'cotation d'epaisseur courante du voussoir
            i = i + 1
            ' The hr dimension shares the x position of the h dimension, just below it, so the two
            ' dimensions stack into the full height.
            cotation.cotes(i).startpoint.X = x0 + b + decal
            cotation.cotes(i).startpoint.Y = y0
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + hr
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "hr"
            Else
                cotation.cotes(i).cotevalue = CType(hr / valuecoefdim, String)
            End If
            cotation.cotes(i).textlocation = 2
            cotation.cotes(i).textorientation = 2

        End If
        ' The trim keeps indices 0 to nbnodes and 0 to nbsegments, and only index 1 upward is
        ' used. The onborder arrays are created here sized to match.
        ReDim Preserve contour.nodes.x(contour.nodes.nbnodes), contour.nodes.y(contour.nodes.nbnodes), contour.nodes.onborder(contour.nodes.nbnodes)
        ReDim Preserve contour.segments.startnode(contour.segments.nbsegments), contour.segments.endnode(contour.segments.nbsegments), contour.segments.onborder(contour.segments.nbsegments)

        ' Every node and every segment of this outline is marked as lying on the border.
        For i = 1 To contour.nodes.nbnodes
            contour.nodes.onborder(i) = True
        Next
        For i = 1 To contour.segments.nbsegments
            contour.segments.onborder(i) = True
        Next
    End Sub
End Module
