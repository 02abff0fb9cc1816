' Builds and paints layered 2D drawings of a section. The Convert_ and AddPoint routines turn
' contours, meshes, filled triangles, dimension annotations and characteristic axes and points
' into polygons, lines, broken lines, arrows, marks, axis frames and texts appended to a
' STR_LAYER, and Draw_Drawing paints every layer through PropSection. Each collection in a layer
' is used from index 1 with slot 0 left empty, so a layer must pass through
' Initialize_DrawingLayer before any append routine calls GetUpperBound on it. Before painting,
' GetMyParAff fixes the plot parameters from a bounding rectangle. RectangleExinscrit rebuilds
' that rectangle when its x1 is zero and writes it back through the ByRef argument for later
' calls.
Imports SectionProperties

Module Mod_GraphiquesProjet

    ''' <summary>
    ''' Draws the zoom frame as a 1-pixel dashed blue outline. Min and Abs normalise the two
    ''' corners, so a drag in any direction works: corners (50,80) and (10,20) give a rectangle at
    ''' (10,20) that is 40 wide and 60 high.
    ''' </summary>
    Public Sub Draw_ZoomRectangle(ByRef MyGr As Graphics, ByVal ZoomRect As STR_RECTANGLEZ)
        Dim myPen As New Pen(Color.Blue, 1)
        myPen.DashStyle = Drawing2D.DashStyle.Dash
        MyGr.DrawRectangle(myPen, Math.Min(ZoomRect.x1, ZoomRect.x2), Math.Min(ZoomRect.y1, ZoomRect.y2), Math.Abs(ZoomRect.x2 - ZoomRect.x1), Math.Abs(ZoomRect.y2 - ZoomRect.y1))
    End Sub

    ''' <summary>
    ''' Computes the bounding box of every non-removed element of every layer and writes it to rect,
    ''' with (x1,y1) as the minimum and (x2,y2) as the maximum. Hidden elements still count, so
    ''' hiding an element does not shrink the box. Points are taken as they are. Axis frames and
    ''' texts have a size tied to the sWI by sHI window rather than to drawing units, so for them
    ''' the code solves for the box edge they reach once the box is scaled to the window. MyGr is
    ''' used only to measure text.
    ''' </summary>
    Public Sub RectangleExinscrit(ByRef MyGr As Graphics, ByRef sWI As Single, ByRef sHI As Single, ByRef mydrawing As STR_DRAWING, ByRef rect As STR_RECTANGLEF)
        ' dimensions du rectangle exinscrit

        ' longueur de la diagonale de la fenêtre

        Dim DiagonaleFenetre As Double = Math.Pow(Math.Pow(sWI, 2) + Math.Pow(sHI, 2), 0.5)

        ' Starts with an inverted box so that any real coordinate replaces these sentinels. If no
        ' layer holds a non-removed element, rect comes back with x1 = 1e12 and x2 = -1e12, a
        ' negative width.
        Dim Xmin As Double = 1.0E+12
        Dim Xmax As Double = -Xmin
        Dim Ymin As Double = Xmin
        Dim Ymax As Double = Xmax

        Dim curLayer As Integer
        Dim curPoly As Integer
        Dim curArrow As Integer
        Dim curMark As Integer
        Dim curFixRep As Integer
        Dim curText As Integer

        Dim Node As Integer
        Dim curBrokenLines As Integer
        Dim curSeg As Integer

        Dim Xp As Double
        Dim Yp As Double
        Dim Xp1 As Double
        Dim Yp1 As Double

        ' Layer 0 and slot 0 of each collection are unused, which is why every loop starts at 1.
        ' Each element kind is scanned in its own pass, and the order matters: axis frames and
        ' texts grow the box relative to the box accumulated so far, so the plain geometry must
        ' come first.
        If Not IsNothing(mydrawing.layers) Then
            '
            ' Polygones
            '
            For curLayer = 1 To mydrawing.layers.GetUpperBound(0)
                ' A layer whose polygon array was never allocated is skipped. An allocated array
                ' holding only slot 0 runs no iterations.
                If Not IsNothing(mydrawing.layers(curLayer).polygons) Then
                    For curPoly = 1 To mydrawing.layers(curLayer).polygons.GetUpperBound(0)
                        With mydrawing.layers(curLayer).polygons(curPoly)
                            If Not .removed Then
                                For NODE = 1 To .points.GetUpperBound(0)
                                    If .points(NODE).X < Xmin Then Xmin = .points(NODE).X
                                    If .points(NODE).Y < Ymin Then Ymin = .points(NODE).Y
                                    If .points(NODE).X > Xmax Then Xmax = .points(NODE).X
                                    If .points(NODE).Y > Ymax Then Ymax = .points(NODE).Y
                                Next NODE
                            End If
                        End With
                    Next curPoly
                End If
            Next curLayer

            '
            ' Lines
            '
            For curLayer = 1 To mydrawing.layers.GetUpperBound(0)
                If Not IsNothing(mydrawing.layers(curLayer).lines) Then
                    For curSeg = 1 To mydrawing.layers(curLayer).lines.GetUpperBound(0)
                        With mydrawing.layers(curLayer).lines(curSeg)
                            If Not .removed Then
                                ' A line contributes only its two end points, since a straight
                                ' segment never leaves the box of its ends.
                                If .startpoint.X < Xmin Then Xmin = .startpoint.X
                                If .startpoint.Y < Ymin Then Ymin = .startpoint.Y
                                If .startpoint.X > Xmax Then Xmax = .startpoint.X
                                If .startpoint.Y > Ymax Then Ymax = .startpoint.Y
                                If .endpoint.X < Xmin Then Xmin = .endpoint.X
                                If .endpoint.Y < Ymin Then Ymin = .endpoint.Y
                                If .endpoint.X > Xmax Then Xmax = .endpoint.X
                                If .endpoint.Y > Ymax Then Ymax = .endpoint.Y
                            End If
                        End With
                    Next curSeg
                End If
            Next curLayer

            '
            ' BrokenLines
            '
            For curLayer = 1 To mydrawing.layers.GetUpperBound(0)
                If Not IsNothing(mydrawing.layers(curLayer).brokenlines) Then
                    For curBrokenLines = 1 To mydrawing.layers(curLayer).brokenlines.GetUpperBound(0)
                        With mydrawing.layers(curLayer).brokenlines(curBrokenLines)
                            If Not .removed Then
                                For NODE = 1 To .points.GetUpperBound(0)
                                    If .points(NODE).X < Xmin Then Xmin = .points(NODE).X
                                    If .points(NODE).Y < Ymin Then Ymin = .points(NODE).Y
                                    If .points(NODE).X > Xmax Then Xmax = .points(NODE).X
                                    If .points(NODE).Y > Ymax Then Ymax = .points(NODE).Y
                                Next NODE
                            End If
                        End With
                    Next curBrokenLines
                End If
            Next curLayer

            '
            ' Arrows
            '
            For curLayer = 1 To mydrawing.layers.GetUpperBound(0)
                If Not IsNothing(mydrawing.layers(curLayer).arrows) Then
                    For curArrow = 1 To mydrawing.layers(curLayer).arrows.GetUpperBound(0)

                        With mydrawing.layers(curLayer).arrows(curArrow)
                            If Not .removed Then
                                ' Only the arrow's shaft is measured; the heads at its ends add
                                ' nothing to the box.
                                If .line.startpoint.X < Xmin Then Xmin = .line.startpoint.X
                                If .line.startpoint.Y < Ymin Then Ymin = .line.startpoint.Y
                                If .line.startpoint.X > Xmax Then Xmax = .line.startpoint.X
                                If .line.startpoint.Y > Ymax Then Ymax = .line.startpoint.Y
                                If .line.endpoint.X < Xmin Then Xmin = .line.endpoint.X
                                If .line.endpoint.Y < Ymin Then Ymin = .line.endpoint.Y
                                If .line.endpoint.X > Xmax Then Xmax = .line.endpoint.X
                                If .line.endpoint.Y > Ymax Then Ymax = .line.endpoint.Y
                            End If
                        End With
                    Next curArrow
                End If
            Next curLayer


            '
            ' Mark of point
            '
            For curLayer = 1 To mydrawing.layers.GetUpperBound(0)
                If Not IsNothing(mydrawing.layers(curLayer).marks) Then
                    For curMark = 1 To mydrawing.layers(curLayer).marks.GetUpperBound(0)

                        With mydrawing.layers(curLayer).marks(curMark)
                            If Not .removed Then
                                ' A mark counts as its centre point alone, so its drawn shape can
                                ' reach slightly past the box.
                                If .centre.X < Xmin Then Xmin = .centre.X
                                If .centre.Y < Ymin Then Ymin = .centre.Y
                                If .centre.X > Xmax Then Xmax = .centre.X
                                If .centre.Y > Ymax Then Ymax = .centre.Y
                            End If
                        End With
                    Next curMark
                End If
            Next curLayer

            '
            ' Fix Repere
            '
            For curLayer = 1 To mydrawing.layers.GetUpperBound(0)
                If Not IsNothing(mydrawing.layers(curLayer).fixreperes) Then
                    For curFixRep = 1 To mydrawing.layers(curLayer).fixreperes.GetUpperBound(0)
                        With mydrawing.layers(curLayer).fixreperes(curFixRep)

                            If Not .removed Then
                                ' The frame origin is included first, so the axis tips below are
                                ' solved against a box that already contains it.
                                If .origin.X < Xmin Then Xmin = .origin.X
                                If .origin.Y < Ymin Then Ymin = .origin.Y
                                If .origin.X > Xmax Then Xmax = .origin.X
                                If .origin.Y > Ymax Then Ymax = .origin.Y

                                Dim factor As Double
                                Dim dxa As Double
                                Dim dx As Double
                                Dim dy As Double
                                Dim dyb As Double

                                ' A centred frame, as Convert_AxesAndPoints sets for the ANP axes,
                                ' reaches half its length on each side, so factor halves each
                                ' extent.
                                If .centred Then
                                    factor = 0.5
                                Else
                                    factor = 1
                                End If

                                ' dxa and dyb give the first axis's X and Y reach as fractions of
                                ' the final box width and height. The value is axelength times
                                ' factor times the window diagonal, projected by the angle in
                                ' degrees, then divided by 0.75 and by the window side. Example:
                                ' axelength 0.1, factor 1, an 800 by 600 window (diagonal 1000)
                                ' and angle 0 give dxa = 100/0.75/800 ≈ 0.1667 and dyb = 0.
                                dxa = Math.Abs(.axelength * factor * DiagonaleFenetre * Math.Cos(Math.PI * .angle / 180) / 0.75 / sWI)
                                dyb = Math.Abs(.axelength * factor * DiagonaleFenetre * Math.Sin(Math.PI * .angle / 180) / 0.75 / sHI)
                                ' Xp solves Xp = origin + dxa*(Xp - Xmin), the point whose
                                ' distance from the origin is the fraction dxa of the resulting
                                ' width. Cosine is non-negative from -90 to 90 degrees, so the tip
                                ' lies to the right and the box grows from Xmin; otherwise it
                                ' grows leftward from Xmax. Example: origin 10, Xmin 0 and dxa 0.5
                                ' give Xp = 10/0.5 = 20, and the tip at 10 + 0.5*20 = 20 sits on
                                ' the new edge. The result lies beyond the origin only while dxa
                                ' is below 1.
                                If (.angle >= -90) And (.angle <= 90) Then
                                    Xp = (.origin.X - Xmin * dxa) / (1 - dxa)
                                Else
                                    Xp = (.origin.X - Xmax * dxa) / (1 - dxa)
                                End If
                                ' Sine is non-negative for angles from 0 to 180, so the tip points
                                ' up and Ymin anchors the solve. Negative angles point down and
                                ' use Ymax. The same fractional rule applies with dyb.
                                If .angle >= 0 Then
                                    Yp = (.origin.Y - Ymin * dyb) / (1 - dyb)
                                Else
                                    Yp = (.origin.Y - Ymax * dyb) / (1 - dyb)
                                End If
                                ' The solved tip can only widen the box; a tip that is already
                                ' inside leaves the box unchanged.
                                If Xp < Xmin Then Xmin = Xp
                                If Yp < Ymin Then Ymin = Yp
                                If Xp > Xmax Then Xmax = Xp
                                If Yp > Ymax Then Ymax = Yp

                                ' The second axis is the first one turned by 90 degrees, so the
                                ' same solve is repeated with angle + 90. For angle 0 this gives
                                ' dx close to 0 and a vertical reach dy.
                                dx = Math.Abs(.axelength * factor * DiagonaleFenetre * Math.Cos(Math.PI * (.angle + 90) / 180) / 0.75 / sWI)
                                dy = Math.Abs(.axelength * factor * DiagonaleFenetre * Math.Sin(Math.PI * (.angle + 90) / 180) / 0.75 / sHI)
                                ' The test uses the shifted angle. A frame at 30 degrees therefore
                                ' has its second axis at 120 degrees, which falls outside -90..90
                                ' and grows the box leftward from Xmax.
                                If (.angle + 90 >= -90) And (.angle + 90 <= 90) Then
                                    Xp1 = (.origin.X - Xmin * dx) / (1 - dx)
                                Else
                                    Xp1 = (.origin.X - Xmax * dx) / (1 - dx)
                                End If
                                If .angle + 90 >= 0 Then
                                    Yp1 = (.origin.Y - Ymin * dy) / (1 - dy)
                                Else
                                    Yp1 = (.origin.Y - Ymax * dy) / (1 - dy)
                                End If
                                If Xp1 < Xmin Then Xmin = Xp1
                                If Yp1 < Ymin Then Ymin = Yp1
                                If Xp1 > Xmax Then Xmax = Xp1
                                If Yp1 > Ymax Then Ymax = Yp1
                            End If

                        End With
                    Next curFixRep
                End If
            Next curLayer


            '
            ' TEXTS
            '
            Dim dxRotate As Double
            Dim dxVer As Double
            Dim dyDxAlpha As Double
            Dim dyVer As Double

            For curLayer = 1 To mydrawing.layers.GetUpperBound(0)
                If Not IsNothing(mydrawing.layers(curLayer).texts) Then
                    For curText = 1 To mydrawing.layers(curLayer).texts.GetUpperBound(0)
                        With mydrawing.layers(curLayer).texts(curText)

                            If Not .removed Then

                                ' Text size comes from GDI+ measurement on MyGr with the text's
                                ' own font, so the box depends on that Graphics object. Only the
                                ' width is used; the text height is never added to the box.
                                Dim TexteSize As SizeF = MyGr.MeasureString(.text, .font)
                                TexteSize.Width *= 1.0!

                                ' dxRotate and dyDxAlpha project the text width onto X and Y for
                                ' the angle in degrees. dxVer and dyVer turn these into fractions
                                ' of the window width and height, using the same 0.75 divisor as
                                ' the axis frames. Example: width 120, angle 0 and sWI 800 give
                                ' dxVer = 120/0.75/800 = 0.2.
                                dxRotate = Math.Abs(TexteSize.Width * Math.Cos(Math.PI * .angle / 180))
                                dyDxAlpha = Math.Abs(TexteSize.Width * Math.Sin(Math.PI * .angle / 180))
                                dxVer = ((dxRotate / 0.75)) / sWI
                                dyVer = ((dyDxAlpha / 0.75)) / sHI

                                ' HAlignment uses the Windows Forms HorizontalAlignment numbering:
                                ' 0 is Left, 1 is Right and 2 is Center. It decides on which side
                                ' of location the text extends, and therefore which box edge
                                ' anchors each solve.
                                Select Case .HAlignment
                                    Case 0
                                        ' Left aligned: the anchor itself is one extreme, and the
                                        ' far end of the text, solved like an axis tip with dxVer
                                        ' and dyVer, is the other. Example: location.X 50, Xmin 0,
                                        ' dxVer 0.2 and angle 0 give Xp1 = 50/0.8 = 62.5, and 50 +
                                        ' 0.2*62.5 = 62.5.
                                        Xp = .location.X
                                        Yp = .location.Y

                                        If (.angle >= -90) And (.angle <= 90) Then
                                            Xp1 = (.location.X - Xmin * dxVer) / (1 - dxVer)
                                        Else
                                            Xp1 = (.location.X - Xmax * dxVer) / (1 - dxVer)
                                        End If

                                        If .angle >= 0 Then
                                            Yp1 = (.location.Y - Ymin * dyVer) / (1 - dyVer)
                                        Else
                                            Yp1 = (.location.Y - Ymax * dyVer) / (1 - dyVer)
                                        End If

                                    Case 2
                                        ' Center Alignment
                                        If (.angle >= -90) And (.angle <= 90) Then
                                            ' Centred: the text reaches half its width on each
                                            ' side of location. Xp is the back end, solved against
                                            ' Xmax with dxVer/2, and Xp1 is the front end, solved
                                            ' against Xmin. The sides swap when the angle leaves
                                            ' -90..90, and for Y when the angle is negative.
                                            Xp = (.location.X - Xmax * dxVer / 2) / (1 - (dxVer / 2))
                                        Else
                                            Xp = (.location.X - Xmin * dxVer / 2) / (1 - (dxVer / 2))
                                        End If

                                        If .angle >= 0 Then
                                            Yp = (.location.Y - Ymax * dyVer / 2) / (1 - (dyVer / 2))
                                        Else
                                            Yp = (.location.Y - Ymin * dyVer / 2) / (1 - (dyVer / 2))
                                        End If

                                        If (.angle >= -90) And (.angle <= 90) Then
                                            Xp1 = (.location.X - Xmin * dxVer / 2) / (1 - (dxVer / 2))
                                        Else
                                            Xp1 = (.location.X - Xmax * dxVer / 2) / (1 - (dxVer / 2))
                                        End If

                                        If .angle >= 0 Then
                                            Yp1 = (.location.Y - Ymin * dyVer / 2) / (1 - (dyVer / 2))
                                        Else
                                            Yp1 = (.location.Y - Ymax * dyVer / 2) / (1 - (dyVer / 2))
                                        End If

                                    Case 1
                                        ' Right aligned: the text runs backward from location, so
                                        ' the far end is solved against Xmax, and against Ymax for
                                        ' non-negative angles. This mirrors case 0.
                                        Xp = .location.X
                                        Yp = .location.Y
                                        If (.angle >= -90) And (.angle <= 90) Then
                                            Xp1 = (.location.X - Xmax * dxVer) / (1 - dxVer)
                                        Else
                                            Xp1 = (.location.X - Xmin * dxVer) / (1 - dxVer)
                                        End If

                                        If .angle >= 0 Then
                                            Yp1 = (.location.Y - Ymax * dyVer) / (1 - dyVer)
                                        Else
                                            Yp1 = (.location.Y - Ymin * dyVer) / (1 - dyVer)
                                        End If

                                End Select
                            End If
                            ' Both extremes of the text, the anchor side and the far end, are
                            ' folded into the box here.
                            If Xp < Xmin Then Xmin = Xp
                            If Yp < Ymin Then Ymin = Yp
                            If Xp > Xmax Then Xmax = Xp
                            If Yp > Ymax Then Ymax = Yp
                            If Xp1 < Xmin Then Xmin = Xp1
                            If Yp1 < Ymin Then Ymin = Yp1
                            If Xp1 > Xmax Then Xmax = Xp1
                            If Yp1 > Ymax Then Ymax = Yp1
                        End With
                    Next curText
                End If
            Next curLayer

        End If
        ' rect is ByRef, so the caller's rectangle now holds the box. GetMyParAff relies on this
        ' to skip recomputing it on later calls.
        rect.x1 = Xmin
        rect.y1 = Ymin
        rect.x2 = Xmax
        rect.y2 = Ymax
    End Sub

    ''' <summary>
    ''' Produces the plot parameters MyParAff for the sWI by sHI window. The mapping itself is
    ''' delegated to PropSection.GetParametresAffichage, which receives the box origin, the box
    ''' width and height, Zoom, and the ShiftX/ShiftY pan. The box is taken from rect when it is
    ''' already set; otherwise it is computed and stored back into rect.
    ''' </summary>
    Public Sub GetMyParAff(ByRef MyGr As Graphics, ByVal sWI As Single, ByVal sHI As Single, ByVal ShiftX As Double, ByVal ShiftY As Double, _
                           ByVal Zoom As Double, ByRef rect As STR_RECTANGLEF, ByRef mydrawing As STR_DRAWING, ByRef MyParAff As STR_PLOT)
        Dim x1 As Double
        Dim x2 As Double
        Dim y1 As Double
        Dim y2 As Double

        Dim Xorig As Double
        Dim Yorig As Double
        Dim Larx As Double
        Dim Larzy As Double


        ' Comparing a Single with Nothing compares it with 0. Any rectangle whose x1 is exactly 0
        ' is therefore treated as unset and rebuilt, even when the drawing really starts at X = 0.
        If rect.x1 = Nothing Then
            ' pas de rectangle correct
            If mydrawing.layers Is Nothing Then
                ' on créer une layer avec le contour du profilé
                ReDim mydrawing.layers(1)
                ' When there are no layers, a single layer is created at index 1 (slot 0 unused)
                ' and filled with the outline polygons of Frm_Main.contour, so the view has
                ' something to size on.
                Initialize_DrawingLayer(mydrawing.layers(1))
                Convert_Contour_Polygons(MyGr, Frm_Main.contour, mydrawing.layers(1))
            Else
            End If

            ' The box is computed over every layer and written into rect, which then keeps it for
            ' the caller.
            RectangleExinscrit(MyGr, sWI, sHI, mydrawing, rect)
            x1 = rect.x1
            y1 = rect.y1
            x2 = rect.x2
            y2 = rect.y2

        Else
            x1 = rect.x1
            x2 = rect.x2
            y1 = rect.y1
            y2 = rect.y2
        End If

        Xorig = x1
        Yorig = y1
        Larx = x2 - x1
        Larzy = y2 - y1

        ' A flat box gets one hundredth of its other side, so neither extent passed on is zero
        ' unless both are. Example: a vertical segment from (5,0) to (5,200) gives Larx 0 and
        ' Larzy 200, so Larx becomes 2.
        If (Larx = 0) And (Larzy > 0) Then Larx = Larzy / 100
        If (Larzy = 0) And (Larx > 0) Then Larzy = Larx / 100

        MyParAff = PropSection.GetParametresAffichage(Xorig, Yorig, Larx, Larzy, sWI, sHI, Zoom, ShiftX, ShiftY)

    End Sub

    ''' <summary>
    ''' Paints every layer onto MyGr. It first refreshes MyParAff through GetMyParAff, which may
    ''' create a default layer and fill rect. Each layer's collections are then drawn in a fixed
    ''' order: polygons, lines, broken lines, marks, arrows, axis frames and texts. Later kinds
    ''' paint over earlier ones, so texts end up on top. Hidden or removed elements are skipped
    ''' here, although RectangleExinscrit still counts the hidden ones.
    ''' </summary>
    Public Sub Draw_Drawing(ByRef MyGr As Graphics, ByVal sWI As Single, ByVal sHI As Single, ByRef MyParAff As STR_PLOT, _
                ByVal ShiftX As Double, ByVal ShiftY As Double, ByVal Zoom As Double, ByRef rect As STR_RECTANGLEF, ByRef mydrawing As STR_DRAWING)
        ' dessin d'un calque (layer) du document


        Dim curLayer As Integer
        Dim curPoly As Integer
        Dim curLine As Integer
        Dim curBrokenLine As Integer
        Dim curArrow As Integer
        Dim curMark As Integer
        Dim curFixRep As Integer
        Dim curText As Integer
        Dim i As Integer

        ' This must run before any drawing, because every Add call below receives the MyParAff it
        ' produces.
        GetMyParAff(MyGr, sWI, sHI, ShiftX, ShiftY, Zoom, rect, mydrawing, MyParAff)

        ' Layers are painted in index order from 1, so a higher layer covers a lower one.
        If Not IsNothing(mydrawing.layers) Then

            '
            ' LAYERS
            '
            For curLayer = 1 To mydrawing.layers.GetUpperBound(0)

                '
                ' Polygones
                '
                If Not IsNothing(mydrawing.layers(curLayer).polygons) Then
                    For curPoly = 1 To mydrawing.layers(curLayer).polygons.GetUpperBound(0)
                        With mydrawing.layers(curLayer).polygons(curPoly)

                            If Not .hidden And Not .removed Then
                                PropSection.AddPolygon(MyGr, .points, .fillbrush, .borderpen, MyParAff, .bordered, .filled)
                            End If

                        End With
                    Next curPoly
                End If

                '
                ' Lines
                '
                If Not IsNothing(mydrawing.layers(curLayer).lines) Then
                    For curLine = 1 To mydrawing.layers(curLayer).lines.GetUpperBound(0)

                        With mydrawing.layers(curLayer).lines(curLine)

                            If Not .hidden And Not .removed Then
                                PropSection.AddLigne(MyGr, .startpoint.X, .startpoint.Y, .endpoint.X, .endpoint.Y, MyParAff, .pen)
                            End If
                        End With

                    Next curLine
                End If

                '
                ' BrokenLines
                '
                If Not IsNothing(mydrawing.layers(curLayer).brokenlines) Then
                    For curBrokenLine = 1 To mydrawing.layers(curLayer).brokenlines.GetUpperBound(0)

                        With mydrawing.layers(curLayer).brokenlines(curBrokenLine)
                            If Not .hidden And Not .removed Then
                                ' A broken line is painted as separate segments between
                                ' consecutive points 1..n, all with the same pen. With fewer than
                                ' two points the loop does not run. A closed chain from
                                ' Convert_Contour_BrokenLines repeats its first point at the end,
                                ' so its last segment closes the loop.
                                For i = 1 To .points.GetUpperBound(0) - 1
                                    PropSection.AddLigne(MyGr, .points(i).X, .points(i).Y, .points(i + 1).X, .points(i + 1).Y, MyParAff, .pen)
                                Next

                            End If
                        End With

                    Next curBrokenLine
                End If

                '
                ' Marks
                '
                If Not IsNothing(mydrawing.layers(curLayer).marks) Then
                    For curMark = 1 To mydrawing.layers(curLayer).marks.GetUpperBound(0)

                        With mydrawing.layers(curLayer).marks(curMark)
                            If Not .hidden And Not .removed Then
                                AddMark(MyGr, .centre, .shape, .shapesize, .fillbrush, .borderpen, MyParAff, .filled)
                            End If
                        End With
                    Next curMark
                End If

                '
                ' Arrows
                '
                If Not IsNothing(mydrawing.layers(curLayer).arrows) Then
                    For curArrow = 1 To mydrawing.layers(curLayer).arrows.GetUpperBound(0)

                        With mydrawing.layers(curLayer).arrows(curArrow)
                            If Not .hidden And Not .removed Then
                                AddFleche(MyGr, .line.pen, .line.startpoint.X, .line.startpoint.Y, .line.endpoint.X, .line.endpoint.Y, MyParAff, .startarrow, .endarrow, .inverted, .arrowlength)
                            End If
                        End With

                    Next curArrow
                End If

                '
                ' Repères
                '
                If Not IsNothing(mydrawing.layers(curLayer).fixreperes) Then
                    For curFixRep = 1 To mydrawing.layers(curLayer).fixreperes.GetUpperBound(0)
                        With mydrawing.layers(curLayer).fixreperes(curFixRep)

                            If Not .hidden And Not .removed Then
                                ' The whole frame record is passed along with the window size.
                                ' Frame length is a window-relative fraction, the same sizing that
                                ' RectangleExinscrit solves for.
                                AddFixRepere(MyGr, sWI, sHI, MyParAff, mydrawing.layers(curLayer).fixreperes(curFixRep))

                            End If
                        End With
                    Next curFixRep
                End If

                '
                ' TEXTS
                '
                If Not IsNothing(mydrawing.layers(curLayer).texts) Then
                    For curText = 1 To mydrawing.layers(curLayer).texts.GetUpperBound(0)
                        With mydrawing.layers(curLayer).texts(curText)
                            If Not .hidden And Not .removed Then
                                ' The stored fixoffset is divided by MyParAff.CRed before it is
                                ' added to the location; Convert_Cotation applies the same divisor
                                ' to measured text sizes. Example: fixoffset (1, 3) with CRed 2
                                ' places the text at location + (0.5, 1.5).
                                PropSection.AddTexte(MyGr, .textbrush, .text, .font, _
                                .location.X + .fixoffset.X / MyParAff.CRed, _
                                .location.Y + .fixoffset.Y / MyParAff.CRed, _
                                .angle, MyParAff, _
                                .HAlignment, .VAlignment, _
                                .framed, .filledframe, .framepen, .framefillColor)
                            End If

                        End With
                    Next curText
                End If

            Next curLayer

        End If

    End Sub

    ''' <summary>
    ''' Turns each dimension entry of cotation into one arrow along its base segment and one value
    ''' text, both appended to mydrawinglayer. The layer's arrow and text arrays must already be
    ''' allocated. Both are grown by nbcotes at once, and cote i fills the slot at the old bound +
    ''' i. Text size is measured with MyGr and divided by MyParAff.CRed, so the placement uses the
    ''' plot parameters in force when this runs.
    ''' </summary>
    Public Sub Convert_Cotation(ByRef MyGr As Graphics, ByVal MyParAff As STR_PLOT, ByRef cotation As STR_COTATION, _
                                ByRef mydrawinglayer As STR_LAYER)

        ' With no cotes, nothing is appended and the layer is left untouched.
        If cotation.nbcotes = 0 Or cotation.nbcotes = 0 Then Exit Sub
        ' ajoute les cotation de dimension au calque de dessin
        Dim firstarrow As Integer
        Dim numarrow As Integer
        Dim numtext As Integer
        Dim xstart As Double      ' segment debut du segment de base de la cote
        Dim ystart As Double
        Dim xend As Double        ' segment fin du segment de base de la cote
        Dim yend As Double
        Dim alphaflechecote As Double       ' orientation de la cote par rapport à l'axe Y
        Dim alphatextcote As Double         ' orientation du texte de la cote par rapport à l'axe Y
        Dim textvalue As String             ' texte à imprimer sur la cote
        Dim tx As Single                    ' dimension du texte de la cote
        Dim ty As Single                    ' dimension du texte de la cote
        Dim dx1 As Single
        Dim dx2 As Single
        Dim xtext As Double           ' coordonnées réelles de l'ancrage du texte
        Dim ytext As Double           ' coordonnées réelles de l'ancrage du texte
        Dim xC As Double
        Dim yC As Double
        Dim alphaflecheDIMATextcote As Double

        Dim framedtext As Boolean
        Dim Color_Red As New SolidBrush(System.Drawing.Color.Red)
        Dim cumuldx As Single     ' cumul de longueur sur X pour le cas où la flèche est inversée
        Dim i As Integer
        Dim numi As Integer

        framedtext = False
        ' GetUpperBound needs allocated arrays. A layer that came from Initialize_DrawingLayer
        ' reports 0, so the first cote goes to slot 1.
        firstarrow = mydrawinglayer.arrows.GetUpperBound(0)    ' compteur de fleches
        numtext = mydrawinglayer.texts.GetUpperBound(0)
        ReDim Preserve mydrawinglayer.arrows(firstarrow + cotation.nbcotes)     ' 1 flèche par cote
        ReDim Preserve mydrawinglayer.texts(numtext + cotation.nbcotes)     ' 1 texte par cote

        For i = 1 To cotation.nbcotes

            ' les coordonnées de la ligne de base de la cote
            xstart = cotation.cotes(i).startpoint.X
            ystart = cotation.cotes(i).startpoint.Y
            xend = cotation.cotes(i).endpoint.X
            yend = cotation.cotes(i).endpoint.Y
            numarrow = firstarrow + i    ' calcul de l'indice de la flèche suivante

            '
            ' coordonnées de la flèche n° 1 (début)
            '
            mydrawinglayer.arrows(numarrow).line.startpoint.X = xstart
            mydrawinglayer.arrows(numarrow).line.startpoint.Y = ystart
            mydrawinglayer.arrows(numarrow).line.endpoint.X = xend
            mydrawinglayer.arrows(numarrow).line.endpoint.Y = yend
            mydrawinglayer.arrows(numarrow).line.hidden = False
            mydrawinglayer.arrows(numarrow).line.removed = False

            ' Every cote gets its own 1-pixel pen in its arrow colour and a fixed arrow length of
            ' 6.
            mydrawinglayer.arrows(numarrow).line.pen = New System.Drawing.Pen(cotation.cotes(i).flechecolor, 1)
            mydrawinglayer.arrows(numarrow).arrowlength = 6
            ' selon inversion ou non
            mydrawinglayer.arrows(numarrow).endarrow = cotation.cotes(i).flecheend
            mydrawinglayer.arrows(numarrow).startarrow = cotation.cotes(i).flechestart

            mydrawinglayer.arrows(numarrow).hidden = False
            mydrawinglayer.arrows(numarrow).removed = False

            ' The inversion flag is reused below to push outside texts further away from the ends.
            mydrawinglayer.arrows(numarrow).inverted = cotation.cotes(i).flechesinversees
            ' position du texte
            xC = (xend + xstart) / 2                             ' centre du segment de base de la cote
            yC = (yend + ystart) / 2
            ' Atan of the slope gives the base line direction between -π/2 and π/2, so a cote
            ' drawn right to left gets the same angle as one drawn left to right. When xend =
            ' xstart, the Double division yields ±Infinity and Atan returns ±π/2.
            alphaflechecote = Math.Atan((yend - ystart) / (xend - xstart))

            alphaflecheDIMATextcote = alphaflechecote * 180 / Math.PI
            ' ajoute un nouveau texte comprenant la valeur etc....
            textvalue = cotation.cotes(i).cotevalue
            Dim TexteSize As SizeF = MyGr.MeasureString(textvalue, cotation.cotes(i).textfont)

            ' tx and ty are the text width and height converted from measured units by CRed. fz is
            ' the font size converted the same way; it serves as the gap unit for the outside
            ' placements.
            tx = CType(TexteSize.Width / MyParAff.CRed, Single)    ' dimension du texte à imprimer
            ty = CType(TexteSize.Height / MyParAff.CRed, Single)
            Dim fz As Single = CType(cotation.cotes(i).textfont.Size / MyParAff.CRed, Single)
            ' position réelle du texte
            Select Case cotation.cotes(i).textlocation
                Case 0      ' centré
                    dx1 = ty / 2
                    dx2 = -tx / 2
                    xtext = xC - dx1 * Math.Sin(alphaflechecote) + dx2 * Math.Cos(alphaflechecote)
                    ytext = yC + dx1 * Math.Cos(alphaflechecote) + dx2 * Math.Sin(alphaflechecote)
                    framedtext = False
                ' Case 1 mirrors case 0 across the line: dx1 = -ty/2 moves the anchor half a text
                ' height to the other side.
                Case 1      ' au-dessus de la cote, sur le milieu
                    dx1 = -ty / 2
                    dx2 = -tx / 2
                    xtext = xC - dx1 * Math.Sin(alphaflechecote) + dx2 * Math.Cos(alphaflechecote)
                    ytext = yC + dx1 * Math.Cos(alphaflechecote) + dx2 * Math.Sin(alphaflechecote)
                    framedtext = False
                ' Case 2 keeps the anchor on the line itself. It is the only case that asks for a
                ' filled frame behind the text.
                Case 2       ' centré par rapport à la cote concernée
                    dx1 = 0
                    dx2 = -tx / 2
                    xtext = xC - dx1 * Math.Sin(alphaflechecote) + dx2 * Math.Cos(alphaflechecote)
                    ytext = yC + dx1 * Math.Cos(alphaflechecote) + dx2 * Math.Sin(alphaflechecote)
                    framedtext = True
                ' Case 3 anchors at the start point and moves back by the whole text width, plus
                ' half a font size when the arrows are inverted, so the text ends just before the
                ' start. Example: tx 20, fz 4 and inverted arrows give dx2 = -(20 + 2) = -22.
                Case 3       ' en dehors début de cote
                    dx1 = 0
                    If cotation.cotes(i).flechesinversees Then
                        cumuldx = 0.5
                    Else
                        cumuldx = 0
                    End If
                    dx2 = -(tx + cumuldx * fz)
                    xtext = xstart - dx1 * Math.Sin(alphaflechecote) + dx2 * Math.Cos(alphaflechecote)
                    ytext = ystart + dx1 * Math.Cos(alphaflechecote) + dx2 * Math.Sin(alphaflechecote)
                    framedtext = False
                ' Any other location value, including 4, anchors at the end point. It moves
                ' forward only when the arrows are inverted, and then by half a font size.
                Case Else       '  en dehors fin de cote
                    dx1 = 0
                    If cotation.cotes(i).flechesinversees Then
                        cumuldx = 0.5
                    Else
                        cumuldx = 0
                    End If
                    dx2 = +cumuldx * fz
                    xtext = xend - dx1 * Math.Sin(alphaflechecote) + dx2 * Math.Cos(alphaflechecote)
                    ytext = yend + dx1 * Math.Cos(alphaflechecote) + dx2 * Math.Sin(alphaflechecote)
                    framedtext = False
            End Select

            ' orientation du texte
            Select Case cotation.cotes(i).textorientation
                Case 0 ' parallèle à la cote
                    alphatextcote = alphaflechecote * 180 / Math.PI
                Case 1 ' perpendiculaire à la cote
                    alphatextcote = 90
                Case Else ' horizontal
                    alphatextcote = 0
            End Select


            ' These corrections apply only to a near-vertical line with horizontal text, and
            ' re-place the anchor for each location value. Atan never exceeds 90 degrees, so only
            ' angles above 80 up to 90 match. A vertical cote whose end lies below its start gives
            ' -90 and takes none of these branches.
            If alphaflecheDIMATextcote > 80 And alphaflecheDIMATextcote < 100 And alphatextcote = 0 And cotation.cotes(i).textlocation = 4 Then
                xtext = xtext - tx / 2
                ytext = ytext + ty / 2
            End If

            If alphaflecheDIMATextcote > 80 And alphaflecheDIMATextcote < 100 And alphatextcote = 0 And cotation.cotes(i).textlocation = 3 Then
                xtext = xtext - tx / 2
                ytext = ytext + tx - ty / 2
            End If

            If alphaflecheDIMATextcote > 80 And alphaflecheDIMATextcote < 100 And alphatextcote = 0 And cotation.cotes(i).textlocation = 1 Then
                xtext = xtext - ty / 2
                ytext = ytext + tx / 2
            End If

            If alphaflecheDIMATextcote > 80 And alphaflecheDIMATextcote < 100 And alphatextcote = 0 And cotation.cotes(i).textlocation = 0 Then
                xtext = xtext - tx + ty / 2
                ytext = ytext + tx / 2
            End If

            If alphaflecheDIMATextcote > 80 And alphaflecheDIMATextcote < 100 And alphatextcote = 0 And cotation.cotes(i).textlocation = 2 Then
                xtext = xtext - tx / 2
                ytext = ytext + tx / 2
            End If

            ' Text slot numi pairs with arrow slot numarrow: both add i to the bounds read before
            ' the arrays were grown.
            numi = numtext + i
            mydrawinglayer.texts(numi).location.X = xtext
            mydrawinglayer.texts(numi).location.Y = ytext
            ' Draw_Drawing divides this (1,1) offset by CRed, so every cote text is shifted by the
            ' same amount.
            mydrawinglayer.texts(numi).fixoffset.X = 1
            mydrawinglayer.texts(numi).fixoffset.Y = 1
            mydrawinglayer.texts(numi).text = textvalue
            mydrawinglayer.texts(numi).font = cotation.cotes(i).textfont
            mydrawinglayer.texts(numi).angle = alphatextcote
            mydrawinglayer.texts(numi).filledframe = framedtext

            mydrawinglayer.texts(numi).framed = False
            mydrawinglayer.texts(numi).framefillColor = Color.White
            mydrawinglayer.texts(numi).framepen = Nothing

            ' Left alignment makes RectangleExinscrit treat the anchor as the start of the text,
            ' its HAlignment case 0.
            mydrawinglayer.texts(numi).HAlignment = HorizontalAlignment.Left
            mydrawinglayer.texts(numi).VAlignment = VerticalAlignment.Baseline
            mydrawinglayer.texts(numi).hidden = False
            mydrawinglayer.texts(numi).removed = False

            ' A new brush is created for each cote in that cote's text colour; the red brush made
            ' at the start is only replaced.
            Color_Red = New SolidBrush(cotation.cotes(i).textcolor)
            mydrawinglayer.texts(numi).textbrush = Color_Red

        Next

    End Sub

    ''' <summary>
    ''' Splits the contour's segment list into closed loops and appends each loop as an outlined,
    ''' unfilled polygon, all sharing one black pen. Segments must be stored in chain order. Segment
    ''' k continues segment k-1 when its start node equals the previous end node, and a loop closes
    ''' when a segment ends at the loop's first node. The closing node is not stored twice. Polygons
    ''' appended before the walk stops stay in the layer.
    ''' </summary>
    Public Sub Convert_Contour_Polygons(ByRef MyGr As Graphics, ByRef contour As STR_CONTOUR, _
                                    ByRef mydrawinglayer As STR_LAYER)
        ' conversion de la section active de l'application (section, maillage) vers les structures de dessin
        Dim mypen As System.Drawing.Pen
        Dim myPoly As STR_POLYGON
        Dim curPoint As Integer     ' compteur de points
        Dim curNode As Integer
        Dim curSegm As Integer     ' compteur de segments concernés
        Dim findsegmendorder As Boolean
        Dim bornesegment As Boolean
        Dim startnode As Integer
        Dim nbpolygons As Integer
        ' A contour with no nodes leaves the layer as it is.
        If contour.nodes.nbnodes = 0 Then Exit Sub

        nbpolygons = mydrawinglayer.polygons.GetUpperBound(0)
        mypen = New System.Drawing.Pen(Color.Black, 1)

        ' recherche des points correspondant à des segments du contour
        curSegm = 1
        ' Each pass builds one polygon starting at segment curSegm. Because the test is a strict
        ' <, a loop that would start at the last segment is never built.
        Do While curSegm < contour.segments.nbsegments
            myPoly = Nothing
            ' Sized for the longest possible chain, since the remaining nbsegments - curSegm + 1
            ' segments have one more point than segments. For 4 segments from curSegm 1 that means
            ' slots 1 to 5.
            ReDim myPoly.points(contour.segments.nbsegments - curSegm + 2)
            myPoly.hidden = False
            myPoly.removed = False
            myPoly.bordered = True
            myPoly.borderpen = mypen
            myPoly.filled = False
            myPoly.fillbrush = Nothing

            curPoint = 1
            myPoly.points(curPoint).X = contour.nodes.x(contour.segments.startnode(curSegm))
            myPoly.points(curPoint).Y = contour.nodes.y(contour.segments.startnode(curSegm))
            curPoint = curPoint + 1
            myPoly.points(curPoint).X = contour.nodes.x(contour.segments.endnode(curSegm))
            myPoly.points(curPoint).Y = contour.nodes.y(contour.segments.endnode(curSegm))

            ' The first node is kept so the walk can detect when the chain returns to it.
            startnode = contour.segments.startnode(curSegm)
            For curNode = curSegm + 1 To contour.segments.nbsegments

                ' Example: segments 1→2, 2→3, 3→4, 4→1. Starting from segment 1 the points are n1
                ' and n2, then n3 and n4 at segments 2 and 3. Segment 4 ends at n1, so the array
                ' is trimmed to 4 points and curSegm becomes 5, which ends the outer loop.
                findsegmendorder = (contour.segments.startnode(curNode) = contour.segments.endnode(curNode - 1))
                bornesegment = (contour.segments.endnode(curNode) = startnode)
                If findsegmendorder And (Not bornesegment) Then
                    ' enregistre le point
                    curPoint = curPoint + 1

                    myPoly.points(curPoint).X = contour.nodes.x(contour.segments.endnode(curNode))
                    myPoly.points(curPoint).Y = contour.nodes.y(contour.segments.endnode(curNode))
                ElseIf findsegmendorder And (bornesegment) Then
                    ' Trimming to curPoint drops the unused tail, so the polygon holds exactly its
                    ' vertices.
                    ReDim Preserve myPoly.points(curPoint)
                    curSegm = curNode + 1
                    Exit For

                ElseIf Not findsegmendorder Then
                    ' A segment that does not continue the chain ends the whole conversion, not
                    ' just this polygon, so later loops in the list are not converted.
                    Exit Sub
                End If
            Next
            ' A last chain that never returns to its first node ends the conversion the same way.
            If curNode > contour.segments.nbsegments Then Exit Sub

            ' Ajout d'un polygone

            Dim index As Integer
            ' Polygons are appended one at a time after whatever the layer already held. The
            ' polygons array must be allocated beforehand.
            ReDim Preserve mydrawinglayer.polygons(mydrawinglayer.polygons.GetUpperBound(0) + 1)
            index = mydrawinglayer.polygons.GetUpperBound(0)
            mydrawinglayer.polygons(index) = myPoly


        Loop


    End Sub

    ''' <summary>
    ''' Runs the same chain walk as Convert_Contour_Polygons, but each chain becomes a broken line
    ''' drawn with the caller's pen. A closed chain repeats its first node at the end, so the drawn
    ''' segments close the loop. A break in the chain does not stop the conversion: the current
    ''' chain ends there and the next one starts at the segment that broke it.
    ''' </summary>
    Public Sub Convert_Contour_BrokenLines(ByRef MyGr As Graphics, ByVal MyParAff As STR_PLOT, ByRef contour As STR_CONTOUR, _
                                        ByRef mydrawinglayer As STR_LAYER, ByRef MyPen As System.Drawing.Pen)
        ' conversion de la section active de l'application (section, maillage) vers les structures de dessin
        Dim myBroken As STR_BROKENLINE
        Dim curPoint As Integer     ' compteur de points
        Dim curNode As Integer
        Dim curSegm As Integer     ' compteur de segments concernés
        Dim findsegmendorder As Boolean
        Dim bornesegment As Boolean
        Dim startnode As Integer
        Dim nbbrokenlines As Integer
        If contour.nodes.nbnodes = 0 Then Exit Sub

        nbbrokenlines = mydrawinglayer.brokenlines.GetUpperBound(0)

        ' recherche des points correspondant à des segments du contour
        curSegm = 1
        ' Unlike the polygon walk, this bound includes the last segment, so a single trailing
        ' segment still yields a two-point line.
        Do While curSegm < contour.segments.nbsegments + 1
            myBroken = Nothing
            ' Sized for the longest possible chain, nbsegments - curSegm + 2 points. On closure
            ' the repeated start node takes the place of the last segment's end, so the count does
            ' not grow.
            ReDim myBroken.points(contour.segments.nbsegments - curSegm + 2)
            myBroken.hidden = False
            myBroken.removed = False
            myBroken.pen = MyPen

            curPoint = 1
            myBroken.points(curPoint).X = contour.nodes.x(contour.segments.startnode(curSegm))
            myBroken.points(curPoint).Y = contour.nodes.y(contour.segments.startnode(curSegm))
            curPoint = curPoint + 1
            myBroken.points(curPoint).X = contour.nodes.x(contour.segments.endnode(curSegm))
            myBroken.points(curPoint).Y = contour.nodes.y(contour.segments.endnode(curSegm))

            startnode = contour.segments.startnode(curSegm)
            For curNode = curSegm + 1 To contour.segments.nbsegments

                findsegmendorder = (contour.segments.startnode(curNode) = contour.segments.endnode(curNode - 1))
                bornesegment = (contour.segments.endnode(curNode) = startnode)
                If findsegmendorder And (Not bornesegment) Then
                    ' enregistre le point
                    curPoint = curPoint + 1

                    myBroken.points(curPoint).X = contour.nodes.x(contour.segments.endnode(curNode))
                    myBroken.points(curPoint).Y = contour.nodes.y(contour.segments.endnode(curNode))
                ElseIf findsegmendorder And (bornesegment) Then
                    ' dernier point du polygone à ajouter celui de départ
                    curPoint = curPoint + 1
                    ' For a square 1→2, 2→3, 3→4, 4→1 this gives the points n1, n2, n3, n4, n1.
                    myBroken.points(curPoint).X = contour.nodes.x(startnode)
                    myBroken.points(curPoint).Y = contour.nodes.y(startnode)
                    Exit For
                ElseIf Not findsegmendorder Then
                    ' en principe c'est qu'il y a une interruption dans les segments ce qui ne devrait pas être le cas
                    curNode = curNode - 1
                    ' Stepping curNode back first makes curSegm point at the breaking segment, so
                    ' that segment starts the next chain. Example: segments 1→2, 2→3, 5→6, 6→5
                    ' yield n1, n2, n3 and then n5, n6, n5.
                    Exit For
                End If
            Next
            ' When the For loop runs to completion, curNode is nbsegments + 1, so curSegm passes
            ' the end and the outer loop stops. A chain started on the last segment alone also
            ' leaves curNode at curSegm + 1, because VB assigns the start value before testing the
            ' bound.
            ReDim Preserve myBroken.points(curPoint)
            curSegm = curNode + 1
            ' Ajout d'une ligne brisée
            Dim index As Integer
            ReDim Preserve mydrawinglayer.brokenlines(mydrawinglayer.brokenlines.GetUpperBound(0) + 1)
            index = mydrawinglayer.brokenlines.GetUpperBound(0)
            mydrawinglayer.brokenlines(index) = myBroken

        Loop
    End Sub

    ''' <summary>
    ''' Appends the mesh's interior edges as 1-pixel blue lines that share one pen; edges flagged
    ''' onborder are left out. The lines array is first grown by the full segment count, filled in
    ''' order with the kept edges, then trimmed. Example: 10 segments with 4 on the border, on a
    ''' layer holding 3 lines, grow the array to 13 and trim it to 9.
    ''' </summary>
    Public Sub Convert_Mesh(ByRef MyGr As Graphics, ByRef mesh As STR_MESH, _
                        ByRef mydrawinglayer As STR_LAYER)
        ' conversion du maillage vers les structures de dessin
        Dim mypen As System.Drawing.Pen
        Dim curvalue As Integer
        Dim curindex As Integer     ' compteur de segments
        Dim i As Integer

        ' A mesh with no nodes gives nothing to draw.
        If mesh.nodes.nbnodes = 0 Or mesh.nodes.nbnodes = 0 Then Exit Sub

        mypen = New System.Drawing.Pen(Color.Blue, 1)

        curvalue = mydrawinglayer.lines.GetUpperBound(0)
        ReDim Preserve mydrawinglayer.lines(curvalue + mesh.segments.nbsegments)

        i = 0
        For curindex = 1 To mesh.segments.nbsegments  ' parcours des segments
            If Not mesh.segments.onborder(curindex) Then
                i = i + 1
                mydrawinglayer.lines(curvalue + i).startpoint.X = mesh.nodes.x(mesh.segments.startnode(curindex))
                mydrawinglayer.lines(curvalue + i).startpoint.Y = mesh.nodes.y(mesh.segments.startnode(curindex))
                mydrawinglayer.lines(curvalue + i).endpoint.X = mesh.nodes.x(mesh.segments.endnode(curindex))
                mydrawinglayer.lines(curvalue + i).endpoint.Y = mesh.nodes.y(mesh.segments.endnode(curindex))
                mydrawinglayer.lines(curvalue + i).hidden = False
                mydrawinglayer.lines(curvalue + i).removed = False
                mydrawinglayer.lines(curvalue + i).pen = mypen
            End If
        Next
        ' Trims the unused tail left behind by the skipped border edges.
        ReDim Preserve mydrawinglayer.lines(curvalue + i)
    End Sub

    ''' <summary>
    ''' Appends one filled triangle polygon for each mesh triangle that has a brush in TriFillBrush,
    ''' indexed by triangle number from 1. TriFillBrush therefore needs at least nbtriangles + 1
    ''' entries. A triangle whose brush is Nothing is not added. The new polygons are gathered in a
    ''' local array first and copied into the layer in one step.
    ''' </summary>
    Public Sub Convert_TrianglesPleins_Polygons(ByRef MyGr As Graphics, ByRef mesh As STR_MESH, _
                                     ByRef mydrawinglayer As STR_LAYER, ByRef TriFillBrush() As System.Drawing.SolidBrush)
        Dim mypen As System.Drawing.Pen
        Dim currenttriangle As Integer     ' compteur de triangles
        Dim NewPolygon As STR_POLYGON()
        Dim curvalue As Integer
        Dim i As Integer
        Dim j As Integer

        If mesh.triangles.nbtriangles = 0 Then Exit Sub

        If TriFillBrush Is Nothing Then Exit Sub
        ' Slot 0 of TriFillBrush is never used for a triangle, but a Nothing there makes the
        ' routine skip all filling.
        If TriFillBrush(0) Is Nothing Then Exit Sub

        mypen = New System.Drawing.Pen(Color.Black, 1)
        curvalue = mydrawinglayer.polygons.GetUpperBound(0)

        NewPolygon = Nothing
        ' Slot 0 of the local array follows the layer convention and is never copied; only slots 1
        ' and up reach the layer.
        ReDim NewPolygon(0)
        ReDim NewPolygon(0).points(3)
        NewPolygon(0).filled = True
        NewPolygon(0).borderpen = mypen
        NewPolygon(0).bordered = True

        For currenttriangle = 1 To mesh.triangles.nbtriangles ' parcours des triangles
            If Not TriFillBrush(currenttriangle) Is Nothing Then

                ' création d'un nouveau polygone
                j = NewPolygon.GetUpperBound(0) + 1
                ReDim Preserve NewPolygon(j)
                ReDim NewPolygon(j).points(3)
                NewPolygon(j).filled = True
                NewPolygon(j).borderpen = mypen
                ' Bordered is False for every triangle, although each still carries the shared
                ' black pen; only the unused slot 0 has bordered set to True.
                NewPolygon(j).bordered = False
                ' Each vertex comes from the triangle's node numbers in vertices(t, 1..3), looked
                ' up in the mesh node coordinates.
                NewPolygon(j).points(1).X = mesh.nodes.x(mesh.triangles.vertices(currenttriangle, 1))
                NewPolygon(j).points(1).Y = mesh.nodes.y(mesh.triangles.vertices(currenttriangle, 1))
                NewPolygon(j).points(2).X = mesh.nodes.x(mesh.triangles.vertices(currenttriangle, 2))
                NewPolygon(j).points(2).Y = mesh.nodes.y(mesh.triangles.vertices(currenttriangle, 2))
                NewPolygon(j).points(3).X = mesh.nodes.x(mesh.triangles.vertices(currenttriangle, 3))
                NewPolygon(j).points(3).Y = mesh.nodes.y(mesh.triangles.vertices(currenttriangle, 3))
                NewPolygon(j).fillbrush = TriFillBrush(currenttriangle)
            End If
        Next

        ' The triangles are appended after the polygons already in the layer.
        ReDim Preserve mydrawinglayer.polygons(curvalue + NewPolygon.GetUpperBound(0))
        ' remise en place des polygons
        For i = 1 To NewPolygon.GetUpperBound(0)
            mydrawinglayer.polygons(curvalue + i) = NewPolygon(i)
        Next
    End Sub

    ''' <summary>
    ''' Appends the axis frames and characteristic points chosen by the flags in axesandpoints. Each
    ''' enabled frame becomes a new fixreperes entry with its own colour and length: yi/zi at the
    ''' origin, y/z at (yU, zU) with angle alphaU, Y/Z at the section's G with angle tetau, and the
    ''' ANP pair. Points are gathered in a local STR_POINTSWITHTEXTS and converted to marks and
    ''' texts at the end, so only this call's points are added. Angles arrive in radians and are
    ''' stored in degrees.
    ''' </summary>
    Public Sub Convert_AxesAndPoints(ByRef contour As STR_CONTOUR, ByRef yU As Single, ByRef zU As Single, ByRef alphaU As Single, _
                                     ByRef MyGr As Graphics, ByRef section As STR_SECTION, ByRef axesandpoints As STR_AXESANDPOINTS, _
                                     ByRef mydrawinglayer As STR_LAYER, ByRef mesh As STR_MESH)
        ' conversion des axes et points caractéristiques à afficher
        Dim fontlegend As New Font("Arial", 8)
        Dim curnbfixreper As Integer
        Dim i As Integer
        Dim pointswithtexts As New STR_POINTSWITHTEXTS
        Dim Longueurunite As Integer = 1


        ' Section values are multiplied by Longueurunite, which is 10 when the contour unit is
        ' "mm" and 1 otherwise. Example: yGu 2.5 becomes 25 for a mm contour.
        If contour.unit = "mm" Then Longueurunite = 10 Else Longueurunite = 1

        ' axe yi , zi


        If axesandpoints.drawyiIzi Then
            ' mise à jour des axes fixes de la section : nom + texte + couleur + taille texte
            curnbfixreper = mydrawinglayer.fixreperes.GetUpperBound(0)
            curnbfixreper = curnbfixreper + 1
            ' Each frame is appended by growing fixreperes by one slot, so the array must already
            ' be allocated.
            ReDim Preserve mydrawinglayer.fixreperes(curnbfixreper)
            ' yIzI

            With mydrawinglayer
                With .fixreperes(curnbfixreper)
                    .angle = 0
                    .origin.X = CSng(0.0)
                    .origin.Y = CSng(0.0)
                    ' axelength is the window-relative fraction that RectangleExinscrit scales by
                    ' the window diagonal; the frames use 0.12, 0.09, 0.1 and 0.3.
                    .axelength = 0.12
                    .arrowlength = 6
                    .centred = False
                    .hidden = False
                    .removed = False
                    .pencolor = Color.Green
                    .penwidth = 1
                    .texto = "I"
                    .textx = "yi"
                    .texty = "zi"
                    .font = fontlegend
                End With
            End With
        End If

        If axesandpoints.drawyOz Then
            ' mise à jour des axes fixes de la section : nom + texte + couleur + taille texte
            curnbfixreper = mydrawinglayer.fixreperes.GetUpperBound(0)
            curnbfixreper = curnbfixreper + 1
            ReDim Preserve mydrawinglayer.fixreperes(curnbfixreper)
            'yOz

            With mydrawinglayer
                With .fixreperes(curnbfixreper)
                    .angle = alphaU * 180 / Math.PI
                    ' yU and zU are used as they are for a mm contour and divided by 10 otherwise.
                    If contour.unit = "mm" Then
                        .origin.X = yU
                        .origin.Y = zU
                    Else
                        .origin.X = yU / 10
                        .origin.Y = zU / 10
                    End If
                    .axelength = 0.09
                    .arrowlength = 6
                    .centred = False
                    .hidden = False
                    .removed = False
                    .pencolor = Color.Blue
                    .penwidth = 1
                    .texto = "O"
                    .textx = "y"
                    .texty = "z"
                    .font = fontlegend
                End With
            End With
        End If


        If axesandpoints.drawYGZ Then
            ' mise à jour des axes fixes de la section : nom + texte + couleur + taille texte
            curnbfixreper = mydrawinglayer.fixreperes.GetUpperBound(0)
            curnbfixreper = curnbfixreper + 1
            ReDim Preserve mydrawinglayer.fixreperes(curnbfixreper)
            ' YGZ

            With mydrawinglayer
                With .fixreperes(curnbfixreper)
                    .angle = section.tetau * 180 / Math.PI
                    .origin.X = section.yGu * Longueurunite
                    .origin.Y = section.zGu * Longueurunite
                    .axelength = 0.1
                    .arrowlength = 6
                    .centred = False
                    .hidden = False
                    .removed = False
                    .pencolor = Color.Brown
                    .penwidth = 1
                    .texto = "G"
                    .textx = "Y"
                    .texty = "Z"
                    .font = fontlegend
                End With
            End With

            ' mise à jour des points caractéristiques de la section : nom + texte + couleur + taille texte
            AddPointWithoutText_CDG(section, pointswithtexts, Longueurunite)
        End If

        If axesandpoints.drawANP Then
            ' mise à jour des axes fixes de la section : nom + texte + couleur + taille texte
            curnbfixreper = mydrawinglayer.fixreperes.GetUpperBound(0)
            curnbfixreper = curnbfixreper + 1
            ReDim Preserve mydrawinglayer.fixreperes(curnbfixreper)
            'GANP

            With mydrawinglayer
                With .fixreperes(curnbfixreper)
                    .angle = section.tetau * 180 / Math.PI
                    ' The ANP origin is G shifted by yplzp along the rotated Y axis (cos, sin of
                    ' tetau) and by zplyp along the rotated Z axis (-sin, cos), then scaled by
                    ' Longueurunite. With tetau 0 it is simply (yGu + yplzp, zGu + zplyp) times
                    ' the factor.
                    .origin.X = CType(((section.yGu - section.zplyp * Math.Sin(section.tetau) + section.yplzp * Math.Cos(section.tetau)) * Longueurunite), Single)
                    .origin.Y = CType(((section.zGu + section.zplyp * Math.Cos(section.tetau) + section.yplzp * Math.Sin(section.tetau)) * Longueurunite), Single)
                    .axelength = 0.3
                    .arrowlength = 0
                    ' centred makes RectangleExinscrit use half the length on each side of the
                    ' origin. arrowlength is 0 for this frame only.
                    .centred = True
                    .hidden = False
                    .removed = False
                    .pencolor = Color.BlueViolet
                    .penwidth = 1
                    .texto = ""
                    .textx = "ANPY"
                    .texty = "ANPZ"
                    .font = fontlegend
                End With
            End With
        End If

        ' The shear centre flag also adds a G point. When drawYGZ is set as well, two identical G
        ' marks are appended.
        If axesandpoints.drawShearCentre Then
            ' ajout des points caractéristiques
            AddPointWithText_ShearCenter(section, pointswithtexts, Longueurunite)

            ' mise à jour des points caractéristiques de la section : nom + texte + couleur + taille texte
            AddPointWithoutText_CDG(section, pointswithtexts, Longueurunite)
        End If

        ' A positive value is a mesh node number whose coordinates are used. The value -1 means
        ' the explicit coordinates in yPointExtreme and zPointExtreme. Zero or any other negative
        ' value adds no point. Node coordinates are taken without Longueurunite scaling.
        If axesandpoints.drawPointsExtremes > 0 Then
            ' ajout d'un point donnée par son numéro sur le maillage
            Dim ynode As Double
            Dim znode As Double

            i = axesandpoints.drawPointsExtremes
            ' i indexes the mesh node arrays directly, so it must be a valid node number.
            ynode = mesh.nodes.x(i)
            znode = mesh.nodes.y(i)
            AddPointWithText_PointsExtremes(ynode, znode, pointswithtexts)
        ElseIf axesandpoints.drawPointsExtremes = -1 Then
            Dim ynode As Double
            Dim znode As Double
            ynode = axesandpoints.yPointExtreme
            znode = axesandpoints.zPointExtreme
            ' ajout d'un point donnée par sa position sur le maillage
            AddPointWithText_PointsExtremes(ynode, znode, pointswithtexts)
        End If

        ' converstion du array pointswithtexts vers le dessin
        Convert_PointsWithTexts(MyGr, pointswithtexts, mydrawinglayer)


    End Sub

    ''' <summary>
    ''' Appends one red, unfilled point labelled S at the shear centre (yCu, zCu) times factorDim.
    ''' All parallel arrays of pointswithtexts are grown together to nbpoints + 1, so index k
    ''' describes the same point in every array, and slot 0 stays unused.
    ''' </summary>
    Public Sub AddPointWithText_ShearCenter(ByRef section As STR_SECTION, ByRef pointswithtexts As STR_POINTSWITHTEXTS, _
                                            ByVal factorDim As Integer)
        Dim curnbspoints As Integer

        curnbspoints = pointswithtexts.nbpoints
        curnbspoints = curnbspoints + 1

        ReDim Preserve pointswithtexts.framecolor(curnbspoints)

        ReDim Preserve pointswithtexts.pointcolor(curnbspoints)
        ReDim Preserve pointswithtexts.pointdiameter(curnbspoints)
        ReDim Preserve pointswithtexts.pointfilled(curnbspoints)

        ReDim Preserve pointswithtexts.text(curnbspoints)
        ReDim Preserve pointswithtexts.textangle(curnbspoints)
        ReDim Preserve pointswithtexts.textcolor(curnbspoints)
        ReDim Preserve pointswithtexts.textfont(curnbspoints)
        ReDim Preserve pointswithtexts.textframed(curnbspoints)
        ReDim Preserve pointswithtexts.texthorizalign(curnbspoints)
        ReDim Preserve pointswithtexts.textlocdx(curnbspoints)
        ReDim Preserve pointswithtexts.textlocdy(curnbspoints)
        ReDim Preserve pointswithtexts.xC(curnbspoints)
        ReDim Preserve pointswithtexts.yC(curnbspoints)


        With pointswithtexts
            .nbpoints = curnbspoints
            .framecolor(curnbspoints) = Nothing

            .pointcolor(curnbspoints) = Color.Red
            .pointdiameter(curnbspoints) = 2
            .pointfilled(curnbspoints) = False

            .text(curnbspoints) = "S"
            .textangle(curnbspoints) = 0
            .textcolor(curnbspoints) = Color.Red
            .textfont(curnbspoints) = New System.Drawing.Font("Arial", 8)
            .textframed(curnbspoints) = False
            .texthorizalign(curnbspoints) = HorizontalAlignment.Left
            ' These offsets become the text's fixoffset and are divided by CRed when the text is
            ' drawn.
            .textlocdx(curnbspoints) = 1.0
            .textlocdy(curnbspoints) = 3.0
            .xC(curnbspoints) = section.yCu * factorDim
            .yC(curnbspoints) = section.zCu * factorDim
        End With


    End Sub

    ''' <summary>
    ''' Appends a brown, unfilled point at G (yGu, zGu) times factorDim, grown the same way as the
    ''' shear centre point but without a label: its text entry keeps its default Nothing.
    ''' </summary>
    Public Sub AddPointWithoutText_CDG(ByRef section As STR_SECTION, ByRef pointswithtexts As STR_POINTSWITHTEXTS, ByVal factorDim As Integer)
        Dim curnbspoints As Integer

        curnbspoints = pointswithtexts.nbpoints
        curnbspoints = curnbspoints + 1

        ReDim Preserve pointswithtexts.framecolor(curnbspoints)
        ReDim Preserve pointswithtexts.pointcolor(curnbspoints)
        ReDim Preserve pointswithtexts.pointdiameter(curnbspoints)
        ReDim Preserve pointswithtexts.pointfilled(curnbspoints)

        ReDim Preserve pointswithtexts.text(curnbspoints)
        ReDim Preserve pointswithtexts.textangle(curnbspoints)
        ReDim Preserve pointswithtexts.textcolor(curnbspoints)
        ReDim Preserve pointswithtexts.textfont(curnbspoints)
        ReDim Preserve pointswithtexts.textframed(curnbspoints)
        ReDim Preserve pointswithtexts.texthorizalign(curnbspoints)
        ReDim Preserve pointswithtexts.textlocdx(curnbspoints)
        ReDim Preserve pointswithtexts.textlocdy(curnbspoints)
        ReDim Preserve pointswithtexts.xC(curnbspoints)
        ReDim Preserve pointswithtexts.yC(curnbspoints)


        With pointswithtexts
            .nbpoints = curnbspoints
            .framecolor(curnbspoints) = Nothing

            .pointcolor(curnbspoints) = Color.Brown
            .pointdiameter(curnbspoints) = 2
            .pointfilled(curnbspoints) = False

            .textangle(curnbspoints) = 0
            .textcolor(curnbspoints) = Color.Brown
            .textfont(curnbspoints) = New System.Drawing.Font("Arial", 8)
            .textframed(curnbspoints) = False
            .texthorizalign(curnbspoints) = HorizontalAlignment.Left
            .textlocdx(curnbspoints) = 1.0
            .textlocdy(curnbspoints) = 3.0
            .xC(curnbspoints) = section.yGu * factorDim
            .yC(curnbspoints) = section.zGu * factorDim
        End With


    End Sub

    ''' <summary>
    ''' Appends a filled red point of diameter 3 at (ynode, znode), unscaled, with an empty label.
    ''' </summary>
    Public Sub AddPointWithText_PointsExtremes(ByRef ynode As Double, ByRef znode As Double, _
                                    ByRef pointswithtexts As STR_POINTSWITHTEXTS)
        Dim curnbspoints As Integer

        curnbspoints = pointswithtexts.nbpoints
        curnbspoints = curnbspoints + 1

        ReDim Preserve pointswithtexts.framecolor(curnbspoints)
        ReDim Preserve pointswithtexts.pointcolor(curnbspoints)
        ReDim Preserve pointswithtexts.pointdiameter(curnbspoints)
        ReDim Preserve pointswithtexts.pointfilled(curnbspoints)

        ReDim Preserve pointswithtexts.text(curnbspoints)
        ReDim Preserve pointswithtexts.textangle(curnbspoints)
        ReDim Preserve pointswithtexts.textcolor(curnbspoints)
        ReDim Preserve pointswithtexts.textfont(curnbspoints)
        ReDim Preserve pointswithtexts.textframed(curnbspoints)
        ReDim Preserve pointswithtexts.texthorizalign(curnbspoints)
        ReDim Preserve pointswithtexts.textlocdx(curnbspoints)
        ReDim Preserve pointswithtexts.textlocdy(curnbspoints)
        ReDim Preserve pointswithtexts.xC(curnbspoints)
        ReDim Preserve pointswithtexts.yC(curnbspoints)


        With pointswithtexts
            .nbpoints = curnbspoints
            .framecolor(curnbspoints) = Nothing

            .pointcolor(curnbspoints) = Color.Red
            .pointdiameter(curnbspoints) = 3
            .pointfilled(curnbspoints) = True

            .text(curnbspoints) = ""
            .textangle(curnbspoints) = 0
            .textcolor(curnbspoints) = Color.Red
            .textfont(curnbspoints) = New System.Drawing.Font("Arial", 8)
            .textframed(curnbspoints) = False
            .texthorizalign(curnbspoints) = HorizontalAlignment.Left
            .textlocdx(curnbspoints) = 1.0
            .textlocdy(curnbspoints) = 3.0
            .xC(curnbspoints) = ynode
            .yC(curnbspoints) = znode
        End With


    End Sub

    ''' <summary>
    ''' Turns each collected point into a mark and a text appended to the layer. Point i lands in
    ''' marks and texts at the old bound + i, so the two stay paired. The mark uses shape 0, with
    ''' border pen and fill brush both in the point colour. The text sits at the same position, with
    ''' textlocdx and textlocdy as its fixoffset.
    ''' </summary>
    Public Sub Convert_PointsWithTexts(ByRef MyGr As Graphics, ByRef pointswithtexts As STR_POINTSWITHTEXTS, _
                                ByRef mydrawinglayer As STR_LAYER)
        ' conversion des pointswithtexts vers le calque actif
        Dim curnbtexts As Integer
        Dim curnbmarks As Integer
        Dim i As Integer

        curnbmarks = mydrawinglayer.marks.GetUpperBound(0)
        curnbtexts = mydrawinglayer.texts.GetUpperBound(0)
        ' With nbpoints 0, both arrays are re-dimensioned to their current size and nothing is
        ' added.
        ReDim Preserve mydrawinglayer.marks(curnbmarks + pointswithtexts.nbpoints)
        ReDim Preserve mydrawinglayer.texts(curnbtexts + pointswithtexts.nbpoints)

        For i = 1 To pointswithtexts.nbpoints
            mydrawinglayer.marks(curnbmarks + i).centre.X = pointswithtexts.xC(i)
            mydrawinglayer.marks(curnbmarks + i).centre.Y = pointswithtexts.yC(i)
            mydrawinglayer.marks(curnbmarks + i).hidden = False
            mydrawinglayer.marks(curnbmarks + i).removed = False
            mydrawinglayer.marks(curnbmarks + i).shape = 0
            mydrawinglayer.marks(curnbmarks + i).borderpen = New System.Drawing.Pen(pointswithtexts.pointcolor(i), 1)
            mydrawinglayer.marks(curnbmarks + i).fillbrush = New System.Drawing.SolidBrush(pointswithtexts.pointcolor(i))
            mydrawinglayer.marks(curnbmarks + i).filled = pointswithtexts.pointfilled(i)
            mydrawinglayer.marks(curnbmarks + i).shapesize = pointswithtexts.pointdiameter(i)


            mydrawinglayer.texts(curnbtexts + i).angle = pointswithtexts.textangle(i)
            mydrawinglayer.texts(curnbtexts + i).filledframe = False
            mydrawinglayer.texts(curnbtexts + i).fixoffset.X = pointswithtexts.textlocdx(i)
            mydrawinglayer.texts(curnbtexts + i).fixoffset.Y = pointswithtexts.textlocdy(i)
            mydrawinglayer.texts(curnbtexts + i).font = pointswithtexts.textfont(i)
            mydrawinglayer.texts(curnbtexts + i).framed = False
            mydrawinglayer.texts(curnbtexts + i).framefillColor = Nothing
            mydrawinglayer.texts(curnbtexts + i).framepen = Nothing
            mydrawinglayer.texts(curnbtexts + i).HAlignment = pointswithtexts.texthorizalign(i)
            mydrawinglayer.texts(curnbtexts + i).hidden = False
            mydrawinglayer.texts(curnbtexts + i).removed = False
            mydrawinglayer.texts(curnbtexts + i).location.X = pointswithtexts.xC(i)
            mydrawinglayer.texts(curnbtexts + i).location.Y = pointswithtexts.yC(i)
            mydrawinglayer.texts(curnbtexts + i).text = pointswithtexts.text(i)
            mydrawinglayer.texts(curnbtexts + i).textbrush = New System.Drawing.SolidBrush(pointswithtexts.textcolor(i))
            mydrawinglayer.texts(curnbtexts + i).VAlignment = VerticalAlignment.Baseline
        Next

    End Sub

    ''' <summary>
    ''' Resets a layer to empty: assigning Nothing clears every member, then each collection gets a
    ''' single unused slot 0. GetUpperBound then returns 0, which the drawing loops read as no
    ''' elements and the Convert_ routines use as the base for appending. A layer must come through
    ''' here before any of those routines run.
    ''' </summary>
    Public Sub Initialize_DrawingLayer(ByRef mydrawinglayer As STR_LAYER)
        ' Initialise un Layer
        mydrawinglayer = Nothing
        ReDim mydrawinglayer.arrows(0)
        ReDim mydrawinglayer.brokenlines(0)
        ReDim mydrawinglayer.fixreperes(0)
        ReDim mydrawinglayer.lines(0)
        ReDim mydrawinglayer.marks(0)
        ReDim mydrawinglayer.polygons(0)
        ReDim mydrawinglayer.texts(0)
    End Sub


End Module
