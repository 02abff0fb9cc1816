' Builds the outline of a thin-walled section: a vertical web of height h, a top flange b1 running
' right, a bottom flange b2 running left, and end lips c1 and c2 turned by beta, with corner
' radius res and wall thickness t. SectionZ_Poly writes the outline as a 13-step action path,
' turns it into a contour with funcCreationContour, and can fill a cotation list with dimension
' lines and an angle arc. StartPoly, AddLineR, AddArcR and ClosePoly build a polygon step by step
' in contour arrays the caller has already sized. StartPoly must run first, because it sets
' numstartnode, which the other three read.
Imports SectionProperties

Partial Module Mod_SectionsParametrees

    ''' <summary>
    ''' Returns the outline in contour and, when Param is not 0, the dimensions in cotation, both
    ''' through ByRef. Param = 1 labels dimensions with symbols such as "b1"; any other nonzero
    ''' Param shows the value divided by valuecoefdim.
    ''' </summary>
    Public Sub SectionZ_Poly(ByRef x0!, ByRef y0!, ByRef h!, ByRef b1!, ByRef b2!, ByRef c1!, ByRef c2!, ByRef beta!, ByRef t!, ByRef res!, ByRef discr As Integer, ByRef contour As STR_CONTOUR, ByRef Param As Int16, ByRef cotation As STR_COTATION, ByRef valuecoefdim!)

        Dim chemin As STR_CHEMIN
        Dim dandgl As Double

        Dim i, j, N As Integer
        Dim x, y As Single
        Dim nbsegclotho As Integer

        Dim dimax As Single
        Dim txtcolorlocal, flecheincolor As System.Drawing.Color
        Dim txtfont, txtfont2, txtfontSubscript As System.Drawing.Font

        Dim x1, phi As Double

        Dim nodesegment As Integer

        Dim distdimkf As Single

        Dim phi2 As Double
        Dim ybis1, xbis1 As Double

        ' dimax is the largest of h, b1 and b2; it sets how far dimension lines sit from the
        ' outline.
        dimax = h

        If b1 > dimax Then dimax = b1
        If b2 > dimax Then dimax = b2

        nodesegment = discr

        dandgl = 0 'angle de vue en degres

        'Initialisations generales de dessin
        contour.nodes.nbnodes = 0
        contour.segments.nbsegments = 0

        'Redimensionnement des tableaux de noeuds et de segments
        N = 2000
        ReDim contour.nodes.x(N)
        ReDim contour.nodes.y(N)
        ReDim contour.segments.startnode(N)
        ReDim contour.segments.endnode(N)

        '----------------------------------------------------------------------------------
        'Partie 1: contour geometrique
        '----------------------------------------------------------------------------------

        'Remplissage d'un tableau si l'on souhaite passer par un chemin (STR_CHEMIN)
        chemin = New STR_CHEMIN
        ' The action arrays are used from index 1 to 13; index 0 is allocated but never filled.
        chemin.nbactions = 13
        ReDim chemin.codeaction(chemin.nbactions)
        ReDim chemin.param1(chemin.nbactions)
        ReDim chemin.param2(chemin.nbactions)
        ReDim chemin.param3(chemin.nbactions)

        'Execution du chemin

        chemin.sectionmince = True
        chemin.discretarc90 = 10
        chemin.unit = "mm"

        ' Path order: half web, corner, flange b1, corner, lip c1, then action 7, then the second
        ' half with b2 and c2.
        chemin.codeaction(1) = "ROTAT"
        chemin.param1(1) = 90
        chemin.param2(1) = 0
        chemin.param3(1) = 0

        chemin.codeaction(2) = "SEGDR"
        ' Each straight run is shortened by res so the corner arc fills the gap; with h = 200 and
        ' res = 10 the half web is 90.
        chemin.param1(2) = h / 2 - res
        chemin.param2(2) = 0
        chemin.param3(2) = t

        ' With a radius, the corner is an ARCL of radius res - t/2 (res = 10, t = 4 gives 8).
        ' Without one, a ROTAT with the same -90 turns the path and leaves a sharp corner.
        If res > 0 Then
            chemin.codeaction(3) = "ARCL"
            chemin.param1(3) = res - t / 2
            chemin.param2(3) = -90
            chemin.param3(3) = t
        Else
            chemin.codeaction(3) = "ROTAT"
            chemin.param1(3) = -90
            chemin.param2(3) = 0
            chemin.param3(3) = 0
        End If

        chemin.codeaction(4) = "SEGDR"
        chemin.param1(4) = b1 - res
        chemin.param2(4) = 0
        chemin.param3(4) = t

        If res > 0 Then
            chemin.codeaction(5) = "ARCL"
            chemin.param1(5) = res - t / 2
            ' The corner before the lip turns by -beta instead of -90, which sets the lip angle.
            chemin.param2(5) = -beta
            chemin.param3(5) = t
        Else
            chemin.codeaction(5) = "ROTAT"
            chemin.param1(5) = -beta
            chemin.param2(5) = 0
            chemin.param3(5) = 0
        End If

        chemin.codeaction(6) = "SEGDR"
        chemin.param1(6) = c1
        chemin.param2(6) = 0
        chemin.param3(6) = t

        chemin.codeaction(7) = "BRDEP"
        chemin.param1(7) = 1
        chemin.param2(7) = 0
        chemin.param3(7) = 0

        ' Actions 9 to 13 repeat actions 2 to 6, using b2 and c2.
        chemin.codeaction(8) = "ROTAT"
        chemin.param1(8) = -90
        chemin.param2(8) = 0
        chemin.param3(8) = 0

        chemin.codeaction(9) = "SEGDR"
        chemin.param1(9) = h / 2 - res
        chemin.param2(9) = 0
        chemin.param3(9) = t

        If res > 0 Then
            chemin.codeaction(10) = "ARCL"
            chemin.param1(10) = res - t / 2
            chemin.param2(10) = -90
            chemin.param3(10) = t
        Else
            chemin.codeaction(10) = "ROTAT"
            chemin.param1(10) = -90
            chemin.param2(10) = 0
            chemin.param3(10) = 0
        End If

        chemin.codeaction(11) = "SEGDR"
        chemin.param1(11) = b2 - res
        chemin.param2(11) = 0
        chemin.param3(11) = t

        If res > 0 Then
            chemin.codeaction(12) = "ARCL"
            chemin.param1(12) = res - t / 2
            chemin.param2(12) = -beta
            chemin.param3(12) = t
        Else
            chemin.codeaction(12) = "ROTAT"
            chemin.param1(12) = -beta
            chemin.param2(12) = 0
            chemin.param3(12) = 0
        End If

        chemin.codeaction(13) = "SEGDR"
        chemin.param1(13) = c2
        chemin.param2(13) = 0
        chemin.param3(13) = t

        'Creation du contour
        contour = funcCreationContour(chemin)

        '---------------------------------------------------------
        '----------- partie cotation --------------------------
        '---------------------------------------------------------

        If Param <> 0 Then

            'color et font cotation

            txtfont = New System.Drawing.Font("Arial", COTATIONFONTSIZE)
            txtcolorlocal = New System.Drawing.Color
            flecheincolor = New System.Drawing.Color

            txtcolorlocal = System.Drawing.Color.Blue
            flecheincolor = System.Drawing.Color.Red

            ' Offset from the outline to the dimension lines; dimax = 200 with COTATIONRAPSPACE =
            ' 15 gives about 13.3.
            distdimkf = dimax / COTATIONRAPSPACE

            ' Seven base dimensions: b1, h, b2, res, t, c1 and c2. Two more helper lines are added
            ' when c1 > 0 and 0 < beta < 180, and the angle arc segments are added later.
            cotation.nbcotes = 7

            If c1 > 0 And beta > 0 And beta < 180 Then
                cotation.nbcotes += 2
            End If

            x = 0
            y = 0

            ReDim cotation.cotes(cotation.nbcotes)

            'init cotes
            For i = 1 To cotation.nbcotes

                cotation.cotes(i).flechestart = True
                cotation.cotes(i).flecheend = True
                cotation.cotes(i).flechesinversees = False

                cotation.cotes(i).flechecolor = flecheincolor

                cotation.cotes(i).textlocation = 2
                cotation.cotes(i).textorientation = 2
                cotation.cotes(i).textfont = txtfont
                cotation.cotes(i).textcolor = txtcolorlocal

            Next

            ' b1, h and b2 must stay at indices 1, 2 and 3, because the c1, c2, helper and angle
            ' entries read cotes(1), cotes(2) and cotes(3).
            i = 0

            i += 1 'b1
            ' The b1 line sits distdimkf above the top of the web and starts at the web's left
            ' face, x - t/2, running right by b1.
            cotation.cotes(i).startpoint.X = x - t / 2
            cotation.cotes(i).startpoint.Y = y + h / 2 + distdimkf
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + b1
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y

            ' Numeric example: b1 = 100 with valuecoefdim = 10 shows 10.
            If Param = 1 Then
                cotation.cotes(i).cotevalue = "b1"
            Else
                cotation.cotes(i).cotevalue = b1 / valuecoefdim
            End If


            cotation.cotes(i).textlocation = 2
            cotation.cotes(i).textorientation = 0

            i += 1 'h
            ' The h line sits left of the bottom flange and its corner. When cos(beta) > 0 it also
            ' clears the horizontal reach of lip c2; at beta = 90 that reach is 0.
            cotation.cotes(i).startpoint.X = x - t / 2 - res - b2 - Math.Max(c2 * Math.Cos(beta / 180 * PI), 0) - distdimkf
            cotation.cotes(i).startpoint.Y = y + h / 2
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y - h

            If Param = 1 Then
                cotation.cotes(i).cotevalue = "h"
            Else
                cotation.cotes(i).cotevalue = h / valuecoefdim
            End If

            cotation.cotes(i).textlocation = 2
            cotation.cotes(i).textorientation = 1

            i += 1 'b2
            ' The b2 line sits distdimkf below the web and starts at the web's right face, x +
            ' t/2, running left by b2.
            cotation.cotes(i).startpoint.X = x + t / 2
            cotation.cotes(i).startpoint.Y = y - h / 2 - distdimkf
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X - b2
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y

            If Param = 1 Then
                cotation.cotes(i).cotevalue = "b2"
            Else
                cotation.cotes(i).cotevalue = b2 / valuecoefdim
            End If

            cotation.cotes(i).textlocation = 2
            cotation.cotes(i).textorientation = 0

            If res > 0 Then

                i += 1 'res
                ' The start point lies on a circle of radius res around the corner centre (x - t/2
                ' + res, y + h/2 - res), at 45 degrees (0.707 ≈ sin 45°). The line ends at the
                ' centre and has an arrow only at its start.
                cotation.cotes(i).startpoint.X = x - t / 2 + res - 0.707 * res
                cotation.cotes(i).startpoint.Y = y + h / 2 - res + 0.707 * res
                cotation.cotes(i).endpoint.X = x - t / 2 + res
                cotation.cotes(i).endpoint.Y = y + h / 2 - res

                If Param = 1 Then
                    cotation.cotes(i).cotevalue = "res"
                Else
                    cotation.cotes(i).cotevalue = res / valuecoefdim
                End If

                cotation.cotes(i).textlocation = 3
                cotation.cotes(i).textorientation = 2
                cotation.cotes(i).flechesinversees = False
                cotation.cotes(i).flecheend = False

            Else
                ' With no radius the res entry is skipped and i does not advance, so the later
                ' entries move down one index. Lowering nbcotes keeps the count equal to the
                ' entries actually filled.
                cotation.nbcotes -= 1
            End If

            i += 1 't
            ' The t line crosses the web a quarter of h below the centre. Its arrows are inverted
            ' because the span is only the wall thickness.
            cotation.cotes(i).startpoint.X = x - t / 2
            cotation.cotes(i).startpoint.Y = y - h / 4
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + t
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y

            If Param = 1 Then
                cotation.cotes(i).cotevalue = "t"
            Else
                cotation.cotes(i).cotevalue = t / valuecoefdim
            End If

            cotation.cotes(i).textlocation = 4
            cotation.cotes(i).textorientation = 2
            cotation.cotes(i).flechesinversees = True

            txtfont2 = New System.Drawing.Font("Arial", COTATIONFONTSIZE - 1)
            txtfontSubscript = New System.Drawing.Font("Symbol", COTATIONFONTSIZE)

            i += 1 'c1
            ' The start point begins at the end of the b1 line and is moved along the corner arc
            ' and outward by distdimkf. End minus start equals c1·(-cos beta, sin beta), so the
            ' line is exactly c1 long and parallel to the lip.
            cotation.cotes(i).startpoint.X = cotation.cotes(1).endpoint.X + (res - t / 2) * Math.Sin(beta / 180 * PI) - distdimkf * Math.Sin(beta / 180 * PI) + c1 * Math.Cos(beta / 180 * PI)
            cotation.cotes(i).startpoint.Y = y + (h / 2 - t / 2) - (res - t / 2) * (1 - Math.Cos(beta / 180 * PI)) - distdimkf * Math.Cos(beta / 180 * PI) - c1 * Math.Sin(beta / 180 * PI)
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X - c1 * Math.Cos(beta / 180 * PI)
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + c1 * Math.Sin(beta / 180 * PI)

            If Param = 1 Then
                cotation.cotes(i).cotevalue = "c1"
                cotation.cotes(i).textfont = txtfont2
            Else
                cotation.cotes(i).cotevalue = c1 / valuecoefdim
            End If

            cotation.cotes(i).textlocation = 2
            cotation.cotes(i).textorientation = 2

            i += 1 'c2
            ' Mirror of the c1 construction, anchored on the end of the b2 line at index 3.
            cotation.cotes(i).startpoint.X = cotation.cotes(3).endpoint.X - ((res - t / 2) * Math.Sin(beta / 180 * PI) - distdimkf * Math.Sin(beta / 180 * PI) + c2 * Math.Cos(beta / 180 * PI)) + c2 * Math.Cos(beta / 180 * PI)
            cotation.cotes(i).startpoint.Y = y - (h / 2 - t / 2 - (res - t / 2) * (1 - Math.Cos(beta / 180 * PI)) - distdimkf * Math.Cos(beta / 180 * PI) - c2 * Math.Sin(beta / 180 * PI)) - c2 * Math.Sin(beta / 180 * PI)
            cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X - c2 * Math.Cos(beta / 180 * PI)
            cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y + c2 * Math.Sin(beta / 180 * PI)

            If Param = 1 Then
                cotation.cotes(i).cotevalue = "c2"
                cotation.cotes(i).textfont = txtfont2
            Else
                cotation.cotes(i).cotevalue = c2 / valuecoefdim
            End If

            cotation.cotes(i).textlocation = 2
            cotation.cotes(i).textorientation = 2

            If c1 > 0 And beta > 0 And beta < 180 Then

                i += 1

                j = 1
                ' Slides the start point back along the lip line in steps of c1 until it rises
                ' above the flange inner face, y + h/2 - t/2. Since c1 > 0 and sin(beta) > 0 here,
                ' each pass raises Y by c1·sin(beta), so the loop ends. The end point reaches
                ' (j+1)·c1 forward, so the line spans the whole lip.
                Do
                    cotation.cotes(i).startpoint.X = cotation.cotes(1).endpoint.X + (res - t / 2) * Math.Sin(beta / 180 * PI) - j * c1 * Math.Cos(beta / 180 * PI)
                    cotation.cotes(i).startpoint.Y = y + (h / 2 - t / 2) - (res - t / 2) * (1 - Math.Cos(beta / 180 * PI)) + j * c1 * Math.Sin(beta / 180 * PI)
                    cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + (j + 1) * c1 * Math.Cos(beta / 180 * PI)
                    cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y - (j + 1) * c1 * Math.Sin(beta / 180 * PI)
                    j += 1
                Loop While Not (cotation.cotes(i).startpoint.Y > y + h / 2 - t / 2)


                ' phi2 is how far along the lip line, in units of c1, that line reaches the inner
                ' face height. It reduces to (res - t/2)(1 - cos beta)/(c1 sin beta); res = 10, t
                ' = 4, beta = 90, c1 = 20 gives 0.4. xbis1 and ybis1 are that meeting point, which
                ' becomes the centre of the angle arc.
                phi2 = (cotation.cotes(2).startpoint.Y - t / 2 - (y + (h / 2 - t / 2) - (res - t / 2) * (1 - Math.Cos(beta / 180 * PI)))) / (c1 * Math.Sin(beta / 180 * PI))
                xbis1 = cotation.cotes(1).endpoint.X + (res - t / 2) * Math.Sin(beta / 180 * PI) - phi2 * c1 * Math.Cos(beta / 180 * PI)
                ybis1 = y + (h / 2 - t / 2) - (res - t / 2) * (1 - Math.Cos(beta / 180 * PI)) + phi2 * c1 * Math.Sin(beta / 180 * PI)

                ' Both branches leave this helper line without text. The arrow settings that
                ' follow clear its arrows in either case.
                If Param = 1 Then
                    cotation.cotes(i).cotevalue = Nothing
                    cotation.cotes(i).flechestart = False
                    cotation.cotes(i).flecheend = False
                Else
                    cotation.cotes(i).cotevalue = Nothing
                End If

                cotation.cotes(i).textlocation = 3
                cotation.cotes(i).textorientation = 0
                cotation.cotes(i).flechestart = False
                cotation.cotes(i).flecheend = False
                cotation.cotes(i).flechesinversees = False

                i += 1 ' angle
                ' Horizontal reference line at the flange inner face, running from mid-flange to
                ' beyond the lip, as the zero side of the angle.
                cotation.cotes(i).startpoint.X = x + b1 / 2
                cotation.cotes(i).startpoint.Y = y + h / 2 - t / 2
                cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X + b1 / 2 + res + Math.Min(c1, b1 / 2) + c1
                cotation.cotes(i).endpoint.Y = y + h / 2 - t / 2

                If Param = 1 Then
                    cotation.cotes(i).cotevalue = Nothing
                    cotation.cotes(i).flechestart = False
                    cotation.cotes(i).flecheend = False
                Else
                    cotation.cotes(i).cotevalue = Nothing
                End If

                cotation.cotes(i).textlocation = 3
                cotation.cotes(i).textorientation = 0
                cotation.cotes(i).flechestart = False
                cotation.cotes(i).flecheend = False
                cotation.cotes(i).flechesinversees = False

                'cotation angle
                nbsegclotho = CInt(Math.Max(5, Math.Abs(beta / 5)))
                cotation.nbcotes += nbsegclotho
                ' ReDim Preserve grows the list and keeps every entry filled so far.
                ReDim Preserve cotation.cotes(cotation.nbcotes)


                ' coordonnees cotation angle


                x1 = c1
                phi = beta / nbsegclotho
                i += 1

                cotation.cotes(i).startpoint.X = xbis1 + x1
                cotation.cotes(i).startpoint.Y = ybis1
                cotation.cotes(i).endpoint.X = cotation.cotes(i).startpoint.X - x1 * (1 - Math.Cos(phi / 180 * PI))
                cotation.cotes(i).endpoint.Y = cotation.cotes(i).startpoint.Y - x1 * Math.Sin(phi / 180 * PI)
                cotation.cotes(i).cotevalue = Nothing
                cotation.cotes(i).flechestart = False
                cotation.cotes(i).flecheend = False
                cotation.cotes(i).flechesinversees = False

                cotation.cotes(i).flechecolor = flecheincolor
                cotation.cotes(i).textlocation = 2
                cotation.cotes(i).textorientation = 2

                cotation.cotes(i).textfont = txtfont
                cotation.cotes(i).textcolor = txtcolorlocal

                phi += beta / nbsegclotho

                ' The remaining nbsegclotho - 1 segments each start where the previous one ended.
                ' After the loop, j - 1 is the last index.
                For j = i + 1 To cotation.nbcotes

                    cotation.cotes(j).startpoint.X = cotation.cotes(j - 1).endpoint.X
                    cotation.cotes(j).startpoint.Y = cotation.cotes(j - 1).endpoint.Y
                    cotation.cotes(j).endpoint.X = xbis1 + x1 - x1 * (1 - Math.Cos(phi / 180 * PI))
                    cotation.cotes(j).endpoint.Y = ybis1 - x1 * Math.Sin(phi / 180 * PI)
                    cotation.cotes(j).cotevalue = Nothing
                    cotation.cotes(j).flechestart = False
                    cotation.cotes(j).flecheend = False
                    cotation.cotes(j).flechesinversees = False

                    cotation.cotes(j).flechecolor = flecheincolor
                    cotation.cotes(j).textlocation = 2
                    cotation.cotes(j).textorientation = 2

                    cotation.cotes(j).textfont = txtfont
                    cotation.cotes(j).textcolor = txtcolorlocal

                    phi += beta / nbsegclotho

                Next

                ' Only the last arc segment gets an arrow, at its end.
                cotation.cotes(j - 1).flechestart = False
                cotation.cotes(j - 1).flecheend = True
                cotation.cotes(j - 1).flechesinversees = False

                If Param = 1 Then
                    ' The label goes on the middle arc segment: with 18 segments it is i + 9. The
                    ' symbolic label uses the Symbol font. The numeric label formats beta, so 90
                    ' shows as "90.0°".
                    cotation.cotes(Int(i + nbsegclotho / 2)).cotevalue = "b"
                    cotation.cotes(Int(i + nbsegclotho / 2)).flechestart = False
                    cotation.cotes(Int(i + nbsegclotho / 2)).flecheend = False
                    cotation.cotes(Int(i + nbsegclotho / 2)).textlocation = 2
                    cotation.cotes(Int(i + nbsegclotho / 2)).textorientation = 2
                    cotation.cotes(Int(i + nbsegclotho / 2)).textfont = txtfontSubscript
                Else
                    cotation.cotes(Int(i + nbsegclotho / 2)).cotevalue = Format(beta, "0.0°")
                    cotation.cotes(Int(i + nbsegclotho / 2)).textlocation = 2
                    cotation.cotes(Int(i + nbsegclotho / 2)).textorientation = 2
                End If


            End If


            '--------------------------------------------------------------------
            '-------------- fin cotation ----------------------------------------
            '--------------------------------------------------------------------

        End If

        ' Trims the node and segment arrays to the counts in the contour built above. The onborder
        ' arrays are sized to the same counts.
        ReDim Preserve contour.nodes.x(contour.nodes.nbnodes)
        ReDim Preserve contour.nodes.y(contour.nodes.nbnodes)
        ReDim Preserve contour.nodes.onborder(contour.nodes.nbnodes)
        ReDim Preserve contour.segments.startnode(contour.segments.nbsegments)
        ReDim Preserve contour.segments.endnode(contour.segments.nbsegments)
        ReDim Preserve contour.segments.onborder(contour.segments.nbsegments)

        ' Marks every node and segment of this outline as lying on the border.
        For i = 1 To contour.nodes.nbnodes
            contour.nodes.onborder(i) = True
        Next
        For i = 1 To contour.segments.nbsegments
            contour.segments.onborder(i) = True
        Next

    End Sub

    ''' <summary>
    ''' Adds a node offset by (dx, dy) from the last node, plus a segment to it. A zero offset
    ''' leaves the contour unchanged. The node and segment arrays must already be large enough.
    ''' </summary>
    Public Sub AddLineR(ByRef dx!, ByRef dy!, ByRef contour As STR_CONTOUR)

        If (dx = 0) And (dy = 0) Then Exit Sub
        contour.nodes.nbnodes = contour.nodes.nbnodes + 1
        contour.nodes.x(contour.nodes.nbnodes) = contour.nodes.x(contour.nodes.nbnodes - 1) + dx
        contour.nodes.y(contour.nodes.nbnodes) = contour.nodes.y(contour.nodes.nbnodes - 1) + dy

        contour.segments.nbsegments = contour.segments.nbsegments + 1
        ' If this is the first segment, or the previous segment does not end at the previous node,
        ' the new segment starts at numstartnode. That links the node from StartPoly to the first
        ' new node. Otherwise it continues from the previous segment's end.
        If (contour.segments.nbsegments = 1) Or Not (contour.segments.endnode(contour.segments.nbsegments - 1) = contour.nodes.nbnodes - 1) Then
            contour.segments.startnode(contour.segments.nbsegments) = numstartnode
            contour.segments.endnode(contour.segments.nbsegments) = contour.segments.startnode(contour.segments.nbsegments) + 1
        Else
            contour.segments.startnode(contour.segments.nbsegments) = contour.segments.endnode(contour.segments.nbsegments - 1)
            contour.segments.endnode(contour.segments.nbsegments) = contour.segments.startnode(contour.segments.nbsegments) + 1
        End If

    End Sub

    ''' <summary>
    ''' Adds one segment from the end of the last segment back to numstartnode. This expects at
    ''' least one earlier segment from AddLineR or AddArcR.
    ''' </summary>
    Public Sub ClosePoly(ByRef contour As STR_CONTOUR)
        'fermeture du polygone

        contour.segments.nbsegments = contour.segments.nbsegments + 1
        contour.segments.startnode(contour.segments.nbsegments) = contour.segments.endnode(contour.segments.nbsegments - 1)
        contour.segments.endnode(contour.segments.nbsegments) = numstartnode


    End Sub

    ''' <summary>
    ''' Appends the first node of a polygon and records its index in numstartnode, which AddLineR,
    ''' AddArcR and ClosePoly read.
    ''' </summary>
    Public Sub StartPoly(ByRef xstart!, ByRef ystart!, ByRef contour As STR_CONTOUR)
        'creation d'un polygone - premier point

        contour.nodes.nbnodes = contour.nodes.nbnodes + 1
        contour.nodes.x(contour.nodes.nbnodes) = xstart
        contour.nodes.y(contour.nodes.nbnodes) = ystart
        numstartnode = contour.nodes.nbnodes

    End Sub

    ''' <summary>
    ''' Adds an arc that starts at the last node. startangle is the direction of that node as seen
    ''' from the arc centre, and dangle is the sweep in degrees. Radius ≤ 0, zero sweep or a
    ''' negative segment count leave the contour unchanged.
    ''' </summary>
    Public Sub AddArcR(ByRef radius!, ByRef startangle!, dangle!, ByVal nbsegarc90%, ByRef dimax As Single, ByRef contour As STR_CONTOUR)
        Dim discr2 As Integer
        Dim sh, sv As Single
        Dim j As Integer

        Dim angle As Single


        discr2 = nbsegarc90
        'generation d'un arc-de-cercle. Le premier point est le dernier point cree
        'NB: les angles sont calcules positifs dans le sens trigo (contraire aux aiguilles de montre)

        If radius <= 0 Then Exit Sub
        If nbsegarc90 < 0 Then Exit Sub
        If dangle = 0 Then Exit Sub
        If nbsegarc90 = 0 Then ' option automatique
            ' Automatic count: round(100·radius/dimax), kept between 6 and 50, forced to 3 for
            ' very small arcs, then scaled by LEVEL/2 with a floor of 3. For radius 10 and dimax
            ' 200: 5 is raised to 6, and LEVEL 2 keeps it at 6.
            nbsegarc90 = Math.Max(NBSEGARC90MIN, Math.Min(NBSEGARC90MAX, Int(100 * radius / dimax + 0.5)))
            If radius / dimax <= 0.02 Then
                nbsegarc90 = Int(3.5)
            End If
            nbsegarc90 = Math.Max(NBSEGARC90MIN \ 2, Int(nbsegarc90 * LEVEL / 2 + 0.5))
        End If

        ' A full turn stops one step short, so the last point does not repeat the start: with 6
        ' segments per quarter, 360 becomes 23·15 = 345 degrees.
        If (dangle = 360) Or (dangle = -360) Then dangle = Math.Sign(dangle) * (4 * nbsegarc90 - 1) * 90 / nbsegarc90

        ' Arc centre: the last node moved back by the radius along startangle.
        sh = contour.nodes.x(contour.nodes.nbnodes) - radius * Math.Cos(startangle * PI / 180)
        sv = contour.nodes.y(contour.nodes.nbnodes) - radius * Math.Sin(startangle * PI / 180)

        ' Segments for the sweep: 6 per quarter over 90 degrees gives 6 steps of 15 degrees. The
        ' 0.0001 keeps Int from cutting a product such as 5.99999 down to 5.
        Dim discrmax As Integer = Math.Max(1, Int(nbsegarc90 * Math.Abs(dangle / 90) + 0.0001))
        angle = dangle / discrmax

        For j = 1 To discrmax
            contour.nodes.nbnodes = contour.nodes.nbnodes + 1
            contour.nodes.x(contour.nodes.nbnodes) = sh + radius * Math.Cos((startangle + j * angle) * PI / 180)
            contour.nodes.y(contour.nodes.nbnodes) = sv + radius * Math.Sin((startangle + j * angle) * PI / 180)
            contour.segments.nbsegments = contour.segments.nbsegments + 1
            ' Same linking rule as AddLineR; when continuing, each segment joins the two newest
            ' nodes.
            If (contour.segments.nbsegments = 1) Or Not (contour.segments.endnode(contour.segments.nbsegments - 1) = contour.nodes.nbnodes - 1) Then
                contour.segments.startnode(contour.segments.nbsegments) = numstartnode
                contour.segments.endnode(contour.segments.nbsegments) = contour.segments.startnode(contour.segments.nbsegments) + 1
            Else
                contour.segments.startnode(contour.segments.nbsegments) = contour.nodes.nbnodes - 1
                contour.segments.endnode(contour.segments.nbsegments) = contour.nodes.nbnodes
            End If
        Next

        nbsegarc90 = discr2


    End Sub


End Module
