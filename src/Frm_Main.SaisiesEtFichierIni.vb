' Handles the main form's input events: it validates the yU and zU text boxes, reacts to choices
' in the section, property and triangle-count controls, shows the help forms, and reads and writes
' the settings file. Each field that fails validation gets its Tag set to "X". ErrorCount reads
' those marks before the calculate button and unit list are enabled again. The jumpbuild flag is
' shared by the selection handlers so that selection changes made by the code itself are ignored.
' Read_INI fills MODEEXPERT and the menus, Traitement_ModeExpert shows the expert-only controls
' from MODEEXPERT, and Write_INI saves the current menu and unit state back to fileinit.
Imports SectionProperties

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    ' ----------------- Chemin du fichier Init -------------------

    Private Sub Txt_yU_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt_yU.Leave
        Dim retunit As Integer
        Dim retyisov As Double
        ' Any runtime error jumps to the Err label at the end, so the handler stops quietly and
        ' leaves the remaining steps undone.
        On Error GoTo Err

        ' Clears the previous error icon first, so a value that is now valid no longer shows the
        ' old message.
        ErrorProvider.SetError(sender, String.Empty)
        ' The text is checked against the length unit currently chosen in Lst_DataUnits. A return
        ' of 0 means it is accepted, and the parsed number comes back through the last argument.
        retunit = CheckValueTextBox(sender.Text, False, False, 0, False, _
                               False, 0, kLengthUnits(Lst_DataUnits.SelectedIndex), False, retyisov)

        Select Case retunit
            Case 0
                yU = retyisov
                sender.Tag = String.Empty
                ' Clearing this field's mark is not enough on its own: the buttons come back only
                ' when no other text box and no dimension cell is still marked "X".
                If ErrorCount() = 0 Then
                    Btn_CalculateProperties.Enabled = True
                    Lst_DataUnits.Enabled = True
                End If
            Case Else
                ErrorTextBox(sender, retunit, ErrorProvider, False, False, 0, False, False, 0, enu_UnitTypes.Length, "yO", "Entrer une valeur numérique correcte", _
                             "Entrer une valeur numérique correcte", "Valeur hors limites", "Entrer un nombre entier")
                ' The "X" mark is what ErrorCount looks for, so the calculate button stays
                ' disabled until this field is corrected.
                sender.Tag = "X"
                Btn_CalculateProperties.Enabled = False
                Lst_DataUnits.Enabled = False
                Exit Sub
        End Select

        ' Results are refreshed only if the first property value is already filled. They are
        ' recomputed for the new point and drawn in brown, and the overlay checkboxes are cleared
        ' and disabled because they refer to the old results.
        If Trim$(Grid_Properties.Item(Col_PropVal.Index, 0).Value) <> "" Then
            Grid_Properties.DefaultCellStyle.ForeColor = Color.Brown
            FillValues_Grid_Properties(section)
            CHk_DrawTriangles.Checked = False
            CHk_DrawTriangles.Enabled = False
            Chk_CentresGS.Checked = False
            Chk_CentresGS.Enabled = False
            Chk_ANP.Checked = False
            Chk_ANP.Enabled = False
            Chk_ReperePrincipal.Checked = False ' repère principal y et z
            Chk_ReperePrincipal.Enabled = False
        End If

        ' Asks for the plot to be redrawn on the next paint with the new value.
        draw_ImgPlot = True
        Img_Plot.Invalidate()

