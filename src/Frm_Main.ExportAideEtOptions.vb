' Handles the main form's Excel export, help windows, option menus, the alpha angle input and
' picking a mesh triangle under the mouse. The export copies the mesh triangle count, the user
' frame inputs and every cell of Grid_Properties into a new visible Excel worksheet. Density items
' set the shared LEVEL and rerun the dimensions handler, while the alpha box validates the angle,
' stores it in radians in alphaU and refreshes the grid and plot. PointedTriangle finds the
' triangle under a mouse position through PointInsideTriangle, and dessinW builds one fill brush
' per triangle from its w value using MaxVal and MinVal.
Imports System.Math
Imports System.Drawing.Graphics

Imports System.Runtime.InteropServices


Imports SectionProperties
Imports PropSection.Mod_Graphics

Imports PropSection.Modumeric


Imports PropSection.Modphysics


Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes a header block and then the whole property grid, cell by cell, into the first
    ''' worksheet of a new workbook, starting at row 2, column B.
    ''' </summary>
    Private Sub Menu_ExportProprietes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_ExportProprietes.Click
        Dim xl As Microsoft.Office.Interop.Excel.Application
        Dim wb As Microsoft.Office.Interop.Excel.Workbook
        Dim ws As Microsoft.Office.Interop.Excel.Worksheet
        Dim row As Integer
        Dim col As Integer
        Dim NbRows As Integer
        Dim NbCols As Integer
        Dim val As String

        ' Only the first value cell is tested: if it is empty, nothing has been calculated yet and
        ' no Excel instance is started.
        If Grid_Properties.Item(Col_PropVal.Index, 0).Value = String.Empty Then
            MsgBox("Aucune propriété à exporter", , APPTITLE)
            Exit Sub
        End If
        NbRows = Grid_Properties.Rows.Count
        NbCols = Grid_Properties.Columns.Count

        xl = New Microsoft.Office.Interop.Excel.Application
        ' Excel is made visible at once and left open, so the user gets the sheet directly and the
        ' workbook is never saved here.
        xl.Visible = True
        wb = xl.Workbooks.Add(1)
        ws = wb.Worksheets(1)

        Dim RowBeg As Integer = 2
        Dim ColBeg As Integer = 2
        Dim OffSetRows As Integer
        With ws
            ' Screen updating is off while the cells are filled and turned back on at the end of
            ' the With block.
            .Application.ScreenUpdating = False
            .Cells(RowBeg, ColBeg).value = "PROPRIETES DE SECTION"
            .Cells(RowBeg, ColBeg).Font.Bold = True
            OffSetRows = OffSetRows + 1
            OffSetRows = OffSetRows + 1
            ' col has not been assigned yet and is still zero, so the header labels go in column B
            ' and their values two columns to the right, in column D.
            .Cells(RowBeg + OffSetRows, ColBeg + col).value = "Nombre de triangles du maillage"
            .Cells(RowBeg + OffSetRows, ColBeg + col + 2).value = NDC_nbtriangles

            OffSetRows = OffSetRows + 1
            OffSetRows = OffSetRows + 1
            ' Trace of the offsets: the title is on row 2, the triangle count on row 4, then yO,
            ' zO and alpha on rows 6, 7 and 8.
            .Cells(RowBeg + OffSetRows, ColBeg + col).value = "Repère utilisateur yOz / yiIzi"
            .Cells(RowBeg + OffSetRows, ColBeg + col + 1).value = "yO"
            .Cells(RowBeg + OffSetRows, ColBeg + col + 2).value = CType(Txt_yU.Text, Single)
            .Cells(RowBeg + OffSetRows, ColBeg + col + 3).value = Lbl_UnityU.Text
            OffSetRows = OffSetRows + 1
            .Cells(RowBeg + OffSetRows, ColBeg + col + 1).value = "zO"
            .Cells(RowBeg + OffSetRows, ColBeg + col + 2).value = CType(Txt_zU.Text, Single)
            .Cells(RowBeg + OffSetRows, ColBeg + col + 3).value = Lbl_UnitzU.Text
            OffSetRows = OffSetRows + 1
            .Cells(RowBeg + OffSetRows, ColBeg + col + 1).value = "alpha"
            .Cells(RowBeg + OffSetRows, ColBeg + col + 2).value = CType(Txt_AlphaU.Text, Single)
            .Cells(RowBeg + OffSetRows, ColBeg + col + 3).value = "°"

            OffSetRows = OffSetRows + 1
            ' Each grid row first adds one to the offset, so grid row 1 lands on sheet row 10,
            ' leaving row 9 blank; grid column c goes to sheet column ColBeg + c - 1, so grid
            ' column 1 is column B.
            For row = 1 To NbRows
                OffSetRows = OffSetRows + 1
                For col = 1 To NbCols
                    val = Trim(CStr(Grid_Properties(col - 1, row - 1).Value))
                    ' Numeric text is written as a Single so Excel stores a number rather than
                    ' text.
                    If IsNumeric(val) Then
                        .Cells(RowBeg + OffSetRows, ColBeg + col - 1).value = CType(val, Single)
                    ElseIf Mid(val, 1, 4) = "Prop" Or Mid(val, 1, 4) = "Dans" Then
                        With .Range(.Cells(RowBeg + OffSetRows, ColBeg + col - 1), .Cells(RowBeg + OffSetRows, ColBeg + col + 2))
                            .Font.Bold = True
                            .Interior.Color = 14540253
                        End With
                        .Cells(RowBeg + OffSetRows, ColBeg + col - 1).value = val
                    Else
                        .Cells(RowBeg + OffSetRows, ColBeg + col - 1).value = val
                    End If
                Next
            Next

            ' Only the columns that received grid data are auto-fitted, after all values are in
            ' place.
            For col = 1 To NbCols
                .Columns(ColBeg + col - 1).AutoFit()
            Next col
            .Application.ScreenUpdating = True
        End With
    End Sub

    Private Sub Btn_Help_Properties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Help_Properties.Click
        Frm_Help_Proprietes.Show()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Frm_Help_Informations.Show()
    End Sub

    Private Sub Btn_Help_Chemin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Help_Chemin.Click
        Frm_Help_ContourChemin.Show()
    End Sub

    Private Sub Menu_Densité1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Densité1.Click
        ' The other items are unchecked and the clicked item is checked. Clicking any
        ' item therefore leaves it the only one checked.
        Menu_Densité2.Checked = False
        Menu_Densité3.Checked = False
        Menu_Densité4.Checked = False
        ' LEVEL is set before the dimensions handler runs, and that handler is called directly
        ' with Nothing for both sender and arguments.
        Menu_Densité1.Checked = True
        LEVEL = 1
        Btn_OKDimensions_Click(Nothing, Nothing)
    End Sub

    Private Sub Menu_Densité2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Densité2.Click
        Menu_Densité1.Checked = False
        Menu_Densité3.Checked = False
        Menu_Densité4.Checked = False
        Menu_Densité2.Checked = True
        LEVEL = 2
        Btn_OKDimensions_Click(Nothing, Nothing)
    End Sub

    Private Sub Menu_Densité3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Densité3.Click
        Menu_Densité1.Checked = False
        Menu_Densité2.Checked = False
        Menu_Densité4.Checked = False
        Menu_Densité3.Checked = True
        LEVEL = 3
        Btn_OKDimensions_Click(Nothing, Nothing)
    End Sub

    Private Sub Menu_Densité4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Densité4.Click
        Menu_Densité1.Checked = False
        Menu_Densité2.Checked = False
        Menu_Densité3.Checked = False
        Menu_Densité4.Checked = True
        LEVEL = 4
        Btn_OKDimensions_Click(Nothing, Nothing)
    End Sub

    Private Sub Menu_About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_About.Click
        Frm_About.Show()
    End Sub


    Private Sub BarreDeMenus_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles BarreDeMenus.ItemClicked

    End Sub

    Private Sub Cdr_SectionParametree_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cdr_SectionParametree.Enter

    End Sub

    Private Sub Menu_LangF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_LangF.Click
    End Sub

    Private Sub Menu_NewVersionAuto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_NewVersionAuto.Click
        ' The item works as a toggle: its check state is flipped and the message reports the new
        ' state.
        If Menu_NewVersionAuto.Checked Then
            Menu_NewVersionAuto.Checked = False
            MsgBox("Pas de contrôle de version à l'ouverture de l'application", , APPTITLE)
        Else
            Menu_NewVersionAuto.Checked = True
            MsgBox("Contrôle automatique de version à l'ouverture de l'application", , APPTITLE)
        End If
    End Sub

    Private Sub Menu_NewVersionNow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Menu_NewVersionNow.Click
        Cursor = Cursors.WaitCursor
        ' Runs the version check on demand, whatever the automatic option says, with the wait
        ' cursor shown during the call.
        ControlVersionInternet(Dossiers.configuration, True)
        Cursor = Cursors.Default
    End Sub

    Private Sub Frm_Main_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' ctrlversiondone is set on every move, so the automatic check can run only on the first
        ' mouse move over the form; ticking the option later does not start it.
        If Not ctrlversiondone And Menu_NewVersionAuto.Checked Then
            Cursor = Cursors.WaitCursor
            ControlVersionInternet(Dossiers.configuration, True)
            Cursor = Cursors.Default
        End If
        ctrlversiondone = True
    End Sub

    Private Sub Txt_AlphaU_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt_AlphaU.Leave
        ' Any runtime error jumps to MG at the end of the method, which skips the remaining steps
        ' without any message.
        On Error GoTo MG
        Dim ChkValue As Integer
        Dim value As Double
        Dim valmin As Double = -180
        Dim valmax As Double = 180
        ErrorProvider.SetError(sender, String.Empty)

        ' The value must lie between -180 and 180. A return of 0 means the text was accepted and
        ' parsed into value; any other code is passed to ErrorTextBox to show the message.
        ChkValue = CheckValueTextBox(sender.Text, True, True, valmin, True, True, valmax, 1, False, value)

        Select Case ChkValue
            Case 0
                alphaU = value
                ' A value within 1e-5 relative of ±90 is nudged by the factor 0.999999, so that
                ' alphaU is never exactly ±90 degrees; for example, 90 becomes 89.99991.
                If Abs(Abs(alphaU) / 90 - 1) < 0.00001 Then
                    alphaU = 0.999999 * alphaU
                End If
                ' An empty Tag marks this box as valid, and "X" marks it as in error. The buttons
                ' are enabled again only when ErrorCount reports no errors left.
                sender.Tag = String.Empty
                If ErrorCount() = 0 Then
                    Btn_CalculateProperties.Enabled = True
                    Lst_DataUnits.Enabled = True
                End If
            Case Else
                ErrorTextBox(sender, ChkValue, ErrorProvider, True, True, valmin, True, True, valmax, enu_UnitTypes.AngleDeg, "α", "Entrer une valeur numérique correcte", "Entrer une valeur numérique correcte", "Valeur hors limites", "Entrer un nombre entier")
                sender.Tag = "X"
                Btn_CalculateProperties.Enabled = False
                Lst_DataUnits.Enabled = False
                Exit Sub
        End Select
        ' alphaU is stored in radians from here on; for example, 45 degrees becomes about 0.7854.
        alphaU = alphaU * PI / 180
        ' If properties were already shown, they are recomputed with the new angle and drawn in
        ' brown, and the overlay options are unticked and disabled.
        If Trim(CStr(Grid_Properties.Item(Col_PropVal.Index, 0).Value)) <> "" Then
            Grid_Properties.DefaultCellStyle.ForeColor = Color.Brown
            FillValues_Grid_Properties(section)
            CHk_DrawTriangles.Checked = False
            CHk_DrawTriangles.Enabled = False
            Chk_CentresGS.Checked = False
            Chk_CentresGS.Enabled = False
            Chk_ANP.Checked = False
            Chk_ANP.Enabled = False
            Chk_ReperePrincipal.Checked = False
            Chk_ReperePrincipal.Enabled = False
        End If
        draw_ImgPlot = True
        Img_Plot.Invalidate()
        Return
