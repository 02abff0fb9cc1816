' Edits the path table of the form through the keyboard and draws the path in a picture box, where
' the mouse selects steps, pans and zooms. Grid key handlers move the cursor only onto white cells
' and keep branch targets in column 3 consistent when rows are inserted or removed. Changes end in
' BuildAndDraw_Chemin, which reaches Draw_Chemin; that sets the view box and invalidates
' Img_Chemin so Img_Chemin_Paint redraws. The shared flag jumpchange is set around programmatic
' cell writes, and CellEndEdit is set around the Mono row add, so that other handlers ignore those
' changes.
Imports System.Object
Imports System.Math
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Color
Imports System.ComponentModel
Imports SectionProperties

Partial Public Class Frm_ContourChemin
    Inherits System.Windows.Forms.Form


    Private Sub Grid_ContourChemin_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Grid_ContourChemin.KeyDown
        Dim row As Int16, col As Int16, msg As String, K As String, selectedindex As Integer, lastcol As Boolean
        Dim selectedaction As Integer, pointercount As Integer, jj As Integer, j As Integer

        K = CStr(e.KeyCode)

        col = Grid_ContourChemin.CurrentCell.ColumnIndex
        row = Grid_ContourChemin.CurrentCell.RowIndex

        ' VB evaluates And before Or, so the handler quits for any key other than Enter (13), Tab
        ' (9) or Delete (46), and for any key pressed with Shift held.
        If (K <> 13) And (K <> 9) And (K <> 46) Or e.Shift Then Exit Sub

        'Mode édition par liste déroulante
        If col = 1 And K = 13 Then
            ' Enter on the action column opens the drop-down list instead of moving on;
            ' suppressing the key stops the grid from also moving to the next row.
            Lst_Actions.Visible = True
            Lst_Actions.Select()
            e.SuppressKeyPress = True
            Exit Sub
        End If

        ' Counts the rows the user selected for deletion.
        selectedaction = Grid_ContourChemin.SelectedRows.Count

        If K = 46 And selectedaction > 0 Then

            ' Deletion is refused when an unselected "Pointeur" row refers to a selected row.
            ' Column 3 holds a 1-based action number, so it is compared with Index + 1: if row
            ' index 4 holds 3 and row index 2 is selected, the message names action 3 pointed to
            ' by action 5. Ticking Chk_DesactiverTraitement skips this check.
            If Chk_DesactiverTraitement.Checked = False Then
                For j = 0 To Grid_ContourChemin.Rows.Count - 1

                    If Not Grid_ContourChemin.Rows.Item(j).Selected Then

                        msg = Grid_ContourChemin(2, j).Value
                        If InStr(msg, "Pointeur") > 0 Then

                            pointercount = Val(Grid_ContourChemin(3, j).Value)

                            For jj = 0 To selectedaction - 1
                                selectedindex = Grid_ContourChemin.SelectedRows.Item(jj).Index + 1
                                If pointercount = selectedindex Then
                                    MsgBox("Suppression Action n°" & CStr(pointercount) & " impossible car pointée par Action n°" & CStr(j + 1), MsgBoxStyle.OkOnly, APPTITLE)
                                    e.SuppressKeyPress = True
                                    Exit Sub
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        End If

        ' Enter and Tab go through the same routine; lastcol comes back from it but is not read
        ' here.
        If K = 13 Then
            TraiterLocalisationCurseur_OnKey13(row, col, lastcol)
            e.SuppressKeyPress = True

        ElseIf K = 9 Then
            TraiterLocalisationCurseur_OnKey13(row, col, lastcol)
            e.SuppressKeyPress = True
        End If

    End Sub

    ''' <summary>
    ''' Moves the cursor to the next white cell of the row, or wraps to the next row, by sending
    ''' arrow keys rather than setting CurrentCell. Nothing happens when col is already the last
    ''' column.
    ''' </summary>
    Public Sub TraiterLocalisationCurseur_OnKey13(row As Integer, col As Integer, ByRef lastcol As Boolean)
        Dim m As Integer, startcol As Integer

        If col >= Grid_ContourChemin.Columns.Count - 1 Then
            Exit Sub
        End If

        ' Assigning 0 to the Boolean sets it to False.
        lastcol = 0

        m = 0
        startcol = col
        col = col + 1
        ' Counts the non-white columns skipped. From col 1 with columns 2 and 3 grey and column 4
        ' white, the loop stops at 4 with m = 2, and RIGHT 3 lands on column 4.
        Do While Grid_ContourChemin(col, row).Style.BackColor <> Color.White
            col = col + 1
            If col > Grid_ContourChemin.Columns.Count - 1 Then
                Exit Do
            End If
            m = m + 1
        Loop

        ' The wrap happens only when the scan stops exactly on the last column index. DOWN keeps
        ' column startcol, and LEFT startcol-1 then brings the cursor back to column 1.
        If col = Grid_ContourChemin.Columns.Count - 1 Then
            SendKeys.Send("{DOWN}" & "{LEFT " & CStr(startcol - 1) & "}")
            lastcol = True
        Else
            SendKeys.Send("{RIGHT " & CStr(m + 1) & "}")
        End If

    End Sub

    ''' <summary>
    ''' Double-clicking a row header inserts an empty row below it. The numbering in column 0 is
    ''' then rebuilt from 1.
    ''' </summary>
    Private Sub Grid_ContourChemin_RowHeaderMouseDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Grid_ContourChemin.RowHeaderMouseDoubleClick
        Dim j As Int32, i As Int32

        Grid_ContourChemin.Rows.Insert(e.RowIndex + 1, 1)
        For j = 0 To Grid_ContourChemin.Rows.Count - 1
            jumpchange = True
            Grid_ContourChemin(0, j).Value = j + 1
            jumpchange = False
        Next

        ' Branch targets above the new position shift up by one. After inserting below row index
        ' 2, the new row is action 4, so a target of 4 or more gains 1 and a target of 3 or less
        ' is unchanged.
        For j = 0 To Grid_ContourChemin.Rows.Count - 1

            'Récupération du numéro d'action SI branchement pour décalage
            If Grid_ContourChemin(1, j).Value = CheminAction(Enu_CheminAction.Branchement_départ) _
                Or Grid_ContourChemin(1, j).Value = CheminAction(Enu_CheminAction.Branchement_arrivée) Then
                i = CInt(Grid_ContourChemin(3, j).Value)
                If Grid_ContourChemin(3, j).Value > e.RowIndex + 1 Then
                    jumpchange = True
                    Grid_ContourChemin(3, j).Value = Grid_ContourChemin(3, j).Value + 1
                    jumpchange = False
                End If
            End If
        Next

        BuildAndDraw_Chemin()

    End Sub

    ''' <summary>
    ''' The first row is left alone. For any other row, only the row at e.RowIndex is numbered and
    ''' has columns 3, 6 and 9 locked, whatever e.RowCount is.
    ''' </summary>
    Private Sub Grid_ContourChemin_RowsAdded(sender As Object, e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles Grid_ContourChemin.RowsAdded

        If e.RowIndex > 0 Then
            jumpchange = True
            Grid_ContourChemin(0, e.RowIndex).Value = e.RowIndex + 1
            jumpchange = False
            Grid_ContourChemin(3, e.RowIndex).ReadOnly = True
            Grid_ContourChemin(6, e.RowIndex).ReadOnly = True
            Grid_ContourChemin(9, e.RowIndex).ReadOnly = True

        End If


    End Sub

    ''' <summary>
    ''' Ignored while the Mono workaround in Lst_Actions_SelectedValueChanged adds a row.
    ''' </summary>
    Private Sub Grid_ContourChemin_RowsRemoved(sender As Object, e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles Grid_ContourChemin.RowsRemoved

        Dim countrowselected As Integer, j As Integer, i As Integer

        If CellEndEdit Then Exit Sub

        countrowselected = Grid_ContourChemin.SelectedRows.Count

        For j = 0 To Grid_ContourChemin.Rows.Count - 1
            jumpchange = True
            Grid_ContourChemin(0, j).Value = j + 1
            jumpchange = False
        Next

        For j = 0 To Grid_ContourChemin.Rows.Count - 1
            If Grid_ContourChemin(1, j).Value = CheminAction(Enu_CheminAction.Branchement_départ) _
              Or Grid_ContourChemin(1, j).Value = CheminAction(Enu_CheminAction.Branchement_arrivée) Then
                ' e.RowIndex is 0-based and the targets are 1-based. Removing row index 2 (action
                ' 3) therefore lowers every target of 3 or more by one, so old action 4 becomes 3.
                If Grid_ContourChemin(3, j).Value > e.RowIndex Then
                    jumpchange = True
                    Grid_ContourChemin(3, j).Value = Grid_ContourChemin(3, j).Value - 1
                    jumpchange = False
                End If
            End If
        Next

        ' The redraw waits until the selected-row count reaches the expected value. That value is
        ' 0, or 1 when every remaining row is selected.
        If Grid_ContourChemin.Rows.Count = countrowselected Then
            i = 1
        Else
            i = 0
        End If

        If countrowselected = i Then
            jumpchange = False

            BuildAndDraw_Chemin()
        End If

    End Sub

    ''' <summary>
    ''' Enter or Right closes the choice and returns focus to the grid, two cells to the right. Up
    ''' and Down fall through to the list's own navigation, and every other key is swallowed.
    ''' </summary>
    Private Sub Lst_Actions_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Lst_Actions.KeyDown

        Dim row As Int16, col As Int16, K As String
        K = CStr(e.KeyCode)
        col = Grid_ContourChemin.CurrentCell.ColumnIndex
        row = Grid_ContourChemin.CurrentCell.RowIndex

        Select Case K
            Case 13, 39
                e.SuppressKeyPress = True
                Grid_ContourChemin.Select()
                SendKeys.Send("{RIGHT 2}")
            Case 38
                Exit Sub
            Case 40
                Exit Sub
            Case Else
                e.SuppressKeyPress = True
        End Select

    End Sub

    ''' <summary>
    ''' Writes the chosen action into the current grid cell and its code into the last column.
    ''' Programmatic changes are ignored through jumpchange.
    ''' </summary>
    Private Sub Lst_Actions_SelectedValueChanged(sender As Object, e As System.EventArgs) Handles Lst_Actions.SelectedValueChanged

        Dim row As Int16, col As Int16

        If jumpchange Then Exit Sub

        ' From here on, a runtime error skips to the next statement instead of raising.
        On Error Resume Next

        col = Grid_ContourChemin.CurrentCell.ColumnIndex
        row = Grid_ContourChemin.CurrentCell.RowIndex

        If col > 0 Then
            ' Sous Mono, une valeur écrite dans la ligne d'ajout est perdue : la ligne est d'abord ajoutée
            If Grid_ContourChemin.Rows(row).IsNewRow And Type.GetType("Mono.Runtime") IsNot Nothing Then
                ' CellEndEdit keeps RowsRemoved and SelectionChanged quiet while the row is added
                ' and the current cell is restored.
                CellEndEdit = True
                Grid_ContourChemin.Rows.Add()
                Grid_ContourChemin.CurrentCell = Grid_ContourChemin(col, row)
                CellEndEdit = False
            End If

            Grid_ContourChemin(col, row).Value = Lst_Actions.Text

            ' A negative index means the text is not a known action, so the code column gets the
            ' placeholder "XXXX".
            If IndiceEnu_CheminAction(Lst_Actions.Text) >= 0 Then
                Grid_ContourChemin(Grid_ContourChemin.Columns.Count - 1, row).Value = _
                CheminActionCode(IndiceEnu_CheminAction(Lst_Actions.Text))
            Else
                Grid_ContourChemin(Grid_ContourChemin.Columns.Count - 1, row).Value = "XXXX"
            End If

        End If

    End Sub

    Private Sub Grid_ContourChemin_Scroll(sender As Object, e As System.Windows.Forms.ScrollEventArgs) Handles Grid_ContourChemin.Scroll
        ' Scrolling hides the drop-down list.
        Lst_Actions.Visible = False
    End Sub

    Private Sub Grid_ContourChemin_SelectionChanged(sender As Object, e As System.EventArgs) Handles Grid_ContourChemin.SelectionChanged
        ' Selection changes are passed on as a cell click, except during the Mono row add or while
        ' the list has focus, where the click would interfere with the edit in progress.
        If CellEndEdit = True Then Exit Sub
        If Lst_Actions.Focused Then Exit Sub
        Grid_ContourChemin_CellClick(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Hit-tests the click against each drawn point (1-based). Point m maps to grid row m - 1,
    ''' which becomes current before the path is rebuilt with etapechanged = m.
    ''' </summary>
    Private Sub Img_Chemin_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Img_Chemin.MouseClick
        Dim m As Integer
        Dim distX2 As Double, distX1 As Double, distY2 As Double, distY1 As Double
        Dim decal As Int16, distX As Double, distY As Double, pointdiameter As Double

        For m = 1 To PointsWithTexts.nbpoints

            distX = xEcran(MyParAff, PointsWithTexts.xC(m))
            distY = yEcran(MyParAff, PointsWithTexts.yC(m))
            pointdiameter = PointsWithTexts.pointdiameter(m)

            distX1 = e.X - distX - pointdiameter
            distX2 = e.X - distX + pointdiameter
            distY1 = e.Y - distY - pointdiameter
            distY2 = e.Y - distY + pointdiameter

            ' Both products are negative only when the click lies strictly within pointdiameter of
            ' the centre on each axis, a square test. With the centre at x 100, diameter 5 and a
            ' click at 103, the result is (-2)·8 < 0, a hit. The loop goes on, so overlapping
            ' points each trigger.
            If distX1 * distX2 < 0 And distY1 * distY2 < 0 Then
                Lst_Actions.Visible = False
                decal = Grid_ContourChemin.FirstDisplayedScrollingRowIndex
                jumpchange = True
                Grid_ContourChemin.CurrentCell = Grid_ContourChemin(1, m - 1)
                jumpchange = False
                etapechanged = m
                BuildAndDraw_Chemin()
            End If
        Next m

    End Sub

    ''' <summary>
    ''' A double click restores the full view with no zoom or pan.
    ''' </summary>
    Private Sub Img_Chemin_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Img_Chemin.MouseDoubleClick

        globalview = True
        Zoom = 1
        ShiftX = 0
        ShiftY = 0

        BuildAndDraw_Chemin()

    End Sub

    Private Sub Img_Chemin_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Img_Chemin.MouseDown
        If e.Button.ToString = "Right" Then
            ' The move cursor shows while the right button pans; MouseUp restores it.
            Me.Cursor = Cursors.SizeAll
        End If
    End Sub

    Private Sub Img_Chemin_MouseEnter(sender As Object, e As System.EventArgs) Handles Img_Chemin.MouseEnter
        Img_Chemin.BorderStyle = BorderStyle.Fixed3D
    End Sub

    Private Sub Img_Chemin_MouseLeave(sender As Object, e As System.EventArgs) Handles Img_Chemin.MouseLeave
        Img_Chemin.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub Img_Chemin_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Img_Chemin.MouseMove
        ' Static values keep the drag state between calls. A button release is only seen on the
        ' next move with no button down.
        Static prevB As String
        Static StartX As Double, StartY As Double
        Static prevShiftX As Double, prevShiftY As Double

        If e.Button.ToString = "Right" Then
            If prevB <> e.Button.ToString Then
                prevB = e.Button.ToString
                StartX = e.X
                StartY = e.Y
            Else
                ' The pan is the shift committed at the last release plus the offset from the drag
                ' start.
                ShiftX = prevShiftX + e.X - StartX
                ShiftY = prevShiftY + e.Y - StartY
                globalview = False
                Img_Chemin.Invalidate()
            End If

        ElseIf e.Button.ToString = "Left" Then
            If prevB <> e.Button.ToString Then
                ' The first left-drag move anchors both corners on the pointer.
                ZoomRect.x1 = e.X
                ZoomRect.y1 = e.Y
                ZoomRect.x2 = e.X
                ZoomRect.y2 = e.Y
                prevB = e.Button.ToString
            Else
                ZoomRect.x2 = e.X
                ZoomRect.y2 = e.Y
                ZoomRect.exist = True
                globalview = False
                Img_Chemin.Invalidate()
            End If
        Else    'bouton relaché
            prevB = e.Button.ToString
            ' Commits the pan, so the next drag continues from it.
            prevShiftX = ShiftX
            prevShiftY = ShiftY
            If ZoomRect.exist Then
                ' A box counts only if it exceeds 1/20 of the picture on both axes, such as more
                ' than 20 px on a 400 px wide picture. The corners are converted to model
                ' coordinates and ordered so that x1 ≤ x2 and y1 ≤ y2. A smaller box is just
                ' discarded.
                If (Abs(ZoomRect.x2 - ZoomRect.x1) > Img_Chemin.Width / 20 And _
                    Abs(ZoomRect.y2 - ZoomRect.y1) > Img_Chemin.Height / 20) Then
                    selection.x1 = Min(xLocal(MyParAff, ZoomRect.x1), xLocal(MyParAff, ZoomRect.x2))
                    selection.y1 = Min(yLocal(MyParAff, ZoomRect.y1), yLocal(MyParAff, ZoomRect.y2))
                    selection.x2 = Max(xLocal(MyParAff, ZoomRect.x1), xLocal(MyParAff, ZoomRect.x2))
                    selection.y2 = Max(yLocal(MyParAff, ZoomRect.y1), yLocal(MyParAff, ZoomRect.y2))
                    ShiftX = 0
                    ShiftY = 0
                    Zoom = 1
                End If
                ZoomRect = New STR_RECTANGLEZ
                globalview = False
                Img_Chemin.Invalidate()
            End If
        End If

    End Sub

    Private Sub Img_Chemin_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Img_Chemin.MouseUp
        Me.Cursor = Cursors.Default

    End Sub


    Private Sub Img_Chemin_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Img_Chemin.Paint
        Dim oldCRed As Double
        Dim graphic_section As Graphics
        Dim drawtool As STR_DRAWING
        Dim parameter As STR_AXESANDPOINTS
        Dim pencontour As System.Drawing.Pen, penmoyen As System.Drawing.Pen

        ' Until Draw_Chemin has run, the picture is only cleared.
        If draw_ImgChemin = False Then
            e.Graphics.Clear(sender.backcolor)
            Exit Sub
        End If
        graphic_section = e.Graphics

        drawtool = New STR_DRAWING
        ReDim drawtool.layers(1)
        parameter = New STR_AXESANDPOINTS
        parameter.drawyiIzi = True
        parameter.drawyOz = False
        parameter.drawYGZ = False
        parameter.drawShearCentre = False
        parameter.drawANP = False

        ' The drawing is rebuilt while a pass changes MyParAff.CRed, so that it is redrawn with
        ' the new value. It stops when CRed was 0 or is unchanged.
        Do

            oldCRed = MyParAff.CRed

            Initialize_DrawingLayer(drawtool.layers(1))

            pencontour = New Pen(Color.Black, 1)
            Convert_Contour_BrokenLines(graphic_section, MyParAff, chemin_contour, drawtool.layers(1), pencontour)

            If Grp_SectionMince.Enabled Then
                penmoyen = New Pen(Color.LightGray, 1)
                Convert_Contour_BrokenLines(graphic_section, MyParAff, chemin_lignemoyenne, drawtool.layers(1), penmoyen)

            End If

            If Chk_DisplayPointers.Checked Then
                Convert_Cotation(graphic_section, MyParAff, flechedirection, drawtool.layers(1))
                Convert_PointsWithTexts(graphic_section, PointsWithTexts, drawtool.layers(1))
            End If

            If Chk_DisplayRepere.Checked Then
                Dim v As Integer
                v = drawtool.layers(1).fixreperes.Count
                ' Grows the frame array by one slot and puts the YOZ frame in the last slot.
                ReDim drawtool.layers(1).fixreperes(v)
                drawtool.layers(1).fixreperes(v) = repereYOZ
            End If

            Draw_Drawing(graphic_section, sender.clientrectangle.width, sender.clientrectangle.height, _
                    MyParAff, ShiftX, ShiftY, Zoom, selection, drawtool)

            pencontour.Dispose()
            If penmoyen IsNot Nothing Then
                penmoyen.Dispose()
                penmoyen = Nothing
            End If

            If oldCRed = 0 Or MyParAff.CRed = oldCRed Then Exit Do

            e.Graphics.Clear(sender.backcolor)

        Loop

        ' The zoom box is drawn over the finished drawing.
        If ZoomRect.exist Then Draw_ZoomRectangle(graphic_section, ZoomRect)

    End Sub

    Public Sub Draw_Chemin(ByRef contour As STR_CONTOUR, ByRef alpha As Double)

        ' Builds a mesh from the contour only to measure the extent of the view; contour and alpha
        ' are not read.
        chemin_mesh = New STR_MESH
        chemin_mesh.nodes.nbnodes = chemin_contour.nodes.nbnodes
        chemin_mesh.nodes = chemin_contour.nodes
        chemin_mesh.segments = chemin_contour.segments

        If Chk_DisplayRepere.Checked Then
            ' Adds the origin, where the frame is drawn, so that the frame stays in view. Node
            ' arrays are 1-based and indexed by nbnodes.
            chemin_mesh.nodes.nbnodes += 1
            ReDim Preserve chemin_mesh.nodes.x(chemin_mesh.nodes.nbnodes)
            ReDim Preserve chemin_mesh.nodes.y(chemin_mesh.nodes.nbnodes)
            ReDim Preserve chemin_mesh.nodes.onborder(chemin_mesh.nodes.nbnodes)
            chemin_mesh.nodes.x(chemin_mesh.nodes.nbnodes) = 0
            chemin_mesh.nodes.y(chemin_mesh.nodes.nbnodes) = 0
        End If


        If Chk_DisplayPointers.Checked Then
            ' Adds the end of the direction arrow for the same reason.
            chemin_mesh.nodes.nbnodes += 1
            ReDim Preserve chemin_mesh.nodes.x(chemin_mesh.nodes.nbnodes)
            ReDim Preserve chemin_mesh.nodes.y(chemin_mesh.nodes.nbnodes)
            ReDim Preserve chemin_mesh.nodes.onborder(chemin_mesh.nodes.nbnodes)
            chemin_mesh.nodes.x(chemin_mesh.nodes.nbnodes) = flechedirection.cotes(1).endpoint.X
            chemin_mesh.nodes.y(chemin_mesh.nodes.nbnodes) = flechedirection.cotes(1).endpoint.Y
        End If

        ' Only the global view resets the selection to the bounding box, so a manual zoom or pan
        ' survives a redraw.
        If globalview Then
            RectangleExinscritL(chemin_mesh, selection)
        End If

        chemin_drawing = chemin_contour
        ' Img_Chemin_Paint draws only once this flag is set.
        draw_ImgChemin = True

        Img_Chemin.Invalidate()

    End Sub

    ''' <summary>
    ''' Sets rect to the min and max node coordinates. With nodes (0,0), (5,-2) and (3,4), rect
    ''' becomes x 0 to 5 and y -2 to 4. With no nodes, the ±1e10 start values give an inverted
    ''' rectangle.
    ''' </summary>
    Private Sub RectangleExinscritL(ByRef mesh As STR_MESH, ByRef rect As STR_RECTANGLEF)

        Dim x1 As Double, xx As Double, vv As Double, thex_xl As Double

        x1 = 1.0E+10 : xx = -x1 : vv = x1 : thex_xl = xx
        For i% = 1 To mesh.nodes.nbnodes
            If mesh.nodes.x(i%) < x1 Then x1 = mesh.nodes.x(i%)
            If mesh.nodes.y(i%) < vv Then vv = mesh.nodes.y(i%)
            If mesh.nodes.x(i%) > xx Then xx = mesh.nodes.x(i%)
            If mesh.nodes.y(i%) > thex_xl Then thex_xl = mesh.nodes.y(i%)
        Next i%

        rect.x1 = x1 : rect.y1 = vv : rect.x2 = xx : rect.y2 = thex_xl


    End Sub


End Class
