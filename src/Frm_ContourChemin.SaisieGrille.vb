' Handles editing of the contour-path grid, where each row is one construction step: the action
' name sits in column 1 and label/value pairs sit in the columns to its right. Clicking an action
' cell places the Lst_Actions list over that cell. The list is filled with the actions allowed
' after the previous row's action, with a larger set when Grp_SectionMince is enabled. Validation
' checks each typed value against the label in the column just before it. The handlers share the
' flags jumpchange and CellEndEdit, which stop them from reacting to changes made by the code
' itself, and etapechanged, which passes the selected step number to BuildAndDraw_Chemin.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports SectionProperties
Imports Microsoft.Office.Interop

Partial Public Class Frm_ContourChemin
    Inherits System.Windows.Forms.Form

    Private Sub Grid_ContourChemin_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles Grid_ContourChemin.CellClick
        'On affiche la liste déroulante de sélection des actions de construction du contour

        Dim col, row, rowtop As Short
        ' When jumpchange is set, a change made by the code is in progress, so clicks are ignored
        ' and no redraw happens.
        If jumpchange Then Exit Sub

        ' Errors are skipped, so a failed read leaves that variable at its default of 0. A failed
        ' column read therefore takes the hide-the-list branch.
        On Error Resume Next
        col = Grid_ContourChemin.CurrentCell.ColumnIndex
        ' The first visible row is needed because the list is placed in form coordinates, not grid
        ' coordinates.
        rowtop = Grid_ContourChemin.FirstDisplayedScrollingRowIndex
        row = Grid_ContourChemin.CurrentCell.RowIndex


        If col = 1 Then
            Place_LstActions(row, rowtop)
        Else
            Lst_Actions.Visible = False
        End If
        ' etapechanged holds a 1-based step number, so a click on grid row 0 selects step 1 before
        ' the path is rebuilt and drawn.
        etapechanged = CType(row + 1, Short)

        BuildAndDraw_Chemin()


    End Sub
    Sub Place_LstActions(ByRef row As Short, ByRef rowtop As Short)
        Dim colsize As Size

        If jumpchange Then Exit Sub

        ' The size is taken from the row 0 cell, so the vertical placement below assumes every row
        ' has the same height.
        colsize = Grid_ContourChemin(1, 0).Size


        Lst_Actions.Width = colsize.Width - 1
        Lst_Actions.Height = colsize.Height - 1
        ' For example, with grid Top 100, header height 25, row 5, first visible row 2 and row
        ' height 22, Top = 100 + 25 + 3 × 22 + 1 = 192.
        Lst_Actions.Top = Grid_ContourChemin.Top + Grid_ContourChemin.ColumnHeadersHeight + ((row - rowtop) * colsize.Height) + 1
        Lst_Actions.Left = Grid_ContourChemin.Left + Grid_ContourChemin.RowHeadersWidth + Grid_ContourChemin.Columns(0).Width + 1
        Lst_Actions.Items.Clear()


        ' An enabled Grp_SectionMince selects the action set that includes branch start and branch
        ' arrival.
        If Grp_SectionMince.Enabled = True Then
            ' The first row, and a row index of -1, are offered only the actions that can open a
            ' path.
            If row <= 0 Then


                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Point_départ))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Segment_droit))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Segment_droit_relatif))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Segment_droit_vers_point))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Arc_de_cercle))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Rotation))

            Else
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Segment_droit))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Segment_droit_relatif))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Segment_droit_vers_point))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Arc_de_cercle))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Rotation))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Branchement_départ))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Branchement_arrivée))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Fermer_chemin))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Fin_chemin))



                'éviter de renseigner 2 fois les points de départ
                Dim i, ib As Integer

                ' Reading row - 1 can fail, and removing an item can fail; both errors are
                ' skipped.
                On Error Resume Next
                ' The previous row's own action is taken out of the list unless it is a start,
                ' rotation, branch, close or end action. This prevents two identical segment or
                ' arc steps in a row.
                Select Case Grid_ContourChemin(1, row - 1).Value
                    Case CheminAction(Enu_CheminAction.Point_départ), CheminAction(Enu_CheminAction.Rotation), CheminAction(Enu_CheminAction.Branchement_départ), CheminAction(Enu_CheminAction.Branchement_arrivée), CheminAction(Enu_CheminAction.Fermer_chemin), CheminAction(Enu_CheminAction.Fin_chemin)
                    Case Else
                        Lst_Actions.Items.Remove(Grid_ContourChemin(1, row - 1).Value)
                End Select


                ' Close and end are offered only directly after a branch start, a start point or a
                ' rotation.
                Select Case Grid_ContourChemin(1, row - 1).Value
                    Case CheminAction(Enu_CheminAction.Branchement_départ), CheminAction(Enu_CheminAction.Point_départ), CheminAction(Enu_CheminAction.Rotation)
                    Case Else
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Fin_chemin))
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Fermer_chemin))
                End Select


                ' After a close step, the removals here and above leave Branchement_départ as the
                ' only choice.
                Select Case Grid_ContourChemin(1, row - 1).Value
                    Case CheminAction(Enu_CheminAction.Fermer_chemin)
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Point_départ))
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Segment_droit))
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Segment_droit_relatif))
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Segment_droit_vers_point))
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Arc_de_cercle))
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Rotation))
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Fermer_chemin))
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Branchement_arrivée))
                End Select


                i = 0
                For ib = 0 To row - 1
                    If Grid_ContourChemin(1, row - 1).Value = CheminAction(Enu_CheminAction.Branchement_départ) Then
                        i += 1
                    ElseIf Grid_ContourChemin(1, row - 1).Value = CheminAction(Enu_CheminAction.Branchement_arrivée) Then
                        i = 0
                    End If
                Next ib
                If i = 0 Then

                End If
                On Error GoTo 0
            End If
        Else
            If row <= 0 Then


                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Point_départ))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Segment_droit))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Segment_droit_relatif))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Segment_droit_vers_point))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Arc_de_cercle))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Rotation))

            Else
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Point_départ))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Segment_droit))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Segment_droit_relatif))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Segment_droit_vers_point))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Arc_de_cercle))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Rotation))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Fermer_chemin))
                Lst_Actions.Items.Add(CheminAction(Enu_CheminAction.Fin_chemin))


                ' Errors from reading the previous row or from removing an item are skipped, as in
                ' the thin-section branch.
                On Error Resume Next
                Select Case Grid_ContourChemin(1, row - 1).Value
                    Case CheminAction(Enu_CheminAction.Point_départ), CheminAction(Enu_CheminAction.Rotation), CheminAction(Enu_CheminAction.Fermer_chemin), CheminAction(Enu_CheminAction.Fin_chemin)
                    Case Else
                        Lst_Actions.Items.Remove(Grid_ContourChemin(1, row - 1).Value)
                End Select

                Select Case Grid_ContourChemin(1, row - 1).Value
                    Case CheminAction(Enu_CheminAction.Point_départ), CheminAction(Enu_CheminAction.Rotation)
                    Case Else
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Fin_chemin))
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Fermer_chemin))
                End Select


                ' A new start point is offered only directly after a close step.
                Select Case Grid_ContourChemin(1, row - 1).Value
                    Case CheminAction(Enu_CheminAction.Fermer_chemin)
                    Case Else
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Point_départ))
                End Select

                ' For example, after Fermer_chemin only Point_départ remains. After Segment_droit
                ' the list keeps Segment_droit_relatif, Segment_droit_vers_point, Arc_de_cercle
                ' and Rotation.
                Select Case Grid_ContourChemin(1, row - 1).Value
                    Case CheminAction(Enu_CheminAction.Fermer_chemin)
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Segment_droit))
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Segment_droit_relatif))
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Segment_droit_vers_point))
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Arc_de_cercle))
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Rotation))
                        Lst_Actions.Items.Remove(CheminAction(Enu_CheminAction.Fermer_chemin))
                End Select

                On Error GoTo 0
            End If


        End If

        ' The flag is raised while the list shows the cell's current action, so handlers that test
        ' jumpchange ignore this change.
        jumpchange = True
        Lst_Actions.Text = CStr(Grid_ContourChemin.Item(1, CType(row, Integer)).Value)
        jumpchange = False
        Lst_Actions.Visible = True

    End Sub

    Private Sub Grid_ContourChemin_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid_ContourChemin.CellEndEdit
        Dim flg_err As Boolean

        If jumpchange Then Exit Sub


        ' flg_err is passed in with the row and column just edited; its value after the call
        ' decides whether the Up key is sent.
        TraiterLocalisationCurseur_OnKey13(e.RowIndex, e.ColumnIndex, flg_err)
        ' With the new-row line at the bottom, Count - 2 is the last data row. The Up key is
        ' skipped only when the edited row is at or past that row and flg_err is set. SendKeys
        ' queues the key to the active window, so it is handled after this event returns.
        If e.RowIndex < (Grid_ContourChemin.Rows.Count - 2) Or Not flg_err Then
            SendKeys.Send("{UP}")
        End If

    End Sub
    Private Sub Grid_ContourChemin_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles Grid_ContourChemin.CellValidating
        Dim pointeur As Integer
        Dim Col As Integer
        Dim Row As Integer
        Dim newValue As String
        Dim newvalueNum As Double
        Dim errortext As String

        Dim coeff As Object
        Dim coefff As Object
        Dim coeff2 As Object

        ' This Static flag keeps its value between calls. It is True only while EndEdit runs
        ' below, so a re-entrant validation of the same cell cancels silently.
        Static revalidation As Boolean
        If CellEndEdit Then Exit Sub

        Col = e.ColumnIndex
        Row = e.RowIndex()
        newValue = e.FormattedValue
        newValue = TraiteReal(newValue)
        newvalueNum = Val(PFormat(newValue))
        ' The range check keeps CInt from overflowing. Math.Round rounds halves to even, so 2.5
        ' gives pointeur 2.
        If Math.Abs(newvalueNum) <= Integer.MaxValue Then pointeur = CInt(Math.Round(newvalueNum))

        ' The value in column 3 is checked by the label in column 2, column 6 by column 5, and
        ' column 9 by column 8. A label not listed accepts anything.
        If Col = 3 Then
            coeff = Grid_ContourChemin.Item(Col - 1, Row).Value
            Select Case coeff
                Case Is = CStr("Longueur")
                    If Not IsNumeric(newValue) Or newvalueNum < 0 Then errortext = "Longueur invalide !" : GoTo erreur_err

                Case Is = CStr("Y")
                    If Not IsNumeric(newValue) Then errortext = "Coordonnée invalide !" : GoTo erreur_err

                Case Is = CStr("DeltaY")
                    If Not IsNumeric(newValue) Then errortext = "Coordonnée relative invalide !" : GoTo erreur_err

                Case Is = CStr("Rayon")
                    If Not IsNumeric(newValue) Or newvalueNum <= 0 Then errortext = "Rayon invalide !" : GoTo erreur_err

                Case Is = CStr("Angle")
                    If Not IsNumeric(newValue) Or Math.Abs(newvalueNum) > 180 Then errortext = "|Angle| > 180° !" : GoTo erreur_err

                Case Is = CStr("N°Pointeur")
                    ' A pointer must be a whole number from 1 to Rows.Count. For example, 2.5
                    ' gives pointeur 2, and the difference of 0.5 rejects it. Because a bad value
                    ' jumps to erreur_err here, the next check only reads rows 0 to Rows.Count -
                    ' 1.
                    If Not IsNumeric(newValue) Or newvalueNum < 1 Or newvalueNum > Grid_ContourChemin.Rows.Count Or Not (newvalueNum - pointeur = 0) Or Not (newvalueNum = pointeur) Then errortext = "Pointeur invalide !" : GoTo erreur_err
                    ' The pointer is 1-based (pointeur - 1 is the row index). It cannot target a
                    ' branch-start, end, start-point or rotation step.
                    If (Grid_ContourChemin.Item(1, pointeur - 1).Value = CheminAction(Enu_CheminAction.Branchement_départ) Or _
                        Grid_ContourChemin.Item(1, pointeur - 1).Value = CheminAction(Enu_CheminAction.Fin_chemin) Or _
                    Grid_ContourChemin.Item(1, pointeur - 1).Value = CheminAction(Enu_CheminAction.Point_départ) Or _
                    Grid_ContourChemin.Item(1, pointeur - 1).Value = CheminAction(Enu_CheminAction.Rotation)) Then errortext = "Pointeur invalide !" : GoTo erreur_err

            End Select

        End If
        If Col = 6 Then
            coefff = Grid_ContourChemin.Item(Col - 1, Row).Value
            Select Case coefff
                Case Is = CStr("Z")
                    If Not IsNumeric(newValue) Then errortext = "Coordonnée invalide !" : GoTo erreur_err

                Case Is = CStr("DeltaZ")
                    If Not IsNumeric(newValue) Then errortext = "Coordonnée relative invalide !" : GoTo erreur_err

                Case Is = CStr("Angle")
                    ' Angles labelled in column 5 allow up to 360 in absolute value, while those
                    ' in column 2 allow only 180.
                    If Not IsNumeric(newValue) Or Math.Abs(newvalueNum) > 360 Then errortext = "|Angle| > 360° !" : GoTo erreur_err

                Case Is = CStr("x/Lseg")
                    ' Fractional abscissa and fractional angle are both limited to 0 through 1
                    ' inclusive.
                    If Not IsNumeric(newValue) Or newvalueNum < 0 Or newvalueNum > 1 Then errortext = "Abscisse fractionnaire invalide !" : GoTo erreur_err

                Case Is = CStr("Angle fract.")
                    If Not IsNumeric(newValue) Or newvalueNum < 0 Or newvalueNum > 1 Then errortext = "Angle fractionnaire invalide !" : GoTo erreur_err
            End Select

        End If
        If Col = 9 Then
            coeff2 = Grid_ContourChemin.Item(Col - 1, Row).Value
            Select Case coeff2
                Case Is = CStr("Epaisseur")
                    If Not IsNumeric(newValue) Or newvalueNum <= 0 Then errortext = "Epaisseur invalide !" : GoTo erreur_err
            End Select
        End If


        CellEndEdit = False
        jumpchange = False

        ' Error text is shown on the cell to the right of the edited one, so a valid entry clears
        ' that cell.
        Grid_ContourChemin.Item(Col + 1, Row).ErrorText = String.Empty
        CellEndEdit = False
        Exit Sub

erreur_err:
        ' During the nested validation that EndEdit triggers, the edit is only cancelled. This
        ' avoids a second message box and a second round of re-entry.
        If revalidation Then e.Cancel = True : Exit Sub
        Grid_ContourChemin.Item(Col + 1, Row).ErrorText = errortext
        MsgBox(errortext, MsgBoxStyle.OkOnly, APPTITLE)
        e.Cancel = True
        ' jumpchange stays True after this path. The click and end-edit handlers stay inactive
        ' until a later validation succeeds and resets it.
        jumpchange = True

        ' Sous Mono, EndEdit revalide la cellule : ce second passage annule sans nouveau message.
        revalidation = True
        Grid_ContourChemin.EndEdit()
        revalidation = False
        Grid_ContourChemin.CurrentCell = Grid_ContourChemin.Item(Col, Row)
        ' BeginEdit(True) reopens the cell with its text selected, so the user can retype the
        ' rejected value directly.
        Grid_ContourChemin.BeginEdit(True)
        Grid_ContourChemin.Select()

        CellEndEdit = False
    End Sub


End Class