MG:
    End Sub

    Private Sub Grid_Dimensions_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Grid_Dimensions.KeyPress
        If e.KeyChar = Convert.ToChar(13) Then  'Chr(13) correspond à <Enter>
            Btn_OKDimensions.Select()
        End If
    End Sub

    ''' <summary>
    ''' Converts the mouse pixel position to local plot coordinates and searches the triangles in
    ''' order. It returns the 1-based index of the first triangle containing the point, or 0 if
    ''' there is none.
    ''' </summary>
    Public Function PointedTriangle(ByRef mesh As STR_MESH, ByRef ParAff As STR_PLOT, ByRef xmouse As Integer, ByRef ymouse As Integer) As Integer

        Dim P1, P2, P3, M As STR_POINT
        M.X = xLocal(ParAff, xmouse)
        M.Y = yLocal(ParAff, ymouse)
        Dim it As Integer

        For it = 1 To mesh.triangles.nbtriangles
            P1.X = mesh.nodes.x(mesh.triangles.vertices(it, 1))
            P1.Y = mesh.nodes.y(mesh.triangles.vertices(it, 1))
            P2.X = mesh.nodes.x(mesh.triangles.vertices(it, 2))
            P2.Y = mesh.nodes.y(mesh.triangles.vertices(it, 2))
            P3.X = mesh.nodes.x(mesh.triangles.vertices(it, 3))
            P3.Y = mesh.nodes.y(mesh.triangles.vertices(it, 3))
            If PointInsideTriangle(P1, P2, P3, M) Then Exit For
        Next

        ' When no triangle matches, the loop ends with it equal to nbtriangles + 1, and an empty
        ' mesh leaves it at 1; both cases return 0.
        If it <= mesh.triangles.nbtriangles Then Return it
        Return 0

    End Function

    ''' <summary>
    ''' Each sign is that of a cross product, which tells on which side of an edge M lies. Example:
    ''' A(0,0), B(1,0), C(0,1), M(0.2,0.2) gives 0.2, 0.6 and 0.2, all positive, so M is inside.
    ''' </summary>
    Public Function PointInsideTriangle(ByRef A As STR_Point, ByRef B As STR_Point, ByRef C As STR_Point, ByRef M As STR_Point) As Boolean
        Dim S1, S2, S3 As Integer
        S1 = Sign((A.x - M.x) * (B.y - M.y) - (A.y - M.y) * (B.x - M.x))
        S2 = Sign((B.x - M.x) * (C.y - M.y) - (B.y - M.y) * (C.x - M.x))
        S3 = Sign((C.x - M.x) * (A.y - M.y) - (C.y - M.y) * (A.x - M.x))

        ' Equal signs accept either winding order. A point exactly on one edge gives a sign of 0
        ' that differs from the other two, so it counts as outside.
        Return S1 = S2 And S2 = S3
    End Function


    Private Sub Grid_Properties_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles Grid_Properties.Scroll
        Grid_Properties.Invalidate()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        draw_ImgPlot = True
        Img_Plot.Invalidate()
    End Sub

    Private Sub dessinW(ByRef mesh As STR_MESH, ByRef mydrawinglayer As STR_LAYER, ByRef trifillbrush() As SolidBrush, Optional ByRef MyGr As Graphics = Nothing)
        Dim Ck, Cv, Cb As Double
        Dim C As Color
        C = Color.FromArgb(0, 0, 100)

        ' With no triangles the brush array is left as the caller passed it.
        If mesh.triangles.nbtriangles = 0 Then
            Exit Sub
        End If

        ' The array is ByRef and is replaced with nbtriangles + 1 entries: entry 0 gets a fixed
        ' dark brush, and entry i gets the brush for triangle i.
        ReDim trifillbrush(mesh.triangles.nbtriangles)

        trifillbrush(0) = New SolidBrush(Color.FromArgb(255, 1, 1, 1))

        Dim trifillpen As Pen = New Pen(Color.Black, 1)
        Dim p As Integer = mydrawinglayer.polygons.GetUpperBound(0)
        Dim mypolygon As STR_POLYGON
        ReDim mypolygon.points(3)

        mypolygon.filled = True
        mypolygon.borderpen = trifillpen
        mypolygon.bordered = True

        Dim wmax As Double = MaxVal(mesh.triangles.w)
        Dim wmin As Double = MinVal(mesh.triangles.w)

        For i As Integer = 1 To mesh.triangles.nbtriangles
            ' Half of w's normalised position sets red and blue: the lowest w gives red 255 and
            ' blue 0, the highest gives 127.5 for both, rounded to 128 when the Doubles are
            ' converted to Integer.
            Ck = 255 - (mesh.triangles.w(i) - wmin) / 2 / (wmax - wmin) * 255
            Cb = (mesh.triangles.w(i) - wmin) / 2 / (wmax - wmin) * 255
            trifillbrush(i) = New SolidBrush(Color.FromArgb(250, Ck, 250, Cb))

        Next
    End Sub

    ''' <summary>
    ''' Treats the array as 1-based and ignores element 0. An array of length 0 or 1 gives 0; for
    ''' example, {x, 3, 7, 5} gives 7.
    ''' </summary>
    Private Function MaxVal(ByRef array() As Double) As Double
        Dim i As Integer
        MaxVal = If(array.Length > 1, array(1), 0)
        For i = 1 To array.Length - 1
            If array(i) > MaxVal Then
                MaxVal = array(i)
            End If
        Next
    End Function

    Private Function MinVal(ByRef array() As Double) As Double
        Dim i As Integer
        MinVal = If(array.Length > 1, array(1), 0)
        For i = 1 To array.Length - 1
            If array(i) < MinVal Then
                MinVal = array(i)
            End If
        Next
    End Function

    Private Sub Menu_ParamCalcul_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_ParamCalcul.Click

    End Sub

End Class
