' Handles edits in the contour-path grid, where each row holds one path action. Column 1 holds the
' action name, columns 2 to 10 hold three label/value/unit slots, and the last column holds the
' action code. When the action name changes, the handler lays out the row's slots, writes the
' action code and renumbers every row. When the pointer number of a branch row changes, it sets up
' the second slot according to the action of the row it points to. The shared flags jumpchange and
' CellEndEdit govern re-entry and when BuildAndDraw_Chemin redraws the path after an edit.
Partial Public Class Frm_ContourChemin
    Inherits System.Windows.Forms.Form

#Region "Evenements Grille contour chemin"

    ''' <summary>
    ''' The handler reacts to a user edit in column 1 (action), column 3 (first value), column 6
    ''' (second value) or column 9 (thickness value). Every write it makes to a cell raises
    ''' CellValueChanged again, so the form-level jumpchange flag is raised around those writes. The
    ''' nested calls then return at once instead of laying out the row again or redrawing.
    ''' </summary>
    Private Sub Grid_ContourChemin_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid_ContourChemin.CellValueChanged
        Dim i As Integer
        Dim typeaction As String
        Dim indice As Integer

        ' This is the re-entry guard. While jumpchange is True, the event comes from this
        ' handler's own writes, not from the user, and it is ignored.
        If jumpchange = True Then Exit Sub

        ' From here on, a failing statement is skipped and execution continues with the next one.
        ' This means the lines that set jumpchange back to False still run after an error in the
        ' cell updates.
        On Error Resume Next
        Dim Col As Int16 = e.ColumnIndex
        Dim Row As Int32 = e.RowIndex

        ' Only the action column and the three value columns go further. Columns 6 and 9 match
        ' neither block below, so an edit there leads straight to the redraw at the end.
        If Not Col = 1 And Not Col = 3 And Not Col = 6 And Not Col = 9 Then Exit Sub

        '--------------------------------
        'Changement description d'action
        '--------------------------------

        If Col = 1 Then
            ' Raise the guard before any cell is written. The layout below touches up to ten cells
            ' of the row, and none of those writes should re-run this handler.
            jumpchange = True
            typeaction = Grid_ContourChemin.Item(Col, Row).Value
            ' The action code always lives in the grid's last column, whatever the column count.
            ' Its background is reset to white before the new code is written.
            indice = Grid_ContourChemin.Columns.Count - 1
            Grid_ContourChemin.Item(indice, Row).Style.BackColor = Color.White
            ' Cases are matched on the display names returned by CheminAction. In each case, the
            ' label at Col+1/Col+4/Col+7 names the slot, the value cell at Col+2/Col+5/Col+8 is
            ' enabled (white) or locked (LightGray, ReadOnly), and Col+3/Col+6/Col+9 holds the
            ' unit. With Col = 1, the value cells are columns 3, 6 and 9, the same columns that
            ' pass the filter above.
            Select Case typeaction
                ' A start point takes absolute Y and Z coordinates in mm, both reset to 0. The
                ' thickness slot is always locked for it, whether or not the thin-section group is
                ' enabled.
                Case CheminAction(Enu_CheminAction.Point_départ)
                    'MAJ nature des colonnes
                    Grid_ContourChemin.Item(Col + 1, Row).Value = "Y"
                    Grid_ContourChemin.Item(Col + 2, Row).Value = "0"
                    Grid_ContourChemin.Item(Col + 2, Row).ReadOnly = False
                    Grid_ContourChemin.Item(Col + 2, Row).Style.BackColor = Color.White
                    Grid_ContourChemin.Item(Col + 3, Row).Value = "mm"
                    Grid_ContourChemin.Item(Col + 4, Row).Value = "Z"
                    Grid_ContourChemin.Item(Col + 5, Row).Value = "0"
                    Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = False
                    Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.White
                    Grid_ContourChemin.Item(Col + 6, Row).Value = "mm"
                    Grid_ContourChemin.Item(Col + 7, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 8, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 8, Row).ReadOnly = True
                    Grid_ContourChemin.Item(Col + 8, Row).Style.BackColor = Color.LightGray
                    Grid_ContourChemin.Item(Col + 9, Row).Value = ""
                    'MAJ code
                    Grid_ContourChemin.Item(indice, Row).Value = CheminActionCode(Enu_CheminAction.Point_départ)
                ' A straight segment needs only a length in mm. The second slot is cleared and
                ' locked.
                Case CheminAction(Enu_CheminAction.Segment_droit)
                    'MAJ nature des colonnes
                    Grid_ContourChemin.Item(Col + 1, Row).Value = "Longueur"
                    Grid_ContourChemin.Item(Col + 2, Row).Value = "0"
                    Grid_ContourChemin.Item(Col + 2, Row).ReadOnly = False
                    Grid_ContourChemin.Item(Col + 2, Row).Style.BackColor = Color.White
                    Grid_ContourChemin.Item(Col + 3, Row).Value = "mm"
                    Grid_ContourChemin.Item(Col + 4, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 5, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.LightGray
                    Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = True
                    Grid_ContourChemin.Item(Col + 6, Row).Value = ""
                    ' The thickness slot is offered only while Grp_SectionMince is enabled.
                    ' Otherwise it is emptied and locked, and the same rule is repeated in every
                    ' case that allows a thickness.
                    If Grp_SectionMince.Enabled = True Then
                        Grid_ContourChemin.Item(Col + 7, Row).Value = "Epaisseur"
                        ' epaisseurdefaut is compared with Nothing, that is, with its type's
                        ' default value. In that case the cell falls back to 2.
                        If epaisseurdefaut <> Nothing Then
                            Grid_ContourChemin.Item(Col + 8, Row).Value = epaisseurdefaut
                        Else
                            Grid_ContourChemin.Item(Col + 8, Row).Value = 2
                        End If
                        Grid_ContourChemin.Item(Col + 8, Row).ReadOnly = False
                        Grid_ContourChemin.Item(Col + 8, Row).Style.BackColor = Color.White
                        Grid_ContourChemin.Item(Col + 9, Row).Value = "mm"
                    Else
                        Grid_ContourChemin.Item(Col + 7, Row).Value = ""
                        Grid_ContourChemin.Item(Col + 8, Row).Value = ""
                        Grid_ContourChemin.Item(Col + 8, Row).ReadOnly = True
                        Grid_ContourChemin.Item(Col + 8, Row).Style.BackColor = Color.LightGray
                        Grid_ContourChemin.Item(Col + 9, Row).Value = ""
                    End If
                    'MAJ code
                    Grid_ContourChemin.Item(indice, Row).Value = CheminActionCode(Enu_CheminAction.Segment_droit)
                ' Segment to a point takes the end point as absolute Y and Z, reset to 0, plus an
                ' optional thickness.
                Case CheminAction(Enu_CheminAction.Segment_droit_vers_point)
                    'MAJ nature des colonnes
                    Grid_ContourChemin.Item(Col + 1, Row).Value = "Y"
                    Grid_ContourChemin.Item(Col + 2, Row).Value = "0"
                    Grid_ContourChemin.Item(Col + 2, Row).ReadOnly = False
                    Grid_ContourChemin.Item(Col + 2, Row).Style.BackColor = Color.White
                    Grid_ContourChemin.Item(Col + 3, Row).Value = "mm"
                    Grid_ContourChemin.Item(Col + 4, Row).Value = "Z"
                    Grid_ContourChemin.Item(Col + 5, Row).Value = "0"
                    Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = False
                    Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.White
                    Grid_ContourChemin.Item(Col + 6, Row).Value = "mm"
                    If Grp_SectionMince.Enabled = True Then
                        Grid_ContourChemin.Item(Col + 7, Row).Value = "Epaisseur"
                        ' Here the cell receives epaisseurdefaut as it is, without the fallback to
                        ' 2 used for Segment_droit. The same holds for the later cases.
                        Grid_ContourChemin.Item(Col + 8, Row).Value = epaisseurdefaut
                        Grid_ContourChemin.Item(Col + 8, Row).ReadOnly = False
                        Grid_ContourChemin.Item(Col + 8, Row).Style.BackColor = Color.White
                        Grid_ContourChemin.Item(Col + 9, Row).Value = "mm"
                    Else
                        Grid_ContourChemin.Item(Col + 7, Row).Value = ""
                        Grid_ContourChemin.Item(Col + 8, Row).Value = ""
                        Grid_ContourChemin.Item(Col + 8, Row).ReadOnly = True
                        Grid_ContourChemin.Item(Col + 8, Row).Style.BackColor = Color.LightGray
                        Grid_ContourChemin.Item(Col + 9, Row).Value = ""
                    End If
                    'MAJ code
                    Grid_ContourChemin.Item(indice, Row).Value = CheminActionCode(Enu_CheminAction.Segment_droit_vers_point)
                ' The relative segment takes offsets DeltaY and DeltaZ in mm from the current
                ' point, reset to 0.
                Case CheminAction(Enu_CheminAction.Segment_droit_relatif)
                    'MAJ nature des colonnes
                    Grid_ContourChemin.Item(Col + 1, Row).Value = "DeltaY"
                    Grid_ContourChemin.Item(Col + 2, Row).Value = "0"
                    Grid_ContourChemin.Item(Col + 2, Row).ReadOnly = False
                    Grid_ContourChemin.Item(Col + 2, Row).Style.BackColor = Color.White
                    Grid_ContourChemin.Item(Col + 3, Row).Value = "mm"
                    Grid_ContourChemin.Item(Col + 4, Row).Value = "DeltaZ"
                    Grid_ContourChemin.Item(Col + 5, Row).Value = "0"
                    Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = False
                    Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.White
                    Grid_ContourChemin.Item(Col + 6, Row).Value = "mm"
                    If Grp_SectionMince.Enabled = True Then
                        Grid_ContourChemin.Item(Col + 7, Row).Value = "Epaisseur"
                        Grid_ContourChemin.Item(Col + 8, Row).Value = epaisseurdefaut
                        Grid_ContourChemin.Item(Col + 8, Row).ReadOnly = False
                        Grid_ContourChemin.Item(Col + 8, Row).Style.BackColor = Color.White
                        Grid_ContourChemin.Item(Col + 9, Row).Value = "mm"
                    Else
                        Grid_ContourChemin.Item(Col + 7, Row).Value = ""
                        Grid_ContourChemin.Item(Col + 8, Row).Value = ""
                        Grid_ContourChemin.Item(Col + 8, Row).ReadOnly = True
                        Grid_ContourChemin.Item(Col + 8, Row).Style.BackColor = Color.LightGray
                        Grid_ContourChemin.Item(Col + 9, Row).Value = ""
                    End If
                    'MAJ code
                    Grid_ContourChemin.Item(indice, Row).Value = CheminActionCode(Enu_CheminAction.Segment_droit_relatif)
                ' A rotation takes a single angle in degrees. The second slot and the thickness
                ' slot are both cleared and locked.
                Case CheminAction(Enu_CheminAction.Rotation)
                    'MAJ nature des colonnes
                    Grid_ContourChemin.Item(Col + 1, Row).Value = "Angle"
                    Grid_ContourChemin.Item(Col + 2, Row).Value = "0"
                    Grid_ContourChemin.Item(Col + 2, Row).ReadOnly = False
                    Grid_ContourChemin.Item(Col + 2, Row).Style.BackColor = Color.White
                    Grid_ContourChemin.Item(Col + 3, Row).Value = "°"
                    Grid_ContourChemin.Item(Col + 4, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 5, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.LightGray
                    Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = True
                    Grid_ContourChemin.Item(Col + 6, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 7, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 8, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 8, Row).ReadOnly = True
                    Grid_ContourChemin.Item(Col + 8, Row).Style.BackColor = Color.LightGray
                    Grid_ContourChemin.Item(Col + 9, Row).Value = ""
                    'MAJ code
                    Grid_ContourChemin.Item(indice, Row).Value = CheminActionCode(Enu_CheminAction.Rotation)
                ' An arc takes a radius in mm and an angle in degrees, plus an optional thickness.
                Case CheminAction(Enu_CheminAction.Arc_de_cercle)
                    'MAJ nature des colonnes
                    Grid_ContourChemin.Item(Col + 1, Row).Value = "Rayon"
                    Grid_ContourChemin.Item(Col + 2, Row).Value = "0"
                    Grid_ContourChemin.Item(Col + 2, Row).ReadOnly = False
                    Grid_ContourChemin.Item(Col + 2, Row).Style.BackColor = Color.White
                    Grid_ContourChemin.Item(Col + 3, Row).Value = "mm"
                    Grid_ContourChemin.Item(Col + 4, Row).Value = "Angle"
                    Grid_ContourChemin.Item(Col + 5, Row).Value = "0"
                    Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = False
                    Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.White
                    Grid_ContourChemin.Item(Col + 6, Row).Value = "°"
                    If Grp_SectionMince.Enabled = True Then
                        Grid_ContourChemin.Item(Col + 7, Row).Value = "Epaisseur"
                        Grid_ContourChemin.Item(Col + 8, Row).Value = epaisseurdefaut
                        Grid_ContourChemin.Item(Col + 8, Row).ReadOnly = False
                        Grid_ContourChemin.Item(Col + 8, Row).Style.BackColor = Color.White
                        Grid_ContourChemin.Item(Col + 9, Row).Value = "mm"
                    Else
                        Grid_ContourChemin.Item(Col + 7, Row).Value = ""
                        Grid_ContourChemin.Item(Col + 8, Row).Value = ""
                        Grid_ContourChemin.Item(Col + 8, Row).ReadOnly = True
                        Grid_ContourChemin.Item(Col + 8, Row).Style.BackColor = Color.LightGray
                        Grid_ContourChemin.Item(Col + 9, Row).Value = ""
                    End If
                    'MAJ code
                    Grid_ContourChemin.Item(indice, Row).Value = CheminActionCode(Enu_CheminAction.Arc_de_cercle)
                ' A departure branch takes a pointer number in the first value cell, left empty
                ' for the user to fill. Columns 5 to 7 are not touched here because the pointer
                ' block below fills them from the row being pointed at.
                Case CheminAction(Enu_CheminAction.Branchement_départ)
                    'MAJ nature des colonnes
                    Grid_ContourChemin.Item(Col + 1, Row).Value = "N°Pointeur"
                    Grid_ContourChemin.Item(Col + 2, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 2, Row).ReadOnly = False
                    Grid_ContourChemin.Item(Col + 2, Row).Style.BackColor = Color.White
                    Grid_ContourChemin.Item(Col + 3, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 7, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 8, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 8, Row).ReadOnly = True
                    Grid_ContourChemin.Item(Col + 8, Row).Style.BackColor = Color.LightGray
                    Grid_ContourChemin.Item(Col + 9, Row).Value = ""
                    'MAJ code
                    Grid_ContourChemin.Item(indice, Row).Value = CheminActionCode(Enu_CheminAction.Branchement_départ)
                    ' Setting Col to 3 lets the pointer block below run in the same call once this
                    ' block ends, so the second slot is set up at once. With an empty pointer, Val
                    ' gives 0 and indicepoint becomes -1, so no row is read and actionpointee
                    ' stays Nothing. Unless a name compares equal to it, Case Else shows INVALIDE
                    ' until a valid number is typed.
                    Col = 3

                ' An arrival branch uses the same pointer slot as a departure branch, but it may
                ' carry a thickness.
                Case CheminAction(Enu_CheminAction.Branchement_arrivée)
                    'MAJ nature des colonnes
                    Grid_ContourChemin.Item(Col + 1, Row).Value = "N°Pointeur"
                    Grid_ContourChemin.Item(Col + 2, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 2, Row).ReadOnly = False
                    Grid_ContourChemin.Item(Col + 2, Row).Style.BackColor = Color.White
                    Grid_ContourChemin.Item(Col + 3, Row).Value = ""
                    If Grp_SectionMince.Enabled = True Then
                        Grid_ContourChemin.Item(Col + 7, Row).Value = "Epaisseur"
                        Grid_ContourChemin.Item(Col + 8, Row).Value = epaisseurdefaut
                        Grid_ContourChemin.Item(Col + 8, Row).ReadOnly = False
                        Grid_ContourChemin.Item(Col + 8, Row).Style.BackColor = Color.White
                        Grid_ContourChemin.Item(Col + 9, Row).Value = "mm"
                    Else
                        Grid_ContourChemin.Item(Col + 7, Row).Value = ""
                        Grid_ContourChemin.Item(Col + 8, Row).Value = ""
                        Grid_ContourChemin.Item(Col + 8, Row).ReadOnly = True
                        Grid_ContourChemin.Item(Col + 8, Row).Style.BackColor = Color.LightGray
                        Grid_ContourChemin.Item(Col + 9, Row).Value = ""
                    End If
                    'MAJ code
                    Grid_ContourChemin.Item(indice, Row).Value = CheminActionCode(Enu_CheminAction.Branchement_arrivée)
                    ' This chains into the pointer block, exactly as for Branchement_départ.
                    Col = 3

                ' Closing the path clears and locks both coordinate slots. Only the thickness
                ' stays available.
                Case CheminAction(Enu_CheminAction.Fermer_chemin)
                    'Ajout ligne si derniere du tableau
                    If Row = Grid_ContourChemin.Rows.Count - 1 Then
                        Grid_ContourChemin.Rows.Add()
                        jumpchange = True
                        ' The action name is written back into the edited row and the new row's
                        ' action cell is left empty. The current cell is then placed back on the
                        ' edited row, all inside the jumpchange guard.
                        Grid_ContourChemin.Item(Col, Row).Value = CheminAction(Enu_CheminAction.Fermer_chemin)
                        Grid_ContourChemin.Item(Col, Row + 1).Value = ""
                        Grid_ContourChemin.CurrentCell = Grid_ContourChemin.Item(Col, Row)
                        jumpchange = False
                    End If
                    ' The clearing below runs whether or not a row was added.
                    Grid_ContourChemin.Item(Col + 1, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 2, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 2, Row).ReadOnly = True
                    Grid_ContourChemin.Item(Col + 2, Row).Style.BackColor = Color.LightGray
                    Grid_ContourChemin.Item(Col + 3, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 4, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 5, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.LightGray
                    Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = True
                    Grid_ContourChemin.Item(Col + 6, Row).Value = ""
                    If Grp_SectionMince.Enabled = True Then
                        Grid_ContourChemin.Item(Col + 7, Row).Value = "Epaisseur"
                        Grid_ContourChemin.Item(Col + 8, Row).Value = epaisseurdefaut
                        Grid_ContourChemin.Item(Col + 8, Row).ReadOnly = False
                        Grid_ContourChemin.Item(Col + 8, Row).Style.BackColor = Color.White
                        Grid_ContourChemin.Item(Col + 9, Row).Value = "mm"
                    Else
                        Grid_ContourChemin.Item(Col + 7, Row).Value = ""
                        Grid_ContourChemin.Item(Col + 8, Row).Value = ""
                        Grid_ContourChemin.Item(Col + 8, Row).ReadOnly = True
                        Grid_ContourChemin.Item(Col + 8, Row).Style.BackColor = Color.LightGray
                        Grid_ContourChemin.Item(Col + 9, Row).Value = ""
                    End If
                    'MAJ code
                    Grid_ContourChemin.Item(indice, Row).Value = CheminActionCode(Enu_CheminAction.Fermer_chemin)
                ' Ending the path follows the same row-adding step as Fermer_chemin. After that,
                ' every slot is emptied and locked, including the thickness.
                Case CheminAction(Enu_CheminAction.Fin_chemin)
                    'Ajout ligne si derniere du tableau
                    If Row = Grid_ContourChemin.Rows.Count - 1 Then
                        Grid_ContourChemin.Rows.Add()
                        jumpchange = True
                        Grid_ContourChemin.Item(Col, Row).Value = CheminAction(Enu_CheminAction.Fin_chemin)
                        Grid_ContourChemin.Item(Col, Row + 1).Value = ""
                        Grid_ContourChemin.CurrentCell = Grid_ContourChemin.Item(Col, Row)
                        jumpchange = False
                    End If
                    Grid_ContourChemin.Item(Col + 1, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 2, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 2, Row).ReadOnly = True
                    Grid_ContourChemin.Item(Col + 2, Row).Style.BackColor = Color.LightGray
                    Grid_ContourChemin.Item(Col + 3, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 4, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 5, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.LightGray
                    Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = True
                    Grid_ContourChemin.Item(Col + 6, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 7, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 8, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 8, Row).ReadOnly = True
                    Grid_ContourChemin.Item(Col + 8, Row).Style.BackColor = Color.LightGray
                    Grid_ContourChemin.Item(Col + 9, Row).Value = ""
                    'MAJ code
                    Grid_ContourChemin.Item(indice, Row).Value = CheminActionCode(Enu_CheminAction.Fin_chemin)
                ' An action name that matches none of the cases leaves the row's slots and code as
                ' they were. The rows are still renumbered below.
                Case Else
            End Select

            'MAJ Indices des points
            For i = 0 To Grid_ContourChemin.Rows.Count - 1
                ' Column 0 shows each row's 1-based number. For example, after a row is added to a
                ' 3-row grid, the rows read 1, 2, 3, 4. Pointer values in column 3 refer to these
                ' numbers.
                Grid_ContourChemin.Item(0, i).Value = i + 1
            Next i

            ' The guard is lowered once the action layout and the renumbering are done.
            jumpchange = False
        End If
        'Modification du n° de pointeur
        If Col = 3 AndAlso (Grid_ContourChemin.Item(1, Row).Value = CheminAction(Enu_CheminAction.Branchement_départ) Or Grid_ContourChemin.Item(1, Row).Value = CheminAction(Enu_CheminAction.Branchement_arrivée)) Then
            jumpchange = True
            ' The pointer is a 1-based row number, as shown in column 0. For example, "4" gives
            ' row index 3. Text that Val cannot read gives 0, which becomes -1.
            Dim indicepoint As Integer = Val(Grid_ContourChemin.Item(Col, Row).Value) - 1
            ' Col is moved back to the action column so that Col+4, Col+5 and Col+6 address the
            ' second slot (columns 5, 6 and 7), using the same offsets as the layout above.
            Col = 1
            Dim actionpointee As Object = Nothing
            ' Only an index inside the grid is read. Any other value leaves actionpointee as
            ' Nothing.
            If indicepoint >= 0 And indicepoint < Grid_ContourChemin.Rows.Count Then actionpointee = Grid_ContourChemin.Item(1, indicepoint).Value
            ' The second slot depends on what the pointed row is. A row of segment type gets a
            ' fraction of the segment length, a row that carries a direction gets a direction
            ' angle, and an arc gets an angle fraction.
            Select Case actionpointee
                ' Targets of segment type (Segment_droit, Segment_droit_relatif,
                ' Segment_droit_vers_point, Branchement_arrivée, Fermer_chemin) get the unitless
                ' "x/Lseg" slot.
                Case Is = CheminAction(Enu_CheminAction.Segment_droit)
                    ' The slot is reset to 0 only when its label changes. For example, moving the
                    ' pointer from one segment row to another keeps the value already typed in
                    ' column 6.
                    If Not Grid_ContourChemin.Item(Col + 4, Row).Value = "x/Lseg" Then
                        Grid_ContourChemin.Item(Col + 4, Row).Value = "x/Lseg"
                        Grid_ContourChemin.Item(Col + 5, Row).Value = "0"
                        Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = False
                        Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.White
                        Grid_ContourChemin.Item(Col + 6, Row).Value = ""
                    End If
                Case Is = CheminAction(Enu_CheminAction.Segment_droit_relatif)
                    If Not Grid_ContourChemin.Item(Col + 4, Row).Value = "x/Lseg" Then
                        Grid_ContourChemin.Item(Col + 4, Row).Value = "x/Lseg"
                        Grid_ContourChemin.Item(Col + 5, Row).Value = "0"
                        Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = False
                        Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.White
                        Grid_ContourChemin.Item(Col + 6, Row).Value = ""
                    End If
                Case Is = CheminAction(Enu_CheminAction.Segment_droit_vers_point)
                    If Not Grid_ContourChemin.Item(Col + 4, Row).Value = "x/Lseg" Then
                        Grid_ContourChemin.Item(Col + 4, Row).Value = "x/Lseg"
                        Grid_ContourChemin.Item(Col + 5, Row).Value = "0"
                        Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = False
                        Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.White
                        Grid_ContourChemin.Item(Col + 6, Row).Value = ""
                    End If
                Case Is = CheminAction(Enu_CheminAction.Branchement_arrivée)
                    If Not Grid_ContourChemin.Item(Col + 4, Row).Value = "x/Lseg" Then
                        Grid_ContourChemin.Item(Col + 4, Row).Value = "x/Lseg"
                        Grid_ContourChemin.Item(Col + 5, Row).Value = "0"
                        Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = False
                        Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.White
                        Grid_ContourChemin.Item(Col + 6, Row).Value = ""
                    End If
                Case Is = CheminAction(Enu_CheminAction.Fermer_chemin)
                    If Not Grid_ContourChemin.Item(Col + 4, Row).Value = "x/Lseg" Then
                        Grid_ContourChemin.Item(Col + 4, Row).Value = "x/Lseg"
                        Grid_ContourChemin.Item(Col + 5, Row).Value = "0"
                        Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = False
                        Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.White
                        Grid_ContourChemin.Item(Col + 6, Row).Value = ""
                    End If
                ' Rotation, Point_départ and Branchement_départ targets get an "Angle direction"
                ' slot in degrees, reset to 0 only when the label changes.
                Case Is = CheminAction(Enu_CheminAction.Rotation)
                    If Not Grid_ContourChemin.Item(Col + 4, Row).Value = "Angle direction" Then
                        Grid_ContourChemin.Item(Col + 4, Row).Value = "Angle direction"
                        Grid_ContourChemin.Item(Col + 5, Row).Value = "0"
                        Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = False
                        Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.White
                        Grid_ContourChemin.Item(Col + 6, Row).Value = "°"
                    End If
                Case Is = CheminAction(Enu_CheminAction.Point_départ)
                    If Not Grid_ContourChemin.Item(Col + 4, Row).Value = "Angle direction" Then
                        Grid_ContourChemin.Item(Col + 4, Row).Value = "Angle direction"
                        Grid_ContourChemin.Item(Col + 5, Row).Value = "0"
                        Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = False
                        Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.White
                        Grid_ContourChemin.Item(Col + 6, Row).Value = "°"
                    End If
                Case Is = CheminAction(Enu_CheminAction.Branchement_départ)
                    If Not Grid_ContourChemin.Item(Col + 4, Row).Value = "Angle direction" Then
                        Grid_ContourChemin.Item(Col + 4, Row).Value = "Angle direction"
                        Grid_ContourChemin.Item(Col + 5, Row).Value = "0"
                        Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = False
                        Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.White
                        Grid_ContourChemin.Item(Col + 6, Row).Value = "°"
                    End If
                ' An arc target gets a unitless "Angle fract." slot.
                Case Is = CheminAction(Enu_CheminAction.Arc_de_cercle)
                    If Not Grid_ContourChemin.Item(Col + 4, Row).Value = "Angle fract." Then
                        Grid_ContourChemin.Item(Col + 4, Row).Value = "Angle fract."
                        Grid_ContourChemin.Item(Col + 5, Row).Value = "0"
                        Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = False
                        Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.White
                        Grid_ContourChemin.Item(Col + 6, Row).Value = ""
                    End If
                ' An out-of-range pointer, or a row whose action matches none of the names above,
                ' is labelled INVALIDE. Its value cell is emptied and locked, and this happens
                ' every time because no label check applies here.
                Case Else
                    Grid_ContourChemin.Item(Col + 4, Row).Value = "INVALIDE"
                    Grid_ContourChemin.Item(Col + 5, Row).Value = ""
                    Grid_ContourChemin.Item(Col + 5, Row).Style.BackColor = Color.LightGray
                    Grid_ContourChemin.Item(Col + 5, Row).ReadOnly = True
                    Grid_ContourChemin.Item(Col + 6, Row).Value = ""
            End Select
            ' The guard is lowered after the second slot has been rewritten.
            jumpchange = False
        End If
        ' Every call that passes the guard and the column filter ends by rebuilding and redrawing
        ' the path, unless CellEndEdit is True. Nested calls that exit on jumpchange never reach
        ' this line.
        If CellEndEdit = False Then BuildAndDraw_Chemin()
    End Sub
#End Region

End Class