Err:
    End Sub


    ''' <summary>
    ''' Returns 0 when nothing is marked, 1 when only a text box is marked, and 2 as soon as any
    ''' dimension cell is marked. For example, a marked Txt_zU with clean grid cells gives 1.
    ''' Callers only compare the result with 0.
    ''' </summary>
    Private Function ErrorCount() As Integer

        Dim irow As Integer
        ErrorCount = 0

        If Txt_yU.Tag = "X" Then ErrorCount = 1
        If Txt_zU.Tag = "X" Then ErrorCount = 1
        If Txt_AlphaU.Tag = "X" Then ErrorCount = 1

        For irow = 0 To Grid_Dimensions.Rows.Count - 1
            If Grid_Dimensions.Item(Col_Valeur.Index, irow).Tag = "X" Then
                ErrorCount = 2
                Exit For
            End If
        Next

    End Function

    Private Sub Txt_zU_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Txt_zU.KeyPress
        ' Enter moves focus to the calculate button, so the text box loses focus and its Leave
        ' validation runs.
        If e.KeyChar = Chr(13) Then
            Btn_CalculateProperties.Select()
        End If
    End Sub

    Private Sub Txt_zU_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt_zU.Leave
        Dim retunit As Integer
        Dim retzisov As Double
        On Error GoTo Err

        ErrorProvider.SetError(sender, String.Empty)
        retunit = CheckValueTextBox(sender.Text, False, False, 0, False, _
                               False, 0, kLengthUnits(Lst_DataUnits.SelectedIndex), False, retzisov)

        Select Case retunit
            Case 0
                ' Same steps as the yU handler, this time storing the parsed value in zU.
                zU = retzisov
                sender.Tag = String.Empty
                If ErrorCount() = 0 Then
                    Btn_CalculateProperties.Enabled = True
                    Lst_DataUnits.Enabled = True
                End If
            Case Else
                ErrorTextBox(sender, retunit, ErrorProvider, False, False, 0, False, False, 0, enu_UnitTypes.Length, "zO", "Entrer une valeur numérique correcte", _
                             "Entrer une valeur numérique correcte", "Valeur hors limites", "Entrer un nombre entier")
                sender.Tag = "X"
                Btn_CalculateProperties.Enabled = False
                Lst_DataUnits.Enabled = False
                Exit Sub
        End Select

        If Trim$(Grid_Properties.Item(Col_PropVal.Index, 0).Value) <> "" Then
            Grid_Properties.DefaultCellStyle.ForeColor = Color.Brown
            FillValues_Grid_Properties(section)
            CHk_DrawTriangles.Checked = False
            CHk_DrawTriangles.Enabled = False
            Chk_CentresGS.Checked = False
            Chk_CentresGS.Enabled = False
            Chk_ANP.Checked = False
            Chk_ANP.Enabled = False
            Chk_ReperePrincipal.Checked = False ' repère principal y et z
            Chk_ReperePrincipal.Enabled = False
        End If
        draw_ImgPlot = True
        Img_Plot.Invalidate()

Err:
    End Sub

    Private Sub Txt_AlphaU_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Txt_AlphaU.KeyPress
        If e.KeyChar = Chr(13) Then
            Btn_CalculateProperties.Select()
        End If
    End Sub

    Private Sub Lst_NbTriUser_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Lst_NbTriUser.KeyDown
        ' Every key is suppressed, so the triangle-count list can only be changed with the mouse.
        e.SuppressKeyPress = True
    End Sub

    Private Sub Grid_Sections_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid_Sections.SelectionChanged
        Dim index As Integer
        Dim reponse As MsgBoxResult
        ' jumpbuild is set while the code moves the selection itself, so the events that causes do
        ' not start a new section build.
        If jumpbuild Then Exit Sub
        ' Sous Mono, un clic ou une flèche change la sélection cellule par cellule, avec un
        ' SelectionChanged à chaque pas : les états de passage (deux cellules, ou aucune alors que la
        ' cellule courante est déjà la nouvelle) sont ignorés, le dernier pas construit la section.
        If Grid_Sections.SelectedCells.Count > 1 OrElse (Grid_Sections.SelectedCells.Count = 0 AndAlso Grid_Sections.CurrentCell IsNot Nothing AndAlso Grid_Sections.CurrentCell.ColumnIndex <> previousindex) Then Exit Sub

        ' No cell selected here means the current cell is already the previous column, so that
        ' cell is selected again before its index is read.
        If Grid_Sections.SelectedCells.Count = 0 Then
            Grid_Sections.CurrentCell = Grid_Sections.Item(previousindex, 0)
        End If

        Btn_CalculateProperties.Enabled = True
        Lst_DataUnits.Enabled = True
        ErrorProvider.Clear()

        ' The column index picks the section type. Column 0 loads a contour file and the last
        ' column opens the path-contour editor.
        index = Grid_Sections.SelectedCells(0).ColumnIndex

        If index = 0 Then
            reponse = MsgBox("Charger une section à partir d'un Fichier Contour?", MsgBoxStyle.OkCancel, APPTITLE)
            If reponse = MsgBoxResult.Cancel Then
                ' On cancel the previous column is reselected with jumpbuild raised, so that
                ' selection change is ignored and nothing is rebuilt.
                jumpbuild = True
                Grid_Sections.Item(index, 0).Selected = False
                Grid_Sections.CurrentCell = Grid_Sections.Item(previousindex, 0)
                jumpbuild = False
                Exit Sub
            Else
                ' Clears the current contour before Treat_GridSectionsClick loads a new one from
                ' file.
                contour = Nothing
            End If

        ElseIf index = Grid_Sections.Columns.Count - 1 Then
            reponse = MsgBox("Créer/Editer un Contour Chemin et charger la section?", MsgBoxStyle.OkCancel, APPTITLE)
            If reponse = MsgBoxResult.Cancel Then
                jumpbuild = True
                Grid_Sections.Item(index, 0).Selected = False
                Grid_Sections.CurrentCell = Grid_Sections.Item(previousindex, 0)
                jumpbuild = False
                Exit Sub
            Else
                ' The main form is hidden before the contour editor is handled in
                ' Treat_GridSectionsClick.
                Me.Hide()
            End If
        End If

        Treat_GridSectionsClick(index)
    End Sub

    Private Sub Grid_Properties_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid_Properties.MouseEnter
        Grid_Properties.Select()
    End Sub

    Private Sub Grid_Properties_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid_Properties.SelectionChanged
        Dim index As Integer
        Dim premier_car As String
        Dim numpoint As Integer
        Dim premier_car1 As String
        Dim numtri As Integer
        Dim sumx As Double
        Dim xmoy As Double
        Dim sumy As Double
        Dim ymoy As Double

        If jumpbuild Then Exit Sub
        ' Point highlighting is reset to 0 on each selection, so it shows only when the selected
        ' row asks for it.
        axesandpoints.drawPointsExtremes = 0

        If Grid_Properties.SelectedCells.Count = 0 Then
            Exit Sub
        End If

        index = Grid_Properties.SelectedCells(0).RowIndex

        ' Rows before 59 are treated as extreme-point rows: a name starting with "n" and a
        ' positive value make that value the point number to highlight.
        If index < 59 Then
            premier_car = Mid$(Grid_Properties.Item(Col_PropName.Index, index).Value, 1, 1)
            If premier_car = "n" Then
                numpoint = Val(Grid_Properties.Item(Col_PropVal.Index, index).Value)
                If numpoint > 0 Then  '---> sinon on suppose que c'est n° triangle
                    axesandpoints.drawPointsExtremes = numpoint
                End If
            End If
        Else
            ' From row 59 on, a row named with "n" holds a triangle number, and its centroid is
            ' highlighted. This only happens when the mesh has triangles.
            premier_car1 = Mid$(Grid_Properties.Item(Col_PropName.Index, index).Value, 1, 1)
            If premier_car1 = "n" Then
                If mesh.triangles.nbtriangles <> 0 Then
                    numtri = Val(Grid_Properties.Item(Col_PropVal.Index, index).Value)
                    axesandpoints.drawPointsExtremes = -1
                    ' The centroid is the mean of the three vertex coordinates. For example, x
                    ' values 0, 3 and 6 give 3. Mesh x is stored as the plot's y and mesh y as its
                    ' z, with drawPointsExtremes set to -1.
                    sumx = mesh.nodes.x(mesh.triangles.vertices(numtri, 1)) + mesh.nodes.x(mesh.triangles.vertices(numtri, 2)) + mesh.nodes.x(mesh.triangles.vertices(numtri, 3))
                    xmoy = sumx / 3
                    axesandpoints.yPointExtreme = xmoy
                    sumy = mesh.nodes.y(mesh.triangles.vertices(numtri, 1)) + mesh.nodes.y(mesh.triangles.vertices(numtri, 2)) + mesh.nodes.y(mesh.triangles.vertices(numtri, 3))
                    ymoy = sumy / 3
                    axesandpoints.zPointExtreme = ymoy
                End If
            End If
        End If
        Img_Plot.Invalidate()
    End Sub

    Private Sub Lst_NbTriUser_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lst_NbTriUser.SelectedIndexChanged
        On Error GoTo Err

        ' A new triangle count makes the shown results stale, so they are refreshed the same way
        ' as after a yU or zU change.
        If Trim$(Grid_Properties.Item(Col_PropVal.Index, 0).Value) <> "" Then
            Grid_Properties.DefaultCellStyle.ForeColor = Color.Brown
            FillValues_Grid_Properties(section)
            CHk_DrawTriangles.Checked = False
            CHk_DrawTriangles.Enabled = False
            Chk_CentresGS.Checked = False
            Chk_CentresGS.Enabled = False
            Chk_ANP.Checked = False
            Chk_ANP.Enabled = False
            Chk_ReperePrincipal.Checked = False ' repère principal y et z
            Chk_ReperePrincipal.Enabled = False
        End If

        draw_ImgPlot = True
        Img_Plot.Invalidate()

Err:
    End Sub

    Private Sub Btn_FichierContour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_FichierContour.Click
        ' Clears jumpbuild and selects column 0, so Grid_Sections_SelectionChanged runs and asks
        ' whether to load a contour file.
        jumpbuild = False
        index_section = 0
        Grid_Sections.CurrentCell = Grid_Sections.Rows(0).Cells(index_section)
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        jumpbuild = False
        ' Selects the last column, so the selection handler offers to create or edit a path
        ' contour.
        index_section = Grid_Sections.Columns.Count - 1
        Grid_Sections.CurrentCell = Grid_Sections.Rows(0).Cells(index_section)
    End Sub

    Private Sub Img_Plot_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Img_Plot.MouseEnter
        survolImgPlot = True
    End Sub

    Private Sub Img_Plot_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Img_Plot.MouseLeave
        survolImgPlot = False
        ' When the pointer leaves the plot, the triangle information and the hover fill are
        ' cleared and the plot is redrawn without them.
        DisplayInfoTri(0)
        TriFillBrush = Nothing
        Img_Plot.Invalidate()
    End Sub

    Private Sub Menu_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu_Help.Click
        Frm_Help.Show()
    End Sub

    Private Sub Btn_Help_Section_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Help_Section.Click
        Frm_Help_Section.Show()

    End Sub

    Public Sub Traitement_ModeExpert()
        ' Menu_ParamCalcul is always shown, while the image, the GEO import and export menus and
        ' CheckBox1 follow MODEEXPERT.
        img_Expert.Visible = MODEEXPERT
        Menu_ParamCalcul.Visible = True
        Menu_ImportGEO.Visible = MODEEXPERT
        Menu_ExportGEO.Visible = MODEEXPERT
        CheckBox1.Visible = MODEEXPERT
    End Sub

    '---------------------------------------------------------------------------------
    '   Créer le fichier INI
    '---------------------------------------------------------------------------------
    Public Sub Write_INI()
        Dim ifile As Integer
        Dim i As Integer
        Dim linelist As New List(Of String)

        ' The units are saved in upper case, and Read_INI maps "MM" to index 0 and any other value
        ' to index 1.
        linelist.Add("UNITS = " & UCase(Lst_DataUnits.Text))

        ' If neither language menu is checked, no LANGUAGE line is written and Read_INI keeps its
        ' default.
        If Menu_LangF.Checked Then
            linelist.Add("LANGUAGE = " & Menu_LangF.Text)
        ElseIf Menu_LangUK.Checked Then
            linelist.Add("LANGUAGE = " & Menu_LangUK.Text)
        End If

        If Menu_NewVersionAuto.Checked Then
            linelist.Add("VERSIONCTRL = YES")
        Else
            linelist.Add("VERSIONCTRL = NO")
        End If
        ' The CRC line includes a value derived from MODEEXPERT. Read_INI turns on expert mode
        ' only when this line's content matches one fixed string exactly.
        linelist.Add("CRC = a$d#7Ia538" & CStr(Math.Abs(Val(MODEEXPERT)) + 2) & "pa53z$14G&a89")

        ifile = FreeFile()
        ' Output mode replaces the whole file, so only the keys built above remain after saving.
        FileOpen(ifile, fileinit, OpenMode.Output)
        For i = 0 To linelist.Count - 1
            PrintLine(ifile, linelist.Item(i))
        Next i

        FileClose(ifile)
    End Sub

    '---------------------------------------------------------------------------------
    '   Lecture fichier INI
    '---------------------------------------------------------------------------------
    Public Sub Read_INI()
        Dim NewLine As String
        Dim ipos As Integer
        Dim CaptionIn As String
        Dim ContentIn As String
        Dim ifile As Integer

        ' Defaults are set before reading, so any key missing from the file keeps its default.
        ' There is no error handling here, so a missing file makes FileOpen raise to the caller.
        ifile = FreeFile()
        MODEEXPERT = False
        Menu_LangF.Checked = True
        Lst_DataUnits.SelectedIndex = 0

        FileOpen(ifile, fileinit, OpenMode.Input)
        While Not EOF(ifile)

            NewLine = LineInput(ifile)
            ' The line is split at the first "=". Lines without one are skipped, and unknown keys
            ' fall through the Select.
            ipos = InStr(NewLine, "=")
            If ipos > 0 Then
                ' Key names are trimmed and made upper case, so "units = mm" gives key "UNITS" and
                ' content "mm", which selects index 0.
                CaptionIn = UCase(Trim(Mid(NewLine, 1, ipos - 1)))
                ContentIn = Trim(Mid(NewLine, ipos + 1))

                Select Case CaptionIn
                    Case "UNITS"
                        If UCase(ContentIn) = "MM" Then
                            Lst_DataUnits.SelectedIndex = 0
                        Else
                            Lst_DataUnits.SelectedIndex = 1
                        End If
                    Case "LANGUAGE"
                        If UCase(ContentIn) = "F" Then
                            Menu_LangF.Checked = True
                        Else
                            Menu_LangF.Checked = True
                        End If
                    Case "VERSIONCTRL"
                        If UCase(ContentIn) = "YES" Then
                            Menu_NewVersionAuto.Checked = True
                        Else
                            Menu_NewVersionAuto.Checked = False
                        End If
                    Case "CRC"
                        ' The CRC content is compared with case preserved, unlike the other
                        ' values, which are compared after UCase.
                        If ContentIn = "a$d#7Ia5383pa53z$14G&a89" Then
                            MODEEXPERT = True
                        Else
                            MODEEXPERT = False
                        End If
                End Select
            End If
        End While
        FileClose(ifile)
    End Sub

    Private Sub Btn_Help_Contour_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Help_Contour.Click
        Frm_Help_FichierContour.Show()
    End Sub

    Private Sub Btn_Help_Dessin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Help_Dessin.Click
        Frm_Help_DessinSection.Show()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Frm_Help_Affichage.Show()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Frm_Help_ParametresCalcul.Show()
    End Sub

End Class
