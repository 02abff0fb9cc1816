' Builds a thin-walled, lipped section outline and, on request, the dimension annotations that go
' with it. The geometry is written as a numbered list of actions in a STR_CHEMIN: straight runs,
' ARCL bends or plain ROTAT turns. Mod_Demarrage.funcCreationContour turns that list into the
' nodes and segments of contour. One of two lists is used: a 17-action one when d is 0, or a
' 22-action one that adds an inclined end piece of length d at angle beta on each lip. When Param
' is nonzero, cotation is filled with length leaders and, for an inclined lip, an angle arc. The
' contour arrays are then trimmed to their final counts and every node and segment is flagged as
' lying on the border.
Partial Module Mod_SectionsParametrees
    ''' <summary>
    ''' Inputs are the section sizes h, b, a, c, e, f, the thickness t, the corner radius res, the
    ''' fold radius ria, the lip extension d and its angle beta in degrees; contour and cotation are
    ''' filled as outputs. Param selects the annotation mode: 0 draws none, 1 shows letter names,
    ''' and any other value shows each size divided by valuecoefdim.
    ''' </summary>
    Sub SectionSigma_Poly(ByRef x0 As Single, ByRef y0 As Single, ByRef h As Single, ByRef b As Single, ByRef a As Single, ByRef e As Single, ByRef f As Single, ByRef c As Single, ByRef t As Single, ByRef res As Single, ByRef ria As Single, ByRef d As Single, ByRef beta As Single, ByRef discr As Integer, ByRef contour As SectionProperties.STR_CONTOUR, ByRef Param As Short, ByRef cotation As STR_COTATION, ByRef valuecoefdim As Single)

        Dim hmax As Single
        Dim nbactions As Integer
        Dim chemin As STR_CHEMIN
        Dim chemin2 As STR_CHEMIN
        Dim beta2, Tx1, Ty1 As Double
        Dim h2 As Double
        Dim dec As Single
        Dim textfont As System.Drawing.Font
        Dim textfont2 As System.Drawing.Font
        Dim textcolor As System.Drawing.Color
        Dim discret As Integer
        Dim k As Integer
        Dim beta3, val1, thetac, razx, dec2 As Double
        Dim Tx0, Ty0 As Single
        Dim icote, iend As Integer

        ' hmax is the larger of h and b, so the spacing of the dimension lines scales with the
        ' biggest overall size.
        hmax = h
        If b > hmax Then hmax = b

        discret = discr
        beta2 = 0

        ' Counts are reset before the outline is built, so no earlier content survives.
        contour.nodes.nbnodes = 0 : contour.segments.nbsegments = 0

        ' 2000 is the point capacity given to the node and segment arrays before the path builder
        ' assigns contour.
        nbactions = 2000 'Valeur max de points
        ReDim contour.nodes.x(nbactions), contour.nodes.y(nbactions), contour.segments.startnode(nbactions), contour.segments.endnode(nbactions)
        ''Demarrage du contour

        If (d = 0) Then


            ' The action arrays are sized 0..17 and only indices 1 to 17 are filled. discretarc90
            ' is 10, which per the unit comment is the number of points used to discretise a bend.
            chemin.nbactions = 17 : ReDim chemin.codeaction(17), chemin.param1(17), chemin.param2(17), chemin.param3(17) : chemin.sectionmince = True : chemin.discretarc90 = 10
            chemin.unit = "mm" 'Nb points discretises


            'specify action sequence

            chemin.codeaction(1) = "SEGDRREL" : chemin.param1(1) = 0 : chemin.param2(1) = c - res : If res = 0 Then chemin.param2(1) = c - t / 2

            chemin.param3(1) = t
            ' A positive res gives a 90 degree bend of param1 res - t/2. Otherwise a bare 90
            ' degree ROTAT makes a sharp corner, and the straight runs are lengthened instead.
            If res > 0 Then chemin.codeaction(2) = "ARCL" : chemin.param1(2) = res - t / 2 : chemin.param2(2) = 90 : chemin.param3(2) = t Else chemin.codeaction(2) = "ROTAT" : chemin.param1(2) = 90 : chemin.param2(2) = 0 : chemin.param3(2) = 0
            ' Flange run. With res > 0 it is b - 2*res, and the two bends each add res - t/2,
            ' totalling b - t. With res = 0 it is set to b - t directly, so both cases span the
            ' same length.
            chemin.codeaction(3) = "SEGDR" : chemin.param1(3) = b - res * 2 : If res = 0 Then chemin.param1(3) = chemin.param1(3) - t

            chemin.param2(3) = 0 : chemin.param3(3) = t

            If res > 0 Then chemin.codeaction(4) = "ARCL" : chemin.param1(4) = res - t / 2 : chemin.param2(4) = 90 : chemin.param3(4) = t Else chemin.codeaction(4) = "ROTAT" : chemin.param1(4) = 90 : chemin.param2(4) = 0 : chemin.param3(4) = 0

            ' Upper web run. This is a - res plus a bend of res - t/2, or a - t/2 with sharp
            ' corners, so both reach a - t/2.
            chemin.codeaction(5) = "SEGDR" : chemin.param1(5) = a - res : If res = 0 Then chemin.param1(5) = chemin.param1(5) - t / 2

            chemin.param2(5) = 0 : chemin.param3(5) = t

            ' beta2 is the fold angle in degrees, atan(f/e). For e=20 and f=15 this gives about
            ' 36.87. In floating point, e = 0 with f nonzero gives an infinite ratio and beta2 of
            ' 90, while e = f = 0 gives NaN.
            beta2 = Math.Atan(f / e) / Math.PI * 180 'Angle que fait le segment e/f

            ' A positive ria gives a bend of param1 ria + t/2 through beta2. Otherwise a ROTAT of
            ' beta2 gives a sharp fold.
            If (ria > 0) Then chemin.codeaction(6) = "ARCL" : chemin.param1(6) = ria + t / 2 : chemin.param2(6) = beta2 : chemin.param3(6) = t Else chemin.codeaction(6) = "ROTAT" : chemin.param1(6) = beta2 : chemin.param2(6) = 0 : chemin.param3(6) = 0

            ' The fold is given as the offset pair (f, -e), matching the e/f sizes directly. The
            ' 22-action list instead gives it as a length of sqrt(e^2+f^2).
            chemin.codeaction(7) = "SEGDRREL" : chemin.param1(7) = f : chemin.param2(7) = -e : chemin.param3(7) = t

            If (ria > 0) Then chemin.codeaction(8) = "ARCL" : chemin.param1(8) = ria + t / 2 : chemin.param2(8) = -beta2 : chemin.param3(8) = t Else chemin.codeaction(8) = "ROTAT" : chemin.param1(8) = -beta2 : chemin.param2(8) = 0 : chemin.param3(8) = 0

            ' val1 is what is left of h for the middle web after the two a parts, the two e folds
            ' and, when ria is nonzero, four arc rises of (ria + t/2)*sin(beta2). For h=200, a=60,
            ' e=20 and ria=0: 200 - 120 - 40 = 40.
            If Not (ria = 0) Then val1 = h - 2 * a - 2 * e - 4 * (ria + t / 2) * Math.Sin(beta2 / 180 * Math.PI) Else val1 = h - 2 * a - 2 * e

            ' Middle web, run with offsets (0, -val1).
            chemin.codeaction(9) = "SEGDRREL" : chemin.param1(9) = 0 : chemin.param2(9) = -val1 : chemin.param3(9) = t

            If (ria > 0) Then chemin.codeaction(10) = "ARCL" : chemin.param1(10) = ria + t / 2 : chemin.param2(10) = -beta2 : chemin.param3(10) = t Else chemin.codeaction(10) = "ROTAT" : chemin.param1(10) = -beta2 : chemin.param2(10) = 0 : chemin.param3(10) = 0

            ' Second fold, offset (-f, -e), mirroring action 7 so the web returns to its original
            ' line.
            chemin.codeaction(11) = "SEGDRREL" : chemin.param1(11) = -f : chemin.param2(11) = -e : chemin.param3(11) = t

            If (ria > 0) Then chemin.codeaction(12) = "ARCL" : chemin.param1(12) = ria + t / 2 : chemin.param2(12) = beta2 : chemin.param3(12) = t Else chemin.codeaction(12) = "ROTAT" : chemin.param1(12) = beta2 : chemin.param2(12) = 0 : chemin.param3(12) = 0

            ' Lower web, run with offset -(a - res). When res = 0, adding t/2 makes it -(a - t/2),
            ' matching the upper web in action 5.
            chemin.codeaction(13) = "SEGDRREL" : chemin.param1(13) = 0 : chemin.param2(13) = -(a - res) : If res = 0 Then chemin.param2(13) = chemin.param2(13) + t / 2

            chemin.param3(13) = t

            If res > 0 Then chemin.codeaction(14) = "ARCL" : chemin.param1(14) = res - t / 2 : chemin.param2(14) = 90 : chemin.param3(14) = t Else chemin.codeaction(14) = "ROTAT" : chemin.param1(14) = 90 : chemin.param2(14) = 0 : chemin.param3(14) = 0

            ' Lower flange, with the same b - 2*res or b - t rule as action 3.
            chemin.codeaction(15) = "SEGDRREL" : chemin.param1(15) = b - res * 2 : If res = 0 Then chemin.param1(15) = chemin.param1(15) - t

            chemin.param2(15) = 0 : chemin.param3(15) = t

            If res > 0 Then chemin.codeaction(16) = "ARCL" : chemin.param1(16) = res - t / 2 : chemin.param2(16) = 90 : chemin.param3(16) = t Else chemin.codeaction(16) = "ROTAT" : chemin.param1(16) = 90 : chemin.param2(16) = 0 : chemin.param3(16) = 0

            ' Closing lip, mirroring action 1.
            chemin.codeaction(17) = "SEGDRREL" : chemin.param1(17) = 0 : chemin.param2(17) = c - res : If res = 0 Then chemin.param2(17) = c - t / 2

            chemin.param3(17) = t

            ' The builder's result replaces contour as a whole, including the arrays sized above.
            contour = Mod_Demarrage.funcCreationContour(chemin)
        Else


            ' With d nonzero, the list grows to 22 actions: an inclined extension of length d is
            ' added at both ends, together with the bends that join it to the lips.
            chemin2.nbactions = 22 : ReDim chemin2.codeaction(22), chemin2.param1(22), chemin2.param2(22), chemin2.param3(22) : chemin2.sectionmince = True : chemin2.discretarc90 = 10
            chemin2.unit = "mm" 'Nb points discretises


            'specify action sequence

            chemin2.codeaction(1) = "ROTAT" : chemin2.param1(1) = 90 - beta : chemin2.param2(1) = 0 : chemin2.param3(1) = 0
            ' Action 1 turns by 90 - beta before this run of length d, so the extension leans by
            ' beta from the lip.
            chemin2.codeaction(2) = "SEGDR" : chemin2.param1(2) = d : chemin2.param2(2) = 0 : chemin2.param3(2) = t

            ' Joins the extension to the lip through the angle beta, either as a bend of res - t/2
            ' or as a sharp ROTAT.
            If (res > 0) Then chemin2.codeaction(3) = "ARCL" : chemin2.param1(3) = res - t / 2 : chemin2.param2(3) = beta : chemin2.param3(3) = t Else chemin2.codeaction(3) = "ROTAT" : chemin2.param1(3) = beta : chemin2.param2(3) = 0 : chemin2.param3(3) = 0

            ' Lip run. This is c - res, or c - t/2 with sharp corners, as in the 17-action list.
            chemin2.codeaction(4) = "SEGDR" : chemin2.param2(4) = 0 : chemin2.param3(4) = t : chemin2.param1(4) = c - res : If res = 0 Then chemin2.param1(4) = c - t / 2

            If res > 0 Then chemin2.codeaction(5) = "ARCL" : chemin2.param1(5) = res - t / 2 : chemin2.param2(5) = 90 : chemin2.param3(5) = t Else chemin2.codeaction(5) = "ROTAT" : chemin2.param1(5) = 90 : chemin2.param2(5) = 0 : chemin2.param3(5) = 0

            ' Upper flange, b - 2*res or b - t.
            chemin2.codeaction(6) = "SEGDR" : chemin2.param2(6) = 0 : chemin2.param3(6) = t : chemin2.param1(6) = b - res * 2 : If res = 0 Then chemin2.param1(6) = chemin2.param1(6) - t

            If res > 0 Then chemin2.codeaction(7) = "ARCL" : chemin2.param1(7) = res - t / 2 : chemin2.param2(7) = 90 : chemin2.param3(7) = t Else chemin2.codeaction(7) = "ROTAT" : chemin2.param1(7) = 90 : chemin2.param2(7) = 0 : chemin2.param3(7) = 0

            ' Upper web, a - res or a - t/2.
            chemin2.codeaction(8) = "SEGDR" : chemin2.param2(8) = 0 : chemin2.param3(8) = t : chemin2.param1(8) = a - res : If res = 0 Then chemin2.param1(8) = chemin2.param1(8) - t / 2

            ' beta2 is computed the same way as in the other list.
            beta2 = Math.Atan(f / e) / Math.PI * 180 'Angle que fait le segment e/f

            If (ria > 0) Then chemin2.codeaction(9) = "ARCL" : chemin2.param1(9) = ria + t / 2 : chemin2.param2(9) = beta2 : chemin2.param3(9) = t Else chemin2.codeaction(9) = "ROTAT" : chemin2.param1(9) = beta2 : chemin2.param2(9) = 0 : chemin2.param3(9) = 0

            ' The fold is given as a length along the current direction. For e=20 and f=15 that is
            ' 25.
            chemin2.codeaction(10) = "SEGDR" : chemin2.param1(10) = Math.Sqrt(e ^ 2 + f ^ 2) : chemin2.param2(10) = 0 : chemin2.param3(10) = t

            If (ria > 0) Then chemin2.codeaction(11) = "ARCL" : chemin2.param1(11) = ria + t / 2 : chemin2.param2(11) = -beta2 : chemin2.param3(11) = t Else chemin2.codeaction(11) = "ROTAT" : chemin2.param1(11) = -beta2 : chemin2.param2(11) = 0 : chemin2.param3(11) = 0

            ' h2 is the same middle-web length as val1 in the other list.
            If Not (ria = 0) Then h2 = h - 2 * a - 2 * e - 4 * (ria + t / 2) * Math.Sin(beta2 / 180 * Math.PI) Else h2 = h - 2 * a - 2 * e

            chemin2.codeaction(12) = "SEGDR" : chemin2.param1(12) = h2 : chemin2.param2(12) = 0 : chemin2.param3(12) = t

            If (ria > 0) Then chemin2.codeaction(13) = "ARCL" : chemin2.param1(13) = ria + t / 2 : chemin2.param2(13) = -beta2 : chemin2.param3(13) = t Else chemin2.codeaction(13) = "ROTAT" : chemin2.param1(13) = -beta2 : chemin2.param2(13) = 0 : chemin2.param3(13) = 0

            ' Second fold, again of length sqrt(e^2+f^2), after the turn of -beta2.
            chemin2.codeaction(14) = "SEGDR" : chemin2.param1(14) = Math.Sqrt(e ^ 2 + f ^ 2) : chemin2.param2(14) = 0 : chemin2.param3(14) = t

            If (ria > 0) Then chemin2.codeaction(15) = "ARCL" : chemin2.param1(15) = ria + t / 2 : chemin2.param2(15) = beta2 : chemin2.param3(15) = t Else chemin2.codeaction(15) = "ROTAT" : chemin2.param1(15) = beta2 : chemin2.param2(15) = 0 : chemin2.param3(15) = 0

            ' Lower web, mirroring action 8.
            chemin2.codeaction(16) = "SEGDR" : chemin2.param2(16) = 0 : chemin2.param3(16) = t : chemin2.param1(16) = a - res : If res = 0 Then chemin2.param1(16) = chemin2.param1(16) - t / 2

            If res > 0 Then chemin2.codeaction(17) = "ARCL" : chemin2.param1(17) = res - t / 2 : chemin2.param2(17) = 90 : chemin2.param3(17) = t Else chemin2.codeaction(17) = "ROTAT" : chemin2.param1(17) = 90 : chemin2.param2(17) = 0 : chemin2.param3(17) = 0

            ' Lower flange, mirroring action 6.
            chemin2.codeaction(18) = "SEGDR" : chemin2.param2(18) = 0 : chemin2.param3(18) = t : chemin2.param1(18) = b - res * 2 : If res = 0 Then chemin2.param1(18) = chemin2.param1(18) - t

            If res > 0 Then chemin2.codeaction(19) = "ARCL" : chemin2.param1(19) = res - t / 2 : chemin2.param2(19) = 90 : chemin2.param3(19) = t Else chemin2.codeaction(19) = "ROTAT" : chemin2.param1(19) = 90 : chemin2.param2(19) = 0 : chemin2.param3(19) = 0

            ' Closing lip, mirroring action 4.
            chemin2.codeaction(20) = "SEGDR" : chemin2.param2(20) = 0 : chemin2.param3(20) = t : chemin2.param1(20) = c - res : If res = 0 Then chemin2.param1(20) = c - t / 2

            ' Bend back through beta before the final extension, mirroring action 3.
            If res > 0 Then chemin2.codeaction(21) = "ARCL" : chemin2.param1(21) = res - t / 2 : chemin2.param2(21) = beta : chemin2.param3(21) = t Else chemin2.codeaction(21) = "ROTAT" : chemin2.param1(21) = beta : chemin2.param2(21) = 0 : chemin2.param3(21) = 0

            ' The final extension of length d makes the outline symmetric about the middle web.
            chemin2.codeaction(22) = "SEGDR" : chemin2.param1(22) = d : chemin2.param2(22) = 0 : chemin2.param3(22) = t

            contour = Mod_Demarrage.funcCreationContour(chemin2)

        End If

        ' Param is a Short tested as a truth value, so any nonzero value builds the annotations.
        If Param Then 'Avec valeurs

            ' Arial is used for the length labels. The Symbol font set below is used only for the
            ' angle label when Param = 1.
            textfont = New Font("Arial", COTATIONFONTSIZE)
            textcolor = New System.Drawing.Color
            Dim flechecolor As New Color()

            textcolor = Color.Blue
            flechecolor = Color.Red

            ' dec is the gap between the outline and a dimension line. The b and h lines sit at
            ' 2*dec, and the a and e lines at dec. For hmax=200 and COTATIONRAPSPACE=20, dec would
            ' be 10.
            dec = hmax / COTATIONRAPSPACE
            textfont2 = New Font("Symbol", COTATIONFONTSIZE)

            ' 13 slots cover the nine base dimensions, the d dimension, two construction lines and
            ' the first chord of the angle arc. Tx0 and Ty0 move all leaders to the lip end, past
            ' the inclined extension and its bend.
            If d > 0 Then
                cotation.nbcotes = 13 'Nb de cote à afficher
                Tx0 = (d * Math.Cos((90 - beta) / 180 * Math.PI)) + Math.Max((res - t / 2), 0) * (1 - Math.Cos(beta / 180 * Math.PI)) + t / 2
                Ty0 = (d * Math.Sin((90 - beta) / 180 * Math.PI)) + Math.Max((res - t / 2), 0) * Math.Sin(beta / 180 * Math.PI)
            Else
                ' Without an extension, the lip end is at the origin, and the nine slots cover b,
                ' h, a, c, e, f, ria, res and t.
                cotation.nbcotes = 9 'Nb de cote à afficher
                Tx0 = 0 : Ty0 = 0
            End If
            ' Slots run from 1 to nbcotes, and index 0 is left unused.
            ReDim cotation.cotes(cotation.nbcotes)
            ' Every slot first gets arrows at both ends, red arrows, blue Arial text and text
            ' placement 2. The leaders below then override only what differs.
            For icote = 1 To cotation.nbcotes
                cotation.cotes(icote).flechestart = True
                cotation.cotes(icote).flecheend = True
                cotation.cotes(icote).flechesinversees = False
                cotation.cotes(icote).flechecolor = flechecolor
                cotation.cotes(icote).textlocation = 2 '0=center à l'intérieur, 1=à gauche, 2=à droite,3=haut,4=bas
                cotation.cotes(icote).textorientation = 2
                cotation.cotes(icote).textfont = textfont
                cotation.cotes(icote).textcolor = textcolor
            Next icote

            icote = 0

            ' b runs horizontally from Tx0 to Tx0 - b at height Ty0 + c + 2*dec. The outline
            ' therefore extends toward negative X, with its top at Ty0 + c.
            icote = icote + 1 'Dimension b
            cotation.cotes(icote).startpoint.X = Tx0
            cotation.cotes(icote).startpoint.Y = Ty0 + c + 2 * dec
            cotation.cotes(icote).endpoint.X = cotation.cotes(icote).startpoint.X - b
            cotation.cotes(icote).endpoint.Y = cotation.cotes(icote).startpoint.Y
            If Param = 1 Then cotation.cotes(icote).cotevalue = "b" Else cotation.cotes(icote).cotevalue = b / valuecoefdim
            cotation.cotes(icote).textlocation = 2 'Position du texte
            cotation.cotes(icote).textorientation = 2 'Orientation du texte

            ' h spans from the bottom edge Ty0 + c - h up to the top Ty0 + c, placed 2*dec left of
            ' the outer web face.
            icote = icote + 1 'Dimension h
            cotation.cotes(icote).startpoint.X = Tx0 - b - 2 * dec
            cotation.cotes(icote).startpoint.Y = Ty0 + c - h
            cotation.cotes(icote).endpoint.X = cotation.cotes(icote).startpoint.X
            cotation.cotes(icote).endpoint.Y = cotation.cotes(icote).startpoint.Y + h
            If Param = 1 Then cotation.cotes(icote).cotevalue = "h" Else cotation.cotes(icote).cotevalue = h / valuecoefdim
            cotation.cotes(icote).textlocation = 2 'Position du texte
            cotation.cotes(icote).textorientation = 2 'Orientation du texte


            ' a is measured down from the top, one dec from the web, so it sits inside the h line.
            icote = icote + 1 'Dimension a
            cotation.cotes(icote).startpoint.X = Tx0 - b - dec
            cotation.cotes(icote).startpoint.Y = Ty0 + c - a
            cotation.cotes(icote).endpoint.X = cotation.cotes(icote).startpoint.X
            cotation.cotes(icote).endpoint.Y = cotation.cotes(icote).startpoint.Y + a
            If Param = 1 Then cotation.cotes(icote).cotevalue = "a" Else cotation.cotes(icote).cotevalue = a / valuecoefdim
            cotation.cotes(icote).textlocation = 2 'Position du texte
            cotation.cotes(icote).textorientation = 2 'Orientation du texte

            ' c is the lip height from Ty0 up to Ty0 + c, drawn dec to the right of the lip.
            icote = icote + 1 'Dimension c
            cotation.cotes(icote).startpoint.X = Tx0 + dec
            cotation.cotes(icote).startpoint.Y = Ty0
            cotation.cotes(icote).endpoint.X = cotation.cotes(icote).startpoint.X
            cotation.cotes(icote).endpoint.Y = cotation.cotes(icote).startpoint.Y + c
            If Param = 1 Then cotation.cotes(icote).cotevalue = "c" Else cotation.cotes(icote).cotevalue = c / valuecoefdim
            cotation.cotes(icote).textlocation = 2 'Position du texte
            cotation.cotes(icote).textorientation = 2 'Orientation du texte

            icote = icote + 1 'Dimension e
            cotation.cotes(icote).startpoint.X = Tx0 - b - dec
            ' The e leader starts below the upper web part a and, when ria is nonzero, below the
            ' arc rise (ria + t/2)*sin(beta2).
            If Not (ria = 0) Then cotation.cotes(icote).startpoint.Y = Ty0 + c - a - (ria + t / 2) * Math.Sin(beta2 / 180 * Math.PI) - e Else cotation.cotes(icote).startpoint.Y = Ty0 + c - a - e
            cotation.cotes(icote).endpoint.X = cotation.cotes(icote).startpoint.X
            cotation.cotes(icote).endpoint.Y = cotation.cotes(icote).startpoint.Y + e
            If Param = 1 Then cotation.cotes(icote).cotevalue = "e" Else cotation.cotes(icote).cotevalue = e / valuecoefdim
            cotation.cotes(icote).textlocation = 2 'Position du texte
            cotation.cotes(icote).textorientation = 2 'Orientation du texte


            icote = icote + 1 'Dimension f
            ' f is drawn horizontally at mid height, starting at the web centreline plus, for a
            ' round fold, the arc's sideways shift (ria + t/2)*(1 - cos(beta2)).
            If Not (ria = 0) Then cotation.cotes(icote).startpoint.X = Tx0 - b + t / 2 + (ria + t / 2) * (1 - Math.Cos(beta2 / 180 * Math.PI)) Else cotation.cotes(icote).startpoint.X = Tx0 - b + t / 2
            cotation.cotes(icote).startpoint.Y = Ty0 + c - h / 2
            cotation.cotes(icote).endpoint.X = cotation.cotes(icote).startpoint.X + f
            cotation.cotes(icote).endpoint.Y = cotation.cotes(icote).startpoint.Y
            If Param = 1 Then cotation.cotes(icote).cotevalue = "f" Else cotation.cotes(icote).cotevalue = f / valuecoefdim
            cotation.cotes(icote).textlocation = 2 'Position du texte
            cotation.cotes(icote).textorientation = 2 'Orientation du texte

            ' The ria leader points from a spot on the fold arc at half the fold angle, beta2/2.
            ' It has only a start arrow and its text below.
            If (ria > 0) Then
                icote = icote + 1 'Dimension ria
                cotation.cotes(icote).endpoint.X = Tx0 - b + ria
                cotation.cotes(icote).endpoint.Y = Ty0 + c - a
                cotation.cotes(icote).startpoint.X = Tx0 - b + t + ria * (1 - Math.Cos(beta2 / 2 / 180 * Math.PI))
                cotation.cotes(icote).startpoint.Y = Ty0 + c - a - ria * Math.Sin(beta2 / 2 / 180 * Math.PI)
                If Param = 1 Then cotation.cotes(icote).cotevalue = " ria" Else cotation.cotes(icote).cotevalue = ria / valuecoefdim
                cotation.cotes(icote).textlocation = 4 'Position du texte
                cotation.cotes(icote).textorientation = 2 'Orientation du texte
                cotation.cotes(icote).flechesinversees = False
                cotation.cotes(icote).flechestart = True
                cotation.cotes(icote).flecheend = False
            Else
                ' With no fold radius the slot is dropped from the count, and icote is not
                ' advanced, so later leaders close the gap.
                cotation.nbcotes = cotation.nbcotes - 1
            End If
            ' The res leader runs at 45 degrees from the corner, since 0.707 is about cos 45 for
            ' both components. Only its end arrow is kept.
            If (res > 0) Then
                icote = icote + 1 'Dimension res
                cotation.cotes(icote).startpoint.X = Tx0 - res
                cotation.cotes(icote).startpoint.Y = Ty0 + c - res
                cotation.cotes(icote).endpoint.X = cotation.cotes(icote).startpoint.X + 0.707 * res
                cotation.cotes(icote).endpoint.Y = cotation.cotes(icote).startpoint.Y + 0.707 * res
                If Param = 1 Then cotation.cotes(icote).cotevalue = " res" Else cotation.cotes(icote).cotevalue = res / valuecoefdim
                cotation.cotes(icote).textlocation = 3 'Position du texte
                cotation.cotes(icote).textorientation = 2 'Orientation du texte
                cotation.cotes(icote).flechesinversees = False
                cotation.cotes(icote).flechestart = False
            Else
                cotation.nbcotes = cotation.nbcotes - 1
            End If
            ' t is measured across the top flange at mid span, with inverted arrows pointing
            ' inward across the thickness.
            icote = icote + 1 'Dimension t
            cotation.cotes(icote).startpoint.X = Tx0 - b / 2
            cotation.cotes(icote).startpoint.Y = Ty0 + c - t
            cotation.cotes(icote).endpoint.X = cotation.cotes(icote).startpoint.X
            cotation.cotes(icote).endpoint.Y = cotation.cotes(icote).startpoint.Y + t
            If Param = 1 Then cotation.cotes(icote).cotevalue = "t" Else cotation.cotes(icote).cotevalue = t / valuecoefdim
            cotation.cotes(icote).textlocation = 4 'Position du texte
            cotation.cotes(icote).textorientation = 2 'Orientation du texte
            cotation.cotes(icote).flechesinversees = True

            ' d runs along the inclined extension, in the direction (sin beta, cos beta), offset
            ' by t/2 + dec to one side.
            If (d > 0) Then
                icote = icote + 1 'Dimension d
                cotation.cotes(icote).startpoint.X = 0 + (t / 2 + dec) * Math.Cos(beta / 180 * Math.PI)
                cotation.cotes(icote).startpoint.Y = 0 - (t / 2 + dec) * Math.Sin(beta / 180 * Math.PI)
                cotation.cotes(icote).endpoint.X = cotation.cotes(icote).startpoint.X + d * Math.Sin(beta / 180 * Math.PI)
                cotation.cotes(icote).endpoint.Y = cotation.cotes(icote).startpoint.Y + d * Math.Cos(beta / 180 * Math.PI)
                If Param = 1 Then cotation.cotes(icote).cotevalue = "d" Else cotation.cotes(icote).cotevalue = d / valuecoefdim
                cotation.cotes(icote).textlocation = 2 'Position du texte
                cotation.cotes(icote).textorientation = 2 'Orientation du texte

                ' The angle annotation is built only for a nonzero beta, as two construction lines
                ' plus an arc made of chords.
                If Not (beta = 0) Then
                    icote = icote + 1
                    k = 1
                    ' Each pass places a line of length (k+1)*c shifted by k*c along the beta
                    ' direction. The loop stops once the start Y rises above Ty0 + h/2 - t/2.
                    Do
                        cotation.cotes(icote).startpoint.X = cotation.cotes(1).endpoint.X + (res - t / 2) * Math.Sin(beta / 180 * Math.PI) - k * c * Math.Cos(beta / 180 * Math.PI)
                        cotation.cotes(icote).startpoint.Y = Ty0 + (h / 2 - t / 2) - (res - t / 2) * (1 - Math.Cos(beta / 180 * Math.PI)) + k * c * Math.Sin(beta / 180 * Math.PI)
                        cotation.cotes(icote).endpoint.X = cotation.cotes(icote).startpoint.X + (k + 1) * c * Math.Cos(beta / 180 * Math.PI)
                        cotation.cotes(icote).endpoint.Y = cotation.cotes(icote).startpoint.Y - (k + 1) * c * Math.Sin(beta / 180 * Math.PI)
                        k = k + 1
                    Loop While Not (cotation.cotes(icote).startpoint.Y > Ty0 + h / 2 - t / 2)

                    ' The slot is then set to a vertical line without text or arrows, at X = Tx0 -
                    ' t/2, ending at the bottom level Ty0 + c - h.
                    cotation.cotes(icote).startpoint.X = Tx0 - t / 2
                    cotation.cotes(icote).startpoint.Y = Ty0 - h + c * 3 / 2 + (d + c) + res
                    cotation.cotes(icote).endpoint.X = Tx0 - t / 2
                    cotation.cotes(icote).endpoint.Y = Ty0 + c - h
                    If Param = 1 Then cotation.cotes(icote).cotevalue = Nothing : cotation.cotes(icote).flechestart = False : cotation.cotes(icote).flecheend = False Else cotation.cotes(icote).cotevalue = Nothing
                    cotation.cotes(icote).textlocation = 3 'Position du texte
                    cotation.cotes(icote).textorientation = 0 'Orientation du texte
                    cotation.cotes(icote).flechestart = False
                    cotation.cotes(icote).flecheend = False
                    cotation.cotes(icote).flechesinversees = False

                    ' This is a second construction line of length 2*d in the direction (-sin
                    ' beta, cos beta), through a point near the extension.
                    icote = icote + 1
                    cotation.cotes(icote).startpoint.X = Tx0 - t / 2 - (res - t / 2) * (1 - Math.Cos(beta / 180 * Math.PI)) + 0.5 * d * Math.Sin(beta / 180 * Math.PI)
                    cotation.cotes(icote).startpoint.Y = Ty0 - h + c + (res - t / 2) * Math.Sin(beta / 180 * Math.PI) + c - 0.5 * d * Math.Cos(beta / 180 * Math.PI)
                    cotation.cotes(icote).endpoint.X = cotation.cotes(icote).startpoint.X - 2 * d * Math.Sin(beta / 180 * Math.PI)
                    cotation.cotes(icote).endpoint.Y = cotation.cotes(icote).startpoint.Y + 2 * d * Math.Cos(beta / 180 * Math.PI)
                    razx = cotation.cotes(icote).startpoint.X
                    ' beta3 is the distance along that line from its start to the vertical X = Tx0
                    ' - t/2. With it, (Tx1, Ty1) is where the two construction lines meet, and
                    ' that point becomes the centre of the angle arc.
                    beta3 = (Tx0 - t / 2 - razx) / -Math.Sin(beta / 180 * Math.PI)
                    Tx1 = Tx0 - t / 2
                    Ty1 = cotation.cotes(icote).startpoint.Y + beta3 * Math.Cos(beta / 180 * Math.PI)
                    If Param = 1 Then cotation.cotes(icote).cotevalue = Nothing : cotation.cotes(icote).flechestart = False : cotation.cotes(icote).flecheend = False Else cotation.cotes(icote).cotevalue = Nothing
                    cotation.cotes(icote).textlocation = 3 'Position du texte
                    cotation.cotes(icote).textorientation = 0 'Orientation du texte
                    cotation.cotes(icote).flechestart = False
                    cotation.cotes(icote).flecheend = False
                    cotation.cotes(icote).flechesinversees = False

                    If Param = 1 Then cotation.cotes(icote).cotevalue = Nothing : cotation.cotes(icote).flechestart = False : cotation.cotes(icote).flecheend = False Else cotation.cotes(icote).cotevalue = Nothing
                    cotation.cotes(icote).textlocation = 3 'Position du texte
                    cotation.cotes(icote).textorientation = 0 'Orientation du texte
                    cotation.cotes(icote).flechestart = False
                    cotation.cotes(icote).flecheend = False
                    cotation.cotes(icote).flechesinversees = False

                    ' The arc gets at least 5 chords, or one per 5 degrees. beta = 30 gives 6
                    ' chords of 5 degrees each, while beta = 15 gives 5 chords of 3 degrees each.
                    nbactions = CInt(Math.Max(5, Math.Abs(beta / 5)))
                    ' One arc slot was already counted among the 13, so nbactions - 1 more are
                    ' added, and Preserve keeps the leaders already set.
                    cotation.nbcotes = cotation.nbcotes + nbactions - 1
                    ReDim Preserve cotation.cotes(cotation.nbcotes)
                    ' The arc has radius d about (Tx1, Ty1), and the point at angle theta is (Tx1
                    ' - d*sin(theta), Ty1 + d*cos(theta)).
                    dec2 = d
                    thetac = beta / nbactions
                    icote = icote + 1

                    ' The first chord runs from straight above the centre, at theta = 0, to theta
                    ' = beta/nbactions. It is styled by hand because the added slots never went
                    ' through the default loop.
                    cotation.cotes(icote).startpoint.X = Tx1
                    cotation.cotes(icote).startpoint.Y = Ty1 + dec2
                    cotation.cotes(icote).endpoint.X = Tx1 - dec2 * Math.Sin(thetac / 180 * Math.PI)
                    cotation.cotes(icote).endpoint.Y = Ty1 + dec2 - dec2 * (1 - Math.Cos(thetac / 180 * Math.PI))
                    cotation.cotes(icote).cotevalue = Nothing
                    cotation.cotes(icote).flechestart = False
                    cotation.cotes(icote).flecheend = False
                    cotation.cotes(icote).flechesinversees = False
                    cotation.cotes(icote).flechecolor = flechecolor
                    cotation.cotes(icote).textlocation = 2
                    cotation.cotes(icote).textorientation = 2
                    cotation.cotes(icote).textfont = textfont
                    cotation.cotes(icote).textcolor = textcolor
                    thetac = thetac + beta / nbactions

                    iend = icote
                    ' Each chord starts where the previous one ended, so the chords form one
                    ' continuous polyline up to theta = beta.
                    For icote = iend + 1 To cotation.nbcotes
                        cotation.cotes(icote).startpoint.X = cotation.cotes(icote - 1).endpoint.X
                        cotation.cotes(icote).startpoint.Y = cotation.cotes(icote - 1).endpoint.Y
                        cotation.cotes(icote).endpoint.X = Tx1 - dec2 * Math.Sin(thetac / 180 * Math.PI)
                        cotation.cotes(icote).endpoint.Y = Ty1 + dec2 - dec2 * (1 - Math.Cos(thetac / 180 * Math.PI))
                        cotation.cotes(icote).cotevalue = Nothing
                        cotation.cotes(icote).flechestart = False
                        cotation.cotes(icote).flecheend = False
                        cotation.cotes(icote).flechesinversees = False
                        cotation.cotes(icote).flechecolor = flechecolor
                        cotation.cotes(icote).textlocation = 2
                        cotation.cotes(icote).textorientation = 2
                        cotation.cotes(icote).textfont = textfont
                        cotation.cotes(icote).textcolor = textcolor
                        thetac = thetac + beta / nbactions
                    Next icote
                    ' After the loop, icote - 1 equals nbcotes, so only the last chord gets an end
                    ' arrow.
                    cotation.cotes(icote - 1).flechestart = False
                    cotation.cotes(icote - 1).flecheend = True
                    cotation.cotes(icote - 1).flechesinversees = False
                    ' The label sits on the middle chord, at Int(iend + nbactions/2). For iend=13
                    ' and nbactions=6 that is slot 16. With Param = 1 it is the letter b in the
                    ' Symbol font, which renders as the Greek beta.
                    If Param = 1 Then
                        cotation.cotes(Int(iend + nbactions / 2)).cotevalue = "b"
                        cotation.cotes(Int(iend + nbactions / 2)).flechestart = False
                        cotation.cotes(Int(iend + nbactions / 2)).flecheend = False
                        cotation.cotes(Int(iend + nbactions / 2)).textlocation = 2
                        cotation.cotes(Int(iend + nbactions / 2)).textorientation = 2
                        cotation.cotes(Int(iend + nbactions / 2)).textfont = textfont2
                    Else
                        ' The numeric label is beta with one decimal and a degree sign, so 30
                        ' shows as 30.0°.
                        cotation.cotes(Int(iend + nbactions / 2)).cotevalue = Format(beta, "0.0°")
                        cotation.cotes(Int(iend + nbactions / 2)).textlocation = 2
                        cotation.cotes(Int(iend + nbactions / 2)).textorientation = 2
                    End If

                End If
            End If

        End If

        ' Arrays are cut to the counts the builder reported, and the onborder arrays are created
        ' at the same size.
        ReDim Preserve contour.nodes.x(contour.nodes.nbnodes), contour.nodes.y(contour.nodes.nbnodes), contour.nodes.onborder(contour.nodes.nbnodes)
        ReDim Preserve contour.segments.startnode(contour.segments.nbsegments), contour.segments.endnode(contour.segments.nbsegments), contour.segments.onborder(contour.segments.nbsegments)
        ' Flags run from index 1, matching the 1-based counts. Index 0 keeps its default of False.
        For k = 1 To contour.nodes.nbnodes
            contour.nodes.onborder(k) = True
        Next
        For k = 1 To contour.segments.nbsegments
            contour.segments.onborder(k) = True
        Next

    End Sub


End Module
