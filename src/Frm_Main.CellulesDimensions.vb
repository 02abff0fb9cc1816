' Builds the geometry and dimension list for three parameterised sections (hollow polygon, sigma
' and Z) and handles editing of the dimensions grid. Each Build_ routine takes either fixed
' default sizes or the values in column 1 of Grid_Dimensions, scaled to internal units by coefdim.
' It passes them to a Mod_SectionsParametrees routine that fills the contour. It then rewrites
' cotation.dimensions with the values converted back by valuecoefdim for display. Ending a cell
' edit validates the value and, on success, calls Btn_OKDimensions_Click. That handler validates
' the whole set, rebuilds contour and cotation, saves them to the temp file and redraws;
' previousdimension carries the pre-edit text between the two grid events.
Imports System.Math
Imports SectionProperties.Units
Imports SectionProperties.Materials
Imports SectionProperties.Section
Imports SectionProperties.Mecanics
Imports SectionProperties.ContourCotation
Imports SectionProperties.Manage_File
Imports SectionProperties.Manage_Files
Imports SectionProperties.RessourcesManager
Imports SectionProperties.Save
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Microsoft.Office.Interop

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

#Region "Cellules Dimensions"
    ''' <summary>
    ''' Fills contour and cotation for the hollow polygon from defaults or grid rows 0 to 3, in the
    ''' order n, p, re, t; a new grid layout must keep that row order.
    ''' </summary>
    Public Sub Build_PolygoneCreux(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)

        Dim cptpoint As Integer = 0
        Dim n As Int32, re As Single, p As Single, t As Single
        '-------------------------------------------------------------
        'Contour
        If defaultvalues Then
            ' Default sizes are already internal values, so coefdim is not applied here; the
            ' cotation step still divides them by valuecoefdim for display.
            n = 5 : p = 5 : re = 2 : t = 1
        Else
            ' The side count is a plain integer and is not scaled by coefdim, unlike the three
            ' lengths below.
            n = CInt(Grid_Dimensions.Item(1, 0).Value)
            p = CSng(Grid_Dimensions.Item(1, 1).Value * coefdim)
            re = CSng(Grid_Dimensions.Item(1, 2).Value * coefdim)
            t = CSng(Grid_Dimensions.Item(1, 3).Value * coefdim)
        End If
        '-------------------------------------------------------------
        'Chargement du contour
        Dim xo As Single = 0 : Dim yo As Single = 0
        ' Starts from a fresh STR_COTATION so nothing from the previously built section carries
        ' over.
        cotation = New STR_COTATION
        Mod_SectionsParametrees.SectionPolygonePleinOuCreux_Poly(xo, yo, n, p, re, t, cptpoint, contour, CotationType, cotation, valuecoefdim)
        '-------------------------------------------------------------
        '-------------------------------------------------------------
        'écriture de la cotation
        cotation.nbdimensions = 4
        ' ReDim without Preserve discards any earlier dimensions array; with nbdimensions = 4 the
        ' bounds are 0 to 4 and entries 1 to 4 are used, leaving index 0 empty.
        ReDim cotation.dimensions(cotation.nbdimensions)

        Dim i As Short

        i = 1
        With cotation.dimensions(i)
            .name = "n" : .value = CStr(n) : .unit = "côtés"
        End With
        i += 1
        With cotation.dimensions(i)
            ' Lengths are divided back by valuecoefdim so the list shows them in current_units;
            ' for example p = 5 with valuecoefdim = 10 is listed as 0.5.
            .name = "p" : .value = CStr(p / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "re" : .value = CStr(re / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "t" : .value = CStr(t / valuecoefdim) : .unit = current_units
        End With
        '-------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Same pattern as Build_PolygoneCreux for the sigma section; grid rows 0 to 10 hold c, t, a,
    ''' e, f, h, rea, ria, re, d, beta in that order.
    ''' </summary>
    Public Sub Build_Sigma(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)

        Dim h As Single, b As Single, a As Single, e As Single, f As Single, c As Single, rea As Single, ria As Single, re As Single, d As Single, t As Single, beta As Single
        Dim cptpoint As Integer = 0
        '-------------------------------------------------------------
        'Contour
        If defaultvalues Then

            ' Defaults derive from c = 30: t = 10, a = 7.5, e = f = h = d = 3.75, ria = re = 2,
            ' and b = 30 - 15 - 7.5 - 2 = 5.5.
            c = 30
            t = c / 3
            a = c / 4
            e = c / 8
            f = c / 8
            h = c / 8
            b = c - 2 * a - 2 * e - c / 15
            rea = 0.5 '50%
            ria = t / 5
            re = t / 5
            d = c / 8
            beta = 60

        Else
            c = CSng(Grid_Dimensions.Item(1, 0).Value * coefdim)
            t = CSng(Grid_Dimensions.Item(1, 1).Value * coefdim)
            a = CSng(Grid_Dimensions.Item(1, 2).Value * coefdim)
            e = CSng(Grid_Dimensions.Item(1, 3).Value * coefdim)
            f = CSng(Grid_Dimensions.Item(1, 4).Value * coefdim)
            h = CSng(Grid_Dimensions.Item(1, 5).Value * coefdim)
            rea = CSng(Grid_Dimensions.Item(1, 6).Value * coefdim)
            ria = CSng(Grid_Dimensions.Item(1, 7).Value * coefdim)
            re = CSng(Grid_Dimensions.Item(1, 8).Value * coefdim)
            d = CSng(Grid_Dimensions.Item(1, 9).Value * coefdim)
            ' beta is an angle in degrees, so it is read without the coefdim length scale, and it
            ' is listed later without dividing by valuecoefdim.
            beta = CSng(Grid_Dimensions.Item(1, 10).Value)
        End If
        '-------------------------------------------------------------
        'Chargement du contour
        Dim xo As Single = 0 : Dim yo As Single = 0
        cotation = New STR_COTATION
        Mod_SectionsParametrees.SectionSigma_Poly(xo, yo, c, t, a, e, f, h, rea, ria, re, d, beta, cptpoint, contour, CotationType, cotation, valuecoefdim)
        '-------------------------------------------------------------
        '-------------------------------------------------------------
        'écriture de la cotation
        cotation.nbdimensions = 11
        ' Eleven entries, indices 1 to 11, written in the same order as the grid rows read above.
        ReDim cotation.dimensions(cotation.nbdimensions)

        Dim i As Short

        i = 1
        With cotation.dimensions(i)
            .name = "h" : .value = CStr(c / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "b" : .value = CStr(t / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "a" : .value = CStr(a / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "e" : .value = CStr(e / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "f" : .value = CStr(f / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "c" : .value = CStr(h / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "t" : .value = CStr(rea / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "res" : .value = CStr(ria / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "ria" : .value = CStr(re / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "d" : .value = CStr(d / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "beta" : .value = CStr(beta) : .unit = "°"
        End With

    End Sub

    ''' <summary>
    ''' Same pattern for the Z section; grid rows 0 to 7 are h, b1, b2, c1, c2, beta, res, t, but
    ''' SectionZ_Poly takes beta, t, res in a different argument order.
    ''' </summary>
    Public Sub Build_Z(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)

        Dim h As Single, b1 As Single, b2 As Single
        Dim cptpoint As Integer = 0
        Dim c As Single
        Dim c1 As Single, c2 As Single, res As Single, beta As Single
        Dim t As Single

        '-------------------------------------------------------------
        'Contour
        If defaultvalues Then
            ' Defaults derive from h = 30: b1 = b2 = 10, c1 = c2 = 5, res = b1 / 5 = 2, and t =
            ' 0.5.
            h = 30
            b1 = h / 3
            b2 = h / 3
            c1 = h / 6
            c2 = h / 6
            res = b1 / 5
            beta = 90
            t = 1 / 2
        Else
            h = CSng(Grid_Dimensions.Item(1, 0).Value * coefdim)
            b1 = CSng(Grid_Dimensions.Item(1, 1).Value * coefdim)
            b2 = CSng(Grid_Dimensions.Item(1, 2).Value * coefdim)
            c1 = CSng(Grid_Dimensions.Item(1, 3).Value * coefdim)
            c2 = CSng(Grid_Dimensions.Item(1, 4).Value * coefdim)
            ' Row 5 is the angle, so it is the only value left unscaled.
            beta = CSng(Grid_Dimensions.Item(1, 5).Value)
            res = CSng(Grid_Dimensions.Item(1, 6).Value * coefdim)
            t = CSng(Grid_Dimensions.Item(1, 7).Value * coefdim)
        End If
        '-------------------------------------------------------------
        'Chargement du contour
        Dim xo As Single = 0 : Dim yo As Single = 0
        cotation = New STR_COTATION
        Mod_SectionsParametrees.SectionZ_Poly(xo, yo, h, b1, b2, c1, c2, beta, t, res, cptpoint, contour, CotationType, cotation, valuecoefdim)
        '-------------------------------------------------------------
        '-------------------------------------------------------------
        'écriture de la cotation
        cotation.nbdimensions = 8
        ' Eight entries, indices 1 to 8, follow the grid row order, not the argument order of
        ' SectionZ_Poly.
        ReDim cotation.dimensions(cotation.nbdimensions)

        Dim i As Short

        i = 1
        With cotation.dimensions(i)
            .name = "h" : .value = CStr(h / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "b1" : .value = CStr(b1 / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "b2" : .value = CStr(b2 / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "c1" : .value = CStr(c1 / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "c2" : .value = CStr(c2 / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "beta" : .value = CStr(beta) : .unit = "°"
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "res" : .value = CStr(res / valuecoefdim) : .unit = current_units
        End With
        i += 1
        With cotation.dimensions(i)
            .name = "t" : .value = CStr(t / valuecoefdim) : .unit = current_units
        End With
        '-------------------------------------------------------------

    End Sub

    '-----------------------------------------------------
    Private Sub Grid_Dimensions_CellBeginEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles Grid_Dimensions.CellBeginEdit
        'stockage de la dimension avant édition sur la cellule active
        previousdimension = CStr(Grid_Dimensions.Item(e.ColumnIndex, e.RowIndex).Value)
    End Sub
    ''' <summary>
    ''' Validates the edited value. On failure it shows the error, marks the cell and locks the
    ''' calculate, OK and unit controls. On success it resets the plot when the value differs from
    ''' what CellBeginEdit stored, then rebuilds the section.
    ''' </summary>
    Private Sub Grid_Dimensions_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid_Dimensions.CellEndEdit
        Dim err As Integer, value As Double, telExiste As Boolean, nbErrors As Int32


        With Grid_Dimensions.Item(e.ColumnIndex, e.RowIndex)
            ' The value is checked by CheckValueTextBox; a return of 0 means valid and the parsed
            ' number comes back in value.
            err = CheckValueTextBox(.Value, True, True, 0, False, False, 0, 1, False, value)
        End With
        Select Case err
            Case 0
                ' Error text is shown on the cell to the right of the edited one, so the edited
                ' column must not be the last one.
                Grid_Dimensions.Item(e.ColumnIndex + 1, e.RowIndex).ErrorText = String.Empty
                ' An empty Tag clears the "X" marker that the failure branch sets.
                Grid_Dimensions.Item(e.ColumnIndex, e.RowIndex).Tag = String.Empty

                ' Control states are recomputed from the error count across the grid, so one
                ' corrected cell does not re-enable the buttons while another cell is still in
                ' error.
                nbErrors = ErrorCount()
                Btn_CalculateProperties.Enabled = (nbErrors = 0)
                Btn_OKDimensions.Enabled = (Not nbErrors = 2)
                Lst_DataUnits.Enabled = (nbErrors = 0)
            Case Else
                ' The label from the column to the left is passed so the message can say which
                ' dimension is wrong.
                ErrorDataGridView(Grid_Dimensions.Item(e.ColumnIndex + 1, e.RowIndex), err, True, True, 0, False, False, 0, enu_UnitTypes.None, CStr(Grid_Dimensions.Item(e.ColumnIndex - 1, e.RowIndex).Value), "Entrer une valeur numérique correcte", "Entrer une valeur numérique correcte", "Valeur hors limites", "Entrer un nombre entier")
                Grid_Dimensions.Item(e.ColumnIndex, e.RowIndex).Tag = "X"

                Btn_CalculateProperties.Enabled = False
                Btn_OKDimensions.Enabled = False
                Lst_DataUnits.Enabled = False
                ' Leaving here skips the redraw and rebuild below, so an invalid value is never
                ' passed to the section builders.
                Exit Sub
        End Select

        ' The comparison is with the text captured in CellBeginEdit; an edit that leaves the same
        ' value keeps the current plot and properties.
        If Grid_Dimensions.Item(e.ColumnIndex, e.RowIndex).Value <> previousdimension Then

            'enlever couleur smartguide précédente
            Btn_InitProperties_Click(Nothing, Nothing)
            'RAZ de l'image du contour et du plot de la section
            draw_ImgPlot = False
            ' With draw_ImgPlot False, the Invalidate repaints Img_Plot without the previous
            ' section plot.
            Img_Plot.Invalidate()
        End If
        'dessectionnner la cellule
        Grid_Dimensions.CurrentCell.Selected = False

        'mettre à jour section en cours
        Btn_OKDimensions_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Rebuilds the current section from the grid: it resets the displayed properties, checks the
    ''' dimensions, builds contour and cotation, saves them to the temp file and draws the result.
    ''' </summary>
    Private Sub Btn_OKDimensions_Click(sender As Object, e As EventArgs) Handles Btn_OKDimensions.Click

        ' Clears the extreme-point display before the section is rebuilt.
        axesandpoints.drawPointsExtremes = 0

        ' jumpgridpropinit lets a caller keep the property grid as it is.
        If Not jumpgridpropinit Then
            Btn_InitProperties_Click(Nothing, Nothing)
        End If

        Dim sectionshapename As String = "", s As String

        ' The selected column of Grid_Sections picks the shape; an empty name means no shape
        ' matched, and nothing is built.
        Attribuer_SectionShape(CShort(Grid_Sections.SelectedCells(0).ColumnIndex), sectionshapename)

        If sectionshapename = "" Then
            Exit Sub
        End If

        Dim t As String

        s = ""
        stopcalcul = False

        ' AreDimensionsValid returns its reason in s, which is appended to the message; stopcalcul
        ' tells later steps to skip the calculation.
        If AreDimensionsValid(sectionshapename, s) = False Then
            MsgBox("Dimensions non valides" & s, MsgBoxStyle.OkOnly, APPTITLE)
            stopcalcul = True
        Else

            '-------------------------------------------------------------
            'Remplissage de la structure contour et cotation avec lecture des réels sur grille
            Build_SectionContourAvecCotation(sectionshapename, False, 2, contour, cotation)

            'enregistrement de la section en cours
            Save_Contour(contour, cotation, Dossiers.temp & "\temp")

            ' Axes and points are not redrawn until they are requested again.
            draw_axesandpoints = False
            If Chk_DessinAvecCotation.Checked Then
                Draw_Contour(contour)
            Else
                ' Without dimension drawing, the contour just saved is read back from the temp
                ' file, replacing the in-memory one before it is drawn.
                contour = Get_ContourFromFile(Dossiers.temp & "\temp")
                Draw_Contour(contour)
            End If

            If Not jumpgridpropinit Then
            End If
        End If

    End Sub
    ''' <summary>
    ''' Keeps asking until the cell's editor text is a number of zero or more. The accepted text is
    ''' put back into the editor, and ValueHasChanged reports whether it differs from the cell's
    ''' stored value.
    ''' </summary>
    Private Sub Get_ValidDimensionsValueFromCell(cell As Object, ByRef ValueHasChanged As Boolean)
        Dim txt As String, txtPrevious As String
        Dim txtBox As String
        Dim carac As Boolean, txtReal As String
        Dim val As Double, col As Integer, row As Integer


        txt = cell.Value
        txtBox = cell.DataGridView.EditingControl.Text
        row = cell.RowIndex
        col = cell.ColumnIndex

        ' In Grid_Dimensions the label of the dimension sits in the column to the left and is used
        ' in the prompt; other grids get a generic wording.
        If cell.DataGridView.Name = "Grid_Dimensions" Then
            With cell.DataGridView(col - 1, row)
                txtPrevious = .Value
            End With
        Else
            txtPrevious = "cellule éditée"
        End If

        Do
            ' The text is normalised by TraiteReal before the numeric test, and the normalised
            ' form is what is written back.
            txtReal = TraiteReal(txtBox)
            If IsNumeric(txtReal) Then
                val = CDbl(txtReal)
                ' Zero is accepted; only negative values fail here.
                If Not val < 0 Then
                    cell.DataGridView.EditingControl.Text = txtReal
                    ValueHasChanged = Not (txtReal = txt)
                    Exit Do
                End If
            End If

            txtBox = InputBox("Entrer une nouvelle valeur pour : " & txtPrevious, "Valeur incorrecte", txtBox)
            ' An empty answer, as InputBox returns on Cancel, falls back to the cell's original
            ' value, which is then tested again; if that value is also invalid the prompt repeats.
            If txtBox = "" Then txtBox = txt
        Loop
    End Sub
#End Region
End Class
