' Draws the cross-section panel of the main form and handles its mouse and unit controls: the
' dimensions grid, the unit list, the section plot and the parameter preview. Form-level state is
' shared by all handlers: Zoom, ShiftX/ShiftY, ZoomRect, selection, MyParAff, cotation and the
' mesh. Each handler changes that state and then calls Invalidate, so the Paint handlers redraw
' through Draw_Section. Draw_Contour loads a contour into the mesh, sets the view to its bounding
' box and, if no dimensions exist yet, creates two default ones before turning drawing on. In the
' plot, right-drag pans, left-drag draws a zoom rectangle that becomes the new selection when the
' button is released, and the wheel zoom is clamped.
Imports System.Math
Imports System.Threading.Thread
Imports System.Array
Imports SectionProperties

Partial Public Class Frm_Main
  Inherits System.Windows.Forms.Form

  '
  '  PRIVATE SUBROUTINES
  '
  Private Sub Build_GridDimensions(ByRef cotation As STR_COTATION)

    ' Rebuilds the grid from scratch, one row per dimension, and then shrinks the grid so that it
    ' shows only whole rows.
    Dim itrcote As Short
    Dim height_line As Short = 21
    Dim nblines_visiibles As Short
    Grid_Dimensions.Rows.Clear()
    ' Grid rows are numbered from 0 but cotation.dimensions from 1, so row i shows dimensions(i +
    ' 1).
    For itrcote = 0 To cotation.nbdimensions - 1
      Grid_Dimensions.Rows.Add()
      Grid_Dimensions.Rows(itrcote).Height = height_line
      Grid_Dimensions.Item(Col_Dimensions.Index, itrcote).Value = cotation.dimensions(itrcote + 1).name
      Grid_Dimensions.Item(Col_Valeur.Index, itrcote).Value = FormatValue(cotation.dimensions(itrcote + 1).value, 5, -1, 10, 10, 0.000001)
      Grid_Dimensions.Item(Col_Units.Index, itrcote).Value = cotation.dimensions(itrcote + 1).unit
      Grid_Dimensions.Item(Col_Valeur.Index, itrcote).Tag = String.Empty
    Next itrcote
    ' Snaps the height to a whole number of 21-pixel rows. For example, a height of 200 with a
    ' 23-pixel header gives Int(175 / 21) = 8 rows, and the new height is 23 + 168 + 2 = 193.
    nblines_visiibles = Int((Grid_Dimensions.Height - Grid_Dimensions.ColumnHeadersHeight - 2) / height_line)
    Grid_Dimensions.Height = Grid_Dimensions.ColumnHeadersHeight + (nblines_visiibles * height_line) + 2
    If Grid_Dimensions.SelectedCells.Count > 0 Then Grid_Dimensions.Item(0, 0).Selected = False

  End Sub

  ''' <summary>
  ''' Swallows every key, so the data unit can only be changed with the mouse.
  ''' </summary>
  Private Sub Lst_DataUnits_KeyDown(sender As Object, e As KeyEventArgs) Handles Lst_DataUnits.KeyDown
    e.SuppressKeyPress = True
  End Sub

  Private Sub Lst_DataUnits_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Lst_DataUnits.SelectedIndexChanged
    ' jumpout lets other code change the list without running this handler.
    If jumpout = True Then Exit Sub
    Static s As Boolean

    ' The first time this runs it only records DEFAULTDATAUNIT as the previous unit and redraws
    ' nothing; later runs convert and redraw.
    If s = False Then
      previousdataunit = DEFAULTDATAUNIT
      s = True
    Else
      ' Reads the old unit from the grid's first unit cell before the grid is rebuilt below.
      If Grid_Dimensions.Rows.Count > 0 Then previousdataunit = Grid_Dimensions(Col_Units.Index, 0).Value
      Dim section As String = ""
      Attribuer_SectionShape(Grid_Sections.SelectedCells(0).ColumnIndex, section)
      ' An empty result from Attribuer_SectionShape means no section is selected, so nothing is
      ' converted.
      If section = "" Then Exit Sub
      If section = "0" Or section = CStr(Grid_Sections.Columns.Count - 1) Then
        ' Lbl_UnityU still holds the old unit here because it is updated only further down. Going
        ' from cm, dividing by 0.1 multiplies by 10: 12.3456 rounds to 12.346 and becomes 123.46.
        ' Going the other way divides by 10.
        If Lbl_UnityU.Text = "cm" Then
          cotation.cotes(1).cotevalue = CInt(1000 * cotation.cotes(1).cotevalue) / 1000 / 0.1
          cotation.cotes(2).cotevalue = CInt(1000 * cotation.cotes(2).cotevalue) / 1000 / 0.1
        Else
          cotation.cotes(1).cotevalue = CInt(1000 * cotation.cotes(1).cotevalue) / 1000 / 10
          cotation.cotes(2).cotevalue = CInt(1000 * cotation.cotes(2).cotevalue) / 1000 / 10
        End If
      End If
      Build_SectionContourAvecCotation(section, False, 2, contour, cotation)
      Img_Plot.Invalidate()
      If Grid_Dimensions.Rows.Count > 0 Then Build_GridDimensions(cotation)

      '  Affichage  du centre de gravité dans les données utilisateur :
      Dim factor As Double = 1.0
      ' yU and zU are divided by this factor, so they are treated as millimetres. For example, yU
      ' = 123.4567 rounds to 123.457, which shows as 12.3457 in cm.
      Select Case Lst_DataUnits.Text
        Case "mm"
          factor = 1.0
        Case "cm"
          factor = 10.0
      End Select
      Lbl_UnityU.Text = Lst_DataUnits.Text
      Lbl_UnitzU.Text = Lst_DataUnits.Text
      Txt_yU.Text = CInt(1000 * yU) / 1000 / factor
      Txt_zU.Text = CInt(1000 * zU) / 1000 / factor
    End If

  End Sub

  Private Sub Img_Plot_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Img_Plot.MouseClick

    ' Clicks select triangles only while the mesh is drawn.
    If CHk_DrawTriangles.Checked = False Then Exit Sub

    ' While a zoom rectangle is pending, a click clears the triangle highlight instead of
    ' selecting a triangle.
    If ZoomRect.exist = True Then
      TriFillBrush = Nothing
    Else
      'Remise à jour de la coloration du triangle sélectionné
      If e.Button = Windows.Forms.MouseButtons.Left Then
        Dim tri As Integer
        ' The ReDim gives one empty brush per triangle plus slot 0, so any earlier highlight is
        ' lost.
        ReDim TriFillBrush(mesh.triangles.nbtriangles)
        tri = PointedTriangle(mesh, MyParAff, e.X, e.Y)
        If tri > 0 Then
          TriFillBrush(tri) = Brushes.Aqua
          ' Slot 0 mirrors the highlighted triangle's brush, so it is set whenever a triangle is
          ' highlighted.
          TriFillBrush(0) = TriFillBrush(tri)
        End If
        ' A result of 0 from PointedTriangle hides the label through DisplayInfoTri.
        DisplayInfoTri(tri)
        ' Places the label below the cursor, centred horizontally on it. (Cursor.Size vaut 0 sous
        ' Mono : l'étiquette couvrait le pointeur et MouseLeave la cachait aussitôt.)
        Lbl_InfoTri.Top = Frame_DessinSection.Top + Img_Plot.Top + e.Y + 1.4 * SystemInformation.CursorSize.Height
        Lbl_InfoTri.Left = Frame_DessinSection.Left + Img_Plot.Left - 0.5 * Lbl_InfoTri.Width + e.X
        Img_Plot.Invalidate()
      End If
    End If

  End Sub

  ''' <summary>
  ''' Fills the floating label with the triangle's vertex nodes, coordinates, area and ω, shown in
  ''' cm; triangle 0 hides and empties the label.
  ''' </summary>
  Public Sub DisplayInfoTri(ByRef tri As Integer)

    Dim aire As Double
    Dim n1, n2, n3 As Integer
    Dim w As Double
    Dim x1, x2, x3, y1, y2, y3 As Double
    Dim unityfactor As Integer
    If tri = 0 Then
      Lbl_InfoTri.Visible = False
      Lbl_InfoTri.Text = ""
      Exit Sub
    End If

    n1 = mesh.triangles.vertices(tri, 1)
    n2 = mesh.triangles.vertices(tri, 2)
    n3 = mesh.triangles.vertices(tri, 3)
    aire = mesh.triangles.area(tri)
    w = mesh.triangles.w(tri)
    x1 = mesh.nodes.x(mesh.triangles.vertices(tri, 1))
    y1 = mesh.nodes.y(mesh.triangles.vertices(tri, 1))
    x2 = mesh.nodes.x(mesh.triangles.vertices(tri, 2))
    y2 = mesh.nodes.y(mesh.triangles.vertices(tri, 2))
    x3 = mesh.nodes.x(mesh.triangles.vertices(tri, 3))
    y3 = mesh.nodes.y(mesh.triangles.vertices(tri, 3))
    unityfactor = 1
    ' For a mesh in mm, coordinates are divided by 10 and areas by 100, so an area of 250 mm²
    ' shows as 2.5000 cm².
    If mesh.unit = "mm" Then unityfactor = 10 Else unityfactor = 1
    Lbl_InfoTri.Text = "Triangle n°" & tri
    Lbl_InfoTri.Text = Lbl_InfoTri.Text & vbLf & "Noeuds sommets et coordonnées dans le repère initial yiIzi (en cm) :"
    Lbl_InfoTri.Text = Lbl_InfoTri.Text & vbLf & "  " & "Noeud " & n1 & " (" & Format(x1 / unityfactor, "0.000") & " ; " & Format(y1 / unityfactor, "0.000") & ")"
    Lbl_InfoTri.Text = Lbl_InfoTri.Text & vbLf & "  " & "Noeud " & n2 & " (" & Format(x2 / unityfactor, "0.000") & " ; " & Format(y2 / unityfactor, "0.000") & ")"
    Lbl_InfoTri.Text = Lbl_InfoTri.Text & vbLf & "  " & "Noeud " & n3 & " (" & Format(x3 / unityfactor, "0.000") & " ; " & Format(y3 / unityfactor, "0.000") & ")"
    Lbl_InfoTri.Text = Lbl_InfoTri.Text & vbLf & "Aire = " & Format(aire / (unityfactor ^ 2), "0.0000") & " cm² ; "
    Lbl_InfoTri.Text = Lbl_InfoTri.Text & vbLf & "ω = " & Format(w / (unityfactor ^ 2), "0.0000") & " cm²"
    Lbl_InfoTri.Visible = True

  End Sub

  Private Sub Img_Plot_MouseUp(sender As Object, e As MouseEventArgs) Handles Img_Plot.MouseUp
    Cursor = Cursors.Default
  End Sub

  Private Sub Img_Plot_MouseWheel(sender As Object, e As MouseEventArgs) Handles Img_Plot.MouseWheel
    ' A standard wheel notch of 120 changes Zoom by 0.12, and the result is kept between
    ' ZOOMWHEELMIN and ZOOMWHEELMAX.
    Zoom = Zoom + e.Delta / 1000
    If Zoom < ZOOMWHEELMIN Then Zoom = ZOOMWHEELMIN
    If Zoom > ZOOMWHEELMAX Then Zoom = ZOOMWHEELMAX
    Img_Plot.Invalidate()
  End Sub

  Private Sub Img_Plot_Paint(sender As Object, e As PaintEventArgs) Handles Img_Plot.Paint

    Dim section As String
    ' The plot is cleared before the draw_ImgPlot check, so a disabled plot stays blank.
    e.Graphics.Clear(sender.backcolor)
    If draw_ImgPlot = False Then Exit Sub
    ' The checkbox states are copied into shared fields on every paint, which Draw_Section then
    ' reads.
    drawcotation = Chk_DessinAvecCotation.Checked
    drawtriangles = CHk_DrawTriangles.Checked
    axesandpoints.drawyiIzi = Chk_RepereInitial.Checked
    axesandpoints.drawyOz = Chk_RepereUtilisateur.Checked
    axesandpoints.drawYGZ = Chk_ReperePrincipal.Checked
    axesandpoints.drawANP = Chk_ANP.Checked
    axesandpoints.drawShearCentre = Chk_CentresGS.Checked
    'La cotation n'est construite que si la requête vient des contôles élémentaires de l'interface.
    'Pour le dessin du Img_ParamSection, la cotation est toujours affichée
    Call Draw_Section(e.Graphics, sender.clientrectangle.width, sender.clientrectangle.height, sender.backcolor,
                        MyParAff, ShiftX, ShiftY, Zoom, selection, cotation, contour,
                        mesh, drawcotation, drawtriangles, axesandpoints, True)
    If ZoomRect.exist Then Call Draw_ZoomRectangle(e.Graphics, ZoomRect)
    section = Grid_Properties.Item(Col_PropVal.Index, 0).Value
    ' The Tag records which Grid_Sections column was selected at the last paint.
    Img_Plot.Tag = Grid_Sections.SelectedCells(0).ColumnIndex

  End Sub

  '
  '  PUBLIC SUBROUTINES
  '
  Public Sub Draw_Section(ByRef MyGr As Graphics,
                        ByVal sWI As Single, ByVal sHI As Single, backcolor As Color, ByRef MyParAff As STR_PLOT,
                        ByVal ShiftX As Double, ByVal ShiftY As Double, ByVal Zoom As Double,
                        ByRef rect As STR_RECTANGLEF, ByRef cotation As STR_COTATION, ByRef contour As STR_CONTOUR,
                        ByRef mesh As STR_MESH,
                        ByRef drawcotation As Boolean, ByRef drawtriangles As Boolean,
                        ByRef axesandpoints As STR_AXESANDPOINTS, ByRef ajustParAff As Boolean)

    ' A CRed of 0 means the display parameters have never been computed, so GetMyParAff derives
    ' them from the selection rectangle before the first pass.
    If MyParAff.CRed = 0 Then
      Call GetMyParAff(MyGr, sWI, sHI, ShiftX, ShiftY, Zoom, rect, Nothing, MyParAff)
    End If
    Dim ratio_saved As Double
    ' Each pass rebuilds layer 1 and draws it. If Draw_Drawing changed CRed and ajustParAff is
    ' set, the surface is cleared and redrawn at the new scale. The loop stops as soon as CRed
    ' comes back unchanged.
    Do
      ratio_saved = MyParAff.CRed
      ' Layer 1 is reset on every pass so that converted items do not pile up across passes.
      Call Initialize_DrawingLayer(mydrawing.layers(1))
      If drawcotation = True Then
        Call Convert_Cotation(MyGr, MyParAff, cotation, mydrawing.layers(1))
      End If
      Call Convert_Contour_Polygons(MyGr, contour, mydrawing.layers(1))
      Dim brushtable() As System.Drawing.SolidBrush = Nothing
      ' The sectorial-coordinate colouring is recomputed only while CheckBox1 has focus. When it
      ' is checked, dessinW's brushes become the triangle fills. When it is unchecked and the
      ' layer has at least 3 polygons, the fills are dropped and the layer keeps only polygons 0
      ' and 1.
      If CheckBox1.Focused = True Then    ' Visualisation de l'ordonnée sectorielle
        If CheckBox1.Checked = True Then
          dessinW(mesh, mydrawing.layers(1), brushtable, Nothing)
          TriFillBrush = brushtable.Clone
          TriFillBrush(0) = TriFillBrush(1)
        Else
          dessinW(mesh, mydrawing.layers(1), brushtable, Nothing)
          If mydrawing.layers(1).polygons.Length >= 3 Then
            TriFillBrush = Nothing
            ReDim Preserve mydrawing.layers(1).polygons(1)
          End If
        End If
      End If
      Call Convert_TrianglesPleins_Polygons(MyGr, mesh, mydrawing.layers(1), TriFillBrush)    ' Coloration des triangles
      If drawtriangles = True Then
        Call Convert_Mesh(MyGr, mesh, mydrawing.layers(1))
      End If
      Call Convert_AxesAndPoints(contour, yU, zU, alphaU,
                                 MyGr, section, axesandpoints, mydrawing.layers(1), mesh)    ' Conversion des axes et des points en polygons exprimés dans le repère utilisateur
      Call Draw_Drawing(MyGr, sWI, sHI, MyParAff, ShiftX, ShiftY, Zoom, selection, mydrawing)
      If (MyParAff.CRed <> ratio_saved) And ajustParAff Then
        MyGr.Clear(backcolor)
      Else
        Exit Do
      End If
    Loop

  End Sub

  Public Sub Draw_Contour(ByRef contour As STR_CONTOUR)

    Dim factor As Double
    Dim distance As Double
    Dim itrcote As Integer

    ' The mesh is reset and gets only the contour's nodes and segments, with no triangles.
    mesh = Nothing
    mesh.nodes.nbnodes = contour.nodes.nbnodes
    mesh.nodes = contour.nodes
    mesh.segments = contour.segments
    RectangleExinscritL(mesh, selection)
    Dim dataunit As String = Lst_DataUnits.Text
    ' The factor converts values from the contour's unit to the data unit: 10 from cm to mm, 0.1
    ' from mm to cm.
    If dataunit = contour.unit Then
      factor = 1
    ElseIf dataunit = "mm" And contour.unit = "cm" Then
      factor = 10
    ElseIf dataunit = "cm" And contour.unit = "mm" Then
      factor = 0.1
    End If
    ' Default dimensions are created only when none exist. The width is placed below the bounding
    ' box at distance / COTATIONRAPSPACE, and the height to its right at distance / 12, where
    ' distance is the larger side.
    If cotation.nbcotes = 0 Then
      ' Pre-dessin de la contour et de ses cotes
      distance = Math.Max(selection.x2 - selection.x1, selection.y2 - selection.y1)
      cotation.nbcotes = 2
      ' ReDim to 2 gives indices 0 to 2; the dimensions use 1 and 2.
      ReDim cotation.cotes(cotation.nbcotes)

      itrcote = 1
      ' The width is rounded to 2 decimals through Format, then to 3 decimals, then scaled. For
      ' example, 12.3456 becomes 12.35, and with factor 10 the result is 123.5.
      cotation.cotes(itrcote).cotevalue = Format(selection.x2 - selection.x1, "0.00")
      cotation.cotes(itrcote).cotevalue = CInt(1000 * cotation.cotes(itrcote).cotevalue) / 1000 * factor
      cotation.cotes(itrcote).startpoint.X = CSng(selection.x1)
      cotation.cotes(itrcote).startpoint.Y = CSng(selection.y1 - distance / COTATIONRAPSPACE)
      cotation.cotes(itrcote).endpoint.X = CSng(selection.x2)
      cotation.cotes(itrcote).endpoint.Y = cotation.cotes(itrcote).startpoint.Y
      cotation.cotes(itrcote).flechecolor = Color.Red
      cotation.cotes(itrcote).flechestart = True
      cotation.cotes(itrcote).flecheend = True
      cotation.cotes(itrcote).textfont = New Drawing.Font("Arial", CSng(COTATIONFONTSIZE))
      cotation.cotes(itrcote).textlocation = 2
      cotation.cotes(itrcote).textorientation = 0
      cotation.cotes(itrcote).textcolor = Color.Blue

      itrcote = 2
      cotation.cotes(itrcote).cotevalue = Format(selection.y2 - selection.y1, "0.00")
      cotation.cotes(itrcote).cotevalue = CInt(1000 * cotation.cotes(itrcote).cotevalue) / 1000 * factor
      cotation.cotes(itrcote).startpoint.X = CSng(selection.x2 + distance / 12)
      cotation.cotes(itrcote).startpoint.Y = CSng(selection.y1)
      cotation.cotes(itrcote).endpoint.X = cotation.cotes(itrcote).startpoint.X
      cotation.cotes(itrcote).endpoint.Y = CSng(selection.y2)
      cotation.cotes(itrcote).flechecolor = Color.Red
      cotation.cotes(itrcote).flechestart = True
      cotation.cotes(itrcote).flecheend = True
      cotation.cotes(itrcote).textfont = New Drawing.Font("Arial", 8)
      cotation.cotes(itrcote).textlocation = 2
      cotation.cotes(itrcote).textorientation = 1
      cotation.cotes(itrcote).textcolor = Color.Blue

    End If

    ' Resets the view so the new contour fills the plot, then enables painting.
    Zoom = 1.0
    ShiftX = 0.0
    ShiftY = 0.0
    draw_ImgPlot = True
    Img_Plot.Invalidate()

  End Sub

  Private Sub Img_Plot_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles Img_Plot.MouseDoubleClick

    ' A double-click returns to the full extent of the mesh and hides the triangle info.
    RectangleExinscritL(mesh, selection)
    Zoom = 1.0
    ShiftX = 0.0
    ShiftY = 0.0
    Img_Plot.Invalidate()
    Lbl_InfoTri.Visible = False

  End Sub

  Private Sub Img_Plot_MouseMove(sender As Object, e As MouseEventArgs) Handles Img_Plot.MouseMove

    ' These statics remember, between moves, the last button seen, the anchor point of the drag
    ' and the pan offset at the start of the drag.
    Static shiftX0 As Double
    Static shiftY0 As Double
    Static firstbutton As String
    Static mouseX0 As Double, mouseY0 As Double
    If e.Button.ToString = "Right" Then
      ' The first move with a new button only records the anchor; later moves pan by the mouse's
      ' travel from that anchor, added to the offset at the start.
      If firstbutton <> e.Button.ToString Then
        firstbutton = e.Button.ToString
        mouseX0 = e.X
        mouseY0 = e.Y
      Else
        ShiftX = shiftX0 + e.X - mouseX0
        ShiftY = shiftY0 + e.Y - mouseY0
        Img_Plot.Invalidate()
      End If
    ElseIf e.Button.ToString = "Left" Then
      ' Left-drag starts the zoom rectangle as a single point at the cursor and then moves its
      ' second corner as the mouse moves.
      If firstbutton <> e.Button.ToString Then
        ZoomRect.x1 = e.X
        ZoomRect.y1 = e.Y
        ZoomRect.x2 = e.X
        ZoomRect.y2 = e.Y
        firstbutton = e.Button.ToString
      Else
        ZoomRect.x2 = e.X
        ZoomRect.y2 = e.Y
        ZoomRect.exist = True
        Img_Plot.Invalidate()
      End If
    Else
      ' A move with no button pressed saves the current offset as the base for the next pan and
      ' commits any zoom rectangle.
      firstbutton = e.Button.ToString
      shiftX0 = ShiftX
      shiftY0 = ShiftY
      If ZoomRect.exist = True Then
        ' The rectangle is applied only if it is wider than 1/20 of the plot and taller than 1/20
        ' of it; on a 400 × 300 plot that means more than 20 by more than 15 pixels. Smaller
        ' rectangles are discarded.
        If Abs(ZoomRect.x2 - ZoomRect.x1) > (Img_Plot.Width / 20) And Abs(ZoomRect.y2 - ZoomRect.y1) > (Img_Plot.Height / 20) Then
          ' Min and Max put the corners back in order after xLocal and yLocal map the pixels to
          ' drawing coordinates, because the drag can go in any direction.
          selection.x1 = Min(xLocal(MyParAff, ZoomRect.x1), xLocal(MyParAff, ZoomRect.x2))
          selection.y1 = Min(yLocal(MyParAff, ZoomRect.y1), yLocal(MyParAff, ZoomRect.y2))
          selection.x2 = Max(xLocal(MyParAff, ZoomRect.x1), xLocal(MyParAff, ZoomRect.x2))
          selection.y2 = Max(yLocal(MyParAff, ZoomRect.y1), yLocal(MyParAff, ZoomRect.y2))
          ShiftX = 0.0
          ShiftY = 0.0
          Zoom = 1.0
        End If
        ' Setting ZoomRect to Nothing also clears exist, so later clicks select triangles again.
        ZoomRect = Nothing
        Img_Plot.Invalidate()
      End If
    End If

  End Sub

  Private Sub Frm_Main_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel

    ' Applies the same clamped wheel step as the plot's own handler, but only while survolImgPlot
    ' is set.
    If survolImgPlot = True Then
      Zoom = Zoom + e.Delta / 1000
      If Zoom < ZOOMWHEELMIN Then Zoom = ZOOMWHEELMIN
      If Zoom > ZOOMWHEELMAX Then Zoom = ZOOMWHEELMAX
      Img_Plot.Invalidate()
    End If

  End Sub

  ''' <summary>
  ''' Computes the bounding box of nodes 1 to nbnodes. With no nodes the box is left inverted, with
  ''' x1 = 1e10 and x2 = -1e10.
  ''' </summary>
  Public Sub RectangleExinscritL(ByRef mesh As STR_MESH, ByRef rect As STR_RECTANGLEF)

    Dim itrnode As Integer
    Dim xmax As Double
    Dim xmin As Double
    Dim ymax As Double
    Dim ymin As Double

    xmin = 1.0E+10
    xmax = -xmin
    ymin = 1.0E+10
    ymax = -ymin
    For itrnode = 1 To mesh.nodes.nbnodes
      If mesh.nodes.x(itrnode) < xmin Then xmin = mesh.nodes.x(itrnode)
      If mesh.nodes.y(itrnode) < ymin Then ymin = mesh.nodes.y(itrnode)
      If mesh.nodes.x(itrnode) > xmax Then xmax = mesh.nodes.x(itrnode)
      If mesh.nodes.y(itrnode) > ymax Then ymax = mesh.nodes.y(itrnode)
    Next itrnode
    rect.x1 = xmin
    rect.y1 = ymin
    rect.x2 = xmax
    rect.y2 = ymax

  End Sub

  Private Sub Img_ParamSection_Paint(sender As Object, e As PaintEventArgs) Handles Img_ParamSection.Paint

    ' The preview always shows dimensions and never shows the mesh or axes, and it uses its own
    ' contour, mesh and cotation.
    e.Graphics.Clear(sender.backcolor)
    If draw_ImgParamSection = False Then Exit Sub
    drawcotation = True
    drawtriangles = False
    axesandpoints.drawyiIzi = False
    axesandpoints.drawYGZ = False
    axesandpoints.drawShearCentre = False
    axesandpoints.drawANP = False
    axesandpoints.drawyOz = False
    ' Ses propres paramètres d'affichage : MyParAff reste celui de Img_Plot, que lisent le clic
    ' sur un triangle et le zoom par rectangle.
    Static MyParAffParam As STR_PLOT
    ' MyParAffParam starts with CRed = 0, so the first paint computes it; the preview still shares
    ' Zoom, ShiftX/ShiftY and selection with Img_Plot.
    Call Draw_Section(e.Graphics, sender.clientrectangle.width, sender.clientrectangle.height, sender.backcolor,
                      MyParAffParam, ShiftX, ShiftY, Zoom, selection, cotation_param, contour_param,
                      mesh_param, drawcotation, drawtriangles, axesandpoints, True)

  End Sub

End Class
