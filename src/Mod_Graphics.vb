' Maps drawing coordinates in scale length to screen pixels and draws lines, arrows, circles,
' text, polygons, point marks and a fixed axis frame onto a GDI+ Graphics. GetParametresAffichage
' builds the STR_PLOT that every other routine reads, with a scale factor CRed and a pixel origin
' (uOri, vOri) to which the point (XpMin, YpMin) maps. xEcran/yEcran and xLocal/yLocal are exact
' inverses, with the Y axis flipped because screen Y grows downward. The Add routines convert
' their inputs through xEcran/yEcran, so STR_PLOT must be built before any drawing. AddFixRepere
' composes AddFleche and AddTexte.
Imports System.Math

Module Mod_Graphics

    ''' <summary>
    ''' Fraction of the limiting window dimension that the fitted range fills, which leaves a margin
    ''' around the drawing when Zoom is 1.
    ''' </summary>
    Public Const RAPPORTCADRE = 3 / 4

    ''' <summary>
    ''' Returns the current X value in screen pixels corresponding to the given X real value
    ''' </summary>
    ''' <param name="ParAff">Current display parameters</param>
    ''' <param name="xReel">X value in scale length</param>
    Public Function xEcran(ByVal ParAff As STR_PLOT, ByVal xReel As Double) As Single
        ' Moving one scale unit to the right moves CRed pixels to the right, starting from uOri at
        ' XpMin.
        Return ParAff.uOri + ParAff.CRed * (xReel - ParAff.XpMin)
    End Function

    ''' <summary>
    ''' Returns the current Y value in screen pixels corresponding to the given Y real value
    ''' </summary>
    ''' <param name="ParAff">Current display parameters</param>
    ''' <param name="yReel">Y value in scale length</param>
    Public Function yEcran(ByVal ParAff As STR_PLOT, ByVal yReel As Double) As Single
        ' Subtracted because screen Y increases downward while scale Y increases upward, so larger
        ' yReel values appear higher on screen.
        Return ParAff.vOri - ParAff.CRed * (yReel - ParAff.YpMin)
    End Function


    ''' <summary>
    ''' Returns the current X value in scale length corresponding to the given X screen value
    ''' </summary>
    ''' <param name="ParAff">Current display parameters</param>
    ''' <param name="xSouris">X value in screen pixels</param>
    Public Function xLocal(ByVal ParAff As STR_PLOT, ByVal xSouris As Double) As Double
        ' Inverse of xEcran, used to turn a mouse pixel back into scale length; CRed must be
        ' non-zero.
        Return ParAff.XpMin + (xSouris - ParAff.uOri) / ParAff.CRed
    End Function

    ''' <summary>
    ''' Returns the current Y value in scale length corresponding to the given Y screen value
    ''' </summary>
    ''' <param name="ParAff">Current display parameters</param>
    ''' <param name="yEcran">Y value in screen pixels</param>
    Public Function yLocal(ByVal ParAff As STR_PLOT, ByVal yEcran As Double) As Double
        ' Inverse of yEcran, with the same sign flip, so yLocal(yEcran(y)) returns y.
        Return ParAff.YpMin - (yEcran - ParAff.vOri) / ParAff.CRed
    End Function

    ''' <summary>
    ''' Get the default display parameters
    ''' </summary>
    ''' <param name="xOri">X starting value in scale length</param>
    ''' <param name="yOri">Y starting value in scale length</param>
    ''' <param name="xLarg">X range dimension in scale length</param>
    ''' <param name="yHaut">Y range dimension in scale length</param>
    ''' <param name="sWI">Window width in screen pixels</param>
    ''' <param name="sHI">Window height in screen pixels</param>
    ''' <param name="Zoom">Zoom ratio</param>
    ''' <param name="ShiftX">X shift in screen pixels</param>
    ''' <param name="ShiftY">Y shift in screen pixels</param>
    ''' <returns>Drawing parameters</returns>
    Public Function GetParametresAffichage(ByVal xOri As Double, ByVal yOri As Double, ByVal xLarg As Double, ByVal yHaut As Double, _
            ByVal sWI As Double, ByVal sHI As Double, ByVal Zoom As Double, ByVal ShiftX As Double, ByVal ShiftY As Double) As STR_PLOT
        Dim rx As Double
        Dim ry As Double
        GetParametresAffichage.XpMin = xOri
        GetParametresAffichage.YpMin = yOri

        ' A zero range gives a ratio of 1 instead of dividing by zero; the other axis then usually
        ' sets the scale through Min.
        If xLarg = 0 Then
            rx = 1
        Else
            rx = sWI / xLarg
        End If
        If yHaut = 0 Then
            ry = 1
        Else
            ry = sHI / yHaut
        End If

        ' The smaller ratio wins so that both ranges fit with equal scaling on X and Y. Example:
        ' xLarg=100, yHaut=50, window 800x600, Zoom=1 gives rx=8, ry=12, so CRed=0.75*8=6.
        GetParametresAffichage.CRed = Zoom * RAPPORTCADRE * Min(rx, ry)
        ' Centres the scaled X range horizontally. With the example above, uOri=(800-600)/2=100,
        ' so XpMin maps to pixel 100 and XpMin+100 maps to pixel 700.
        GetParametresAffichage.uOri = (sWI - GetParametresAffichage.CRed * xLarg) / 2 + ShiftX
        ' vOri is the bottom of the centred Y range, because yEcran counts upward from it. In the
        ' example, vOri=(600+300)/2=450, so YpMin maps to pixel 450 and YpMin+50 maps to pixel
        ' 150.
        GetParametresAffichage.vOri = (sHI + GetParametresAffichage.CRed * yHaut) / 2 + ShiftY
    End Function


    Public Sub AddLigne(ByRef MyGr As Graphics, ByVal xo As Double, ByVal yo As Double, ByVal xe As Double, ByVal ye As Double, ByVal ParAff As STR_PLOT, ByRef MyPen As Pen)
        Dim ux As Single = xEcran(ParAff, xo)
        Dim uy As Single = yEcran(ParAff, yo)
        Dim vx As Single = xEcran(ParAff, xe)
        Dim vy As Single = yEcran(ParAff, ye)

        ' Endpoints are in pixels, so the pen width is not scaled by CRed.
        MyGr.DrawLine(MyPen, ux, uy, vx, vy)

    End Sub

    ''' <summary>
    ''' Draws the shaft, then two barbs at the end point and/or the origin. Barb length is
    ''' arrowlength pixels, capped at the shaft length.
    ''' </summary>
    Public Sub AddFleche(ByRef MyGr As Graphics, ByVal MyPen As Pen, ByVal xo As Double, ByVal yo As Double, ByVal xe As Double, ByVal ye As Double, _
        ByRef ParAff As STR_PLOT, ByVal lOrigine As Boolean, ByVal lExtremite As Boolean, ByVal flechesinversees As Boolean, ByVal arrowlength As Integer)

        Dim ux As Single = xEcran(ParAff, xo)
        Dim uy As Single = yEcran(ParAff, yo)
        Dim vx As Single = xEcran(ParAff, xe)
        Dim vy As Single = yEcran(ParAff, ye)
        MyGr.DrawLine(MyPen, ux, uy, vx, vy)

        Dim nx As Single
        Dim ny As Single
        Dim l As Single
        Dim pscal As Single
        Dim dx As Double
        Dim dy As Double
        Dim ax As Single
        Dim ay As Single
        Dim b As Single
        Dim longueur As Single
        Dim k As Single
        Dim coef As Double
        Dim sinv As Single

        ' Shaft length in pixels. A zero length skips the barbs and leaves only the degenerate
        ' line.
        l = Math.Sqrt((vx - ux) ^ 2 + (vy - uy) ^ 2)
        pscal = ((vx - ux) * (1.967F - ux) + (vy - uy) * (1.17F - uy))
        If l = 0 Then
        Else
            nx = (vx - ux) / l
            ny = (vy - uy) / l
            ' (ax, ay) is the part of the vector to the fixed point that is perpendicular to the
            ' shaft. After normalising it is a unit normal, and (nx, ny) is the unit direction.
            ax = 1.967 - ux - pscal / l ^ 2 * (vx - ux)
            ay = 1.17 - uy - pscal / l ^ 2 * (vy - uy)
            b = Math.Sqrt(ax ^ 2 + ay ^ 2)
            ax = ax / b
            ay = ay / b
            k = 0.45
            longueur = Min(CSng(arrowlength), l)
            ' n and a are orthogonal unit vectors, so scaling -n + k*a by 1/sqrt(1+k^2) gives a
            ' unit vector. Each barb is therefore exactly longueur long, at atan(0.45), about 24
            ' degrees, from the shaft.
            coef = Sqrt(1 / (1 + k ^ 2))
            dy = longueur * coef * (-nx + k * ax)
            ' dy holds the X pixel offset and dx holds the Y pixel offset of the first barb, which
            ' runs along -n + k*a.
            dx = longueur * coef * (-ny + k * ay)
            'Affichage de la pointe de la flèche
            sinv = 1
            If flechesinversees Then sinv = -1
            If lExtremite Then MyGr.DrawLine(MyPen, vx, vy, vx + sinv * CSng(dy), vy + sinv * CSng(dx))
            ' At the origin the offsets are subtracted, so the barbs lean along +n and the head
            ' points away from the shaft at that end as well.
            If lOrigine Then MyGr.DrawLine(MyPen, ux, uy, ux - sinv * CSng(dy), uy - sinv * CSng(dx))
            ' Second barb, along -n - k*a: the mirror image of the first across the shaft.
            dy = -longueur * coef * (nx + k * ax)
            dx = -longueur * coef * (ny + k * ay)
            If lExtremite Then MyGr.DrawLine(MyPen, vx, vy, vx + sinv * CSng(dy), vy + sinv * CSng(dx))
            If lOrigine Then MyGr.DrawLine(MyPen, ux, uy, ux - sinv * CSng(dy), uy - sinv * CSng(dx))
        End If
    End Sub

    Public Sub AddCerclePlein(ByRef MyGr As Graphics, ByVal MyBrush As Brush, ByVal xC As Double, ByVal yC As Double, ByVal Diametre As Double, ByVal ParAff As STR_PLOT, ByVal lContour As Boolean)
        Dim xE As Single
        Dim yE As Single
        Dim dE As Single
        xE = xEcran(ParAff, xC)
        yE = yEcran(ParAff, yC)
        ' The diameter is in scale length, so the circle grows with zoom. The ellipse box is
        ' centred on the converted point.
        dE = ParAff.CRed * Diametre
        MyGr.FillEllipse(MyBrush, xE - dE / 2, yE - dE / 2, dE, dE)
        ' The outline always uses the stock black pen, whatever the brush colour.
        If lContour Then MyGr.DrawEllipse(Pens.Black, xE - dE / 2, yE - dE / 2, dE, dE)
    End Sub

    Public Sub AddCercle(ByRef MyGr As Graphics, ByVal MyPen As Pen, ByVal xC As Double, ByVal yC As Double, ByVal Diametre As Double, ByVal ParAff As STR_PLOT)
        Dim xE As Single
        Dim yE As Single
        Dim dE As Single
        xE = xEcran(ParAff, xC)
        yE = yEcran(ParAff, yC)
        dE = ParAff.CRed * Diametre
        MyGr.DrawEllipse(MyPen, xE - dE / 2, yE - dE / 2, dE, dE)
    End Sub

    Public Sub AddTexte(ByRef MyGr As Graphics, ByVal MyPenBrush As Brush, ByVal Chaine As String, ByVal MyFont As Font, _
        ByVal xo As Double, ByVal yo As Double, ByVal Angle1 As Double, ByVal ParAff As STR_PLOT, _
        ByVal HAlign As HorizontalAlignment, ByVal VAlign As VerticalAlignment, _
        ByVal lEntoure As Boolean, ByVal lRemplir As Boolean, ByVal MyPen As Pen, ByVal FillColor As Color)

        'La fonction MeasureString semble renvoyer n'importe quoi, on corrige à la main
        'le calcul de la dimension horizontale du texte

        Dim Angle As Double = -Angle1
        Dim HAlign2 As Single
        Dim VAlign2 As Single

        Dim uo As Single = xEcran(ParAff, xo)
        Dim vo As Single = yEcran(ParAff, yo)
        Dim TextSize As SizeF = MyGr.MeasureString(Chaine, MyFont)
        TextSize.Width = TextSize.Width * 1

        ' HAlign2 is how far left of the anchor the text starts: 0 for Left, half the width for
        ' Center, the full width for Right.
        Select Case HAlign
            Case HorizontalAlignment.Center
                HAlign2 = TextSize.Width / 2
            Case HorizontalAlignment.Left
                HAlign2 = 0
            Case HorizontalAlignment.Right
                HAlign2 = TextSize.Width
        End Select

        ' VAlign2 is how far above the anchor the text box starts. Bottom puts the anchor under
        ' the text and Top puts it above.
        Select Case VAlign
            Case VerticalAlignment.Bottom
                VAlign2 = TextSize.Height
            Case VerticalAlignment.Middle
                VAlign2 = TextSize.Height / 2
            Case VerticalAlignment.Top
                VAlign2 = 0
            Case VerticalAlignment.Baseline
                ' Ascent in drawing units: the font line height times the ratio of cell ascent to
                ' line spacing. This puts the anchor on the text baseline.
                VAlign2 = MyFont.GetHeight(MyGr) * MyFont.FontFamily.GetCellAscent(MyFont.Style) / MyFont.FontFamily.GetLineSpacing(MyFont.Style)
        End Select
        ' The origin moves to the anchor so that the rotation turns the text around the anchor
        ' point, not around the window corner.
        MyGr.TranslateTransform(uo, vo)
        ' Rotations under 0.01 degrees are skipped, which leaves horizontal text unrotated.
        If Math.Abs(Angle) > 0.01 Then
            MyGr.RotateTransform(Angle)
        End If
        If lRemplir Then
            On Error Resume Next
            Dim FillBrush As New SolidBrush(FillColor)
            ' The box is widened by 2 pixels on each side of the measured text and shares the
            ' alignment offsets, so it rotates with the text.
            MyGr.FillRectangle(FillBrush, -HAlign2 - 2, -VAlign2, TextSize.Width + 4, TextSize.Height)
            FillBrush.Dispose()
            On Error GoTo 0
        End If
        If lEntoure Then
            MyGr.DrawRectangle(MyPen, -HAlign2 - 2, -VAlign2, TextSize.Width + 4, TextSize.Height)
        End If
        ' Drawn after the fill so that the background does not cover the text.
        MyGr.DrawString(Chaine, MyFont, MyPenBrush, -HAlign2, -VAlign2)
        On Error Resume Next
        ' Undone in reverse order of application, rotation first and then translation, which
        ' restores the transform that was in place on entry.
        If Math.Abs(Angle) > 0.01 Then MyGr.RotateTransform(-Angle)
        MyGr.TranslateTransform(-uo, -vo)
    End Sub

    Public Sub AddPolygon(ByRef MyGr As Graphics, ByVal Pts() As PointF, ByVal MyBrush As SolidBrush, ByVal MyPen As Pen, _
        ByVal ParAff As STR_PLOT, ByVal lContour As Boolean, ByVal lFill As Boolean)
        ' Pts is treated as 1-based: element 0 is ignored and elements 1..upper bound become
        ' p2(0..n-1).
        Dim p2(Pts.GetUpperBound(0) - 1) As PointF
        Dim i As Integer

        For i = 0 To Pts.GetUpperBound(0) - 1
            p2(i).X = xEcran(ParAff, Pts(i + 1).X)
            p2(i).Y = yEcran(ParAff, Pts(i + 1).Y)
        Next
        If lFill Then MyGr.FillPolygon(MyBrush, p2)
        If lContour Then MyGr.DrawPolygon(MyPen, p2)

    End Sub

    ''' <summary>
    ''' Integer values match the shape codes tested in AddMark.
    ''' </summary>
    Public Enum Enu_MarkShape
        Round = 0
        Square = 1
        Losange = 2
    End Enum

    ''' <summary>
    ''' Used by AddTexte to choose which edge of the text box sits on the anchor point.
    ''' </summary>
    Public Enum VerticalAlignment
        Bottom = 0
        Middle = 1
        Top = 2
        Baseline = 3
    End Enum

    ''' <summary>
    ''' shape takes the Enu_MarkShape values 0-2, and any other value draws nothing. Sizes are in
    ''' pixels, not scaled by CRed. The outline is always drawn, and the fill only when lFill is
    ''' set.
    ''' </summary>
    Public Sub AddMark(ByRef MyGr As Graphics, ByVal centre As PointF, ByVal shape As Integer, ByVal shapesize As Integer, ByVal MyBrush As Brush, ByVal MyPen As Pen, ByVal ParAff As STR_PLOT, ByVal lFill As Boolean)
        Dim ux As Single
        Dim uy As Single
        Dim dE As Single
        Dim p2(3) As PointF
        Dim x As Single
        Dim y As Single
        Select Case shape
            Case 0
                ux = xEcran(ParAff, centre.X)
                uy = yEcran(ParAff, centre.Y)
                ' Circle diameter is 2.4*shapesize, so shapesize 5 gives a 12-pixel circle.
                dE = (2 * shapesize) * 1.2
                If lFill Then MyGr.FillEllipse(MyBrush, ux - dE / 2, uy - dE / 2, dE, dE)
                MyGr.DrawEllipse(MyPen, ux - dE / 2, uy - dE / 2, dE, dE)
            Case 1
                x = xEcran(ParAff, centre.X)
                y = yEcran(ParAff, centre.Y)
                ' Axis-aligned square with half-side shapesize, so shapesize 5 gives a 10x10
                ' square.
                p2(0).X = x - shapesize
                p2(0).Y = y - shapesize
                p2(1).X = x + shapesize
                p2(1).Y = y - shapesize
                p2(2).X = x + shapesize
                p2(2).Y = y + shapesize
                p2(3).X = x - shapesize
                p2(3).Y = y + shapesize
                If lFill Then MyGr.FillPolygon(MyBrush, p2)
                MyGr.DrawPolygon(MyPen, p2)
            Case 2
                x = xEcran(ParAff, centre.X)
                y = yEcran(ParAff, centre.Y)
                p2(0).X = x
                ' Diamond with half-diagonal shapesize*1.414. Its sides come out about 2*shapesize
                ' long, the same as the square's: shapesize 5 puts the vertices 7.07 pixels from
                ' the centre.
                p2(0).Y = y - shapesize * 1.414
                p2(1).X = x + shapesize * 1.414
                p2(1).Y = y
                p2(2).X = x
                p2(2).Y = y + shapesize * 1.414
                p2(3).X = x - shapesize * 1.414
                p2(3).Y = y
                If lFill Then MyGr.FillPolygon(MyBrush, p2)
                MyGr.DrawPolygon(MyPen, p2)
        End Select
    End Sub


    ''' <summary>
    ''' Draws a pair of perpendicular arrows with labels. Their length is a fraction of the window
    ''' diagonal, so the frame keeps the same screen size whatever the zoom.
    ''' </summary>
    Public Sub AddFixRepere(ByRef MyGr As Graphics, ByVal sWI As Double, ByVal sHI As Double,
                       ByVal ParAff As STR_PLOT, ByRef fixrep As STR_FIXREPERE)
        Dim termsc As Double
        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double

        'Calcul du facteur d'échelle de la diagonale de la fenêtre
        termsc = (sWI ^ 2 + sHI ^ 2) ^ 0.5
        Dim MyPen As New Pen(fixrep.pencolor)
        MyPen.Width = fixrep.penwidth
        Dim MyBrush As New SolidBrush(fixrep.pencolor)
        Dim myfillcolor As Color
        If fixrep.centred Then
            ' axelength is a fraction of the diagonal. Dividing by CRed converts pixels to scale
            ' length. Example: 800x600 window, diagonal 1000, axelength 0.1, CRed 6 gives 100
            ' pixels, or about 16.7 scale units. When centred, the axis spans half of that on each
            ' side of the origin.
            x1 = fixrep.origin.X - fixrep.axelength / 2 * termsc / ParAff.CRed * Cos(fixrep.angle * PI / 180)
            y1 = fixrep.origin.Y - fixrep.axelength / 2 * termsc / ParAff.CRed * Sin(fixrep.angle * PI / 180)
            x2 = fixrep.origin.X + fixrep.axelength / 2 * termsc / ParAff.CRed * Cos(fixrep.angle * PI / 180)
            y2 = fixrep.origin.Y + fixrep.axelength / 2 * termsc / ParAff.CRed * Sin(fixrep.angle * PI / 180)
        Else
            ' When not centred, the X axis starts at the origin and runs the full length in the
            ' direction of angle.
            x1 = fixrep.origin.X
            y1 = fixrep.origin.Y
            x2 = fixrep.origin.X + fixrep.axelength * termsc / ParAff.CRed * Cos(fixrep.angle * PI / 180)
            y2 = fixrep.origin.Y + fixrep.axelength * termsc / ParAff.CRed * Sin(fixrep.angle * PI / 180)
        End If
        'Affichage de la flèche X
        AddFleche(MyGr, MyPen, x1, y1, x2, y2, ParAff, False, True, False, fixrep.arrowlength)

        'Affichage du texte associé au repère
        AddTexte(MyGr, MyBrush, fixrep.textx, fixrep.font, x2, y2, fixrep.angle, ParAff, HorizontalAlignment.Left, VerticalAlignment.Top, False, False, Nothing, myfillcolor)

        'Affichage de la flèche Y
        If fixrep.centred Then
            ' The Y axis direction is (-sin, cos), which is the X direction turned 90 degrees
            ' counterclockwise in scale coordinates.
            x1 = fixrep.origin.X + fixrep.axelength / 2 * termsc / ParAff.CRed * Sin(fixrep.angle * PI / 180)
            y1 = fixrep.origin.Y - fixrep.axelength / 2 * termsc / ParAff.CRed * Cos(fixrep.angle * PI / 180)
            x2 = fixrep.origin.X - fixrep.axelength / 2 * termsc / ParAff.CRed * Sin(fixrep.angle * PI / 180)
            y2 = fixrep.origin.Y + fixrep.axelength / 2 * termsc / ParAff.CRed * Cos(fixrep.angle * PI / 180)
        Else
            x1 = fixrep.origin.X
            y1 = fixrep.origin.Y
            x2 = fixrep.origin.X - fixrep.axelength * termsc / ParAff.CRed * Sin(fixrep.angle * PI / 180)
            y2 = fixrep.origin.Y + fixrep.axelength * termsc / ParAff.CRed * Cos(fixrep.angle * PI / 180)
        End If
        AddFleche(MyGr, MyPen, x1, y1, x2, y2, ParAff, False, True, False, fixrep.arrowlength)

        'Affichage du texte associé au repère
        AddTexte(MyGr, MyBrush, fixrep.texty, fixrep.font, x2, y2, fixrep.angle, ParAff, HorizontalAlignment.Left, VerticalAlignment.Bottom, False, False, Nothing, myfillcolor)

        'Affichage du texte pour l'origine du repère
        If fixrep.centred Then
            AddTexte(MyGr, MyBrush, fixrep.texto, fixrep.font, fixrep.origin.X, fixrep.origin.Y, fixrep.angle, ParAff, HorizontalAlignment.Right, VerticalAlignment.Top, False, False, Nothing, myfillcolor)
        Else
            AddTexte(MyGr, MyBrush, fixrep.texto, fixrep.font, fixrep.origin.X, fixrep.origin.Y, fixrep.angle, ParAff, HorizontalAlignment.Right, VerticalAlignment.Top, False, False, Nothing, myfillcolor)
        End If
        ' The pen and brush are created here for each call and released once every arrow and label
        ' is drawn.
        MyPen.Dispose()
        MyBrush.Dispose()
    End Sub
End Module
