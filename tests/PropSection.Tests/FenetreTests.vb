Imports System.Drawing
Imports System.Reflection

''' <summary>
''' Main window: defining, viewing and setting up a section, each job through the window's own
''' handlers (clicks on the strip, grid edits, menus, check boxes, mouse on the drawing).
''' </summary>
Public Class FenetreTests
    ''' <summary>
    ''' Instance flags, public and non-public, let the tests read private fields and call the form's
    ''' private event handlers by name.
    ''' </summary>
    Private Const BF = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    Private Shared Function Champ(o As Object, nom As String) As Object
        ' GetField returns Nothing for an unknown name, so a misspelt field fails here with a null
        ' reference rather than an assertion.
        Return o.GetType().GetField(nom, BF).GetValue(o)
    End Function

    Private Shared Sub Appel(o As Object, nom As String, ParamArray args() As Object)
        o.GetType().GetMethod(nom, BF).Invoke(o, args)
    End Sub

    ''' <summary>Scrolls the strip to a picture (Mono's scroll bar handler) and clicks on it.</summary>
    Private Shared Sub Cliquer(f As Frm_Main, col As Integer)
        Dim g = f.Grid_Sections
        ' The scroll offset is the sum of the widths of the columns before col, which brings that
        ' column to the left edge. For example, col 3 with columns 80 wide scrolls by 240.
        Appel(g, "OnHScrollBarScroll", g, New ScrollEventArgs(ScrollEventType.ThumbPosition, Enumerable.Range(0, col).Sum(Function(i) g.Columns(i).Width)))
        Dim r = g.GetCellDisplayRectangle(col, 0, False)
        ' The press lands at the centre of the cell's visible rectangle. Both down and up are sent
        ' so that the grid completes its click and selects the cell.
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
        Appel(g, "OnMouseDown", e)
        Appel(g, "OnMouseUp", e)
    End Sub

    ''' <summary>Types a value in a cell of the dimensions grid and leaves the cell.</summary>
    Private Shared Sub Saisir(f As Frm_Main, ligne As Integer, texte As String)
        With f.Grid_Dimensions
            .CurrentCell = .Item(1, ligne)
            .BeginEdit(True)
            .EditingControl.Text = texte
            ' EndEdit commits the typed text, which runs the grid's validation and redraw handlers
            ' as a real edit would.
            .EndEdit()
        End With
    End Sub

    ''' <summary>Mean of one coordinate (m.nodes.x or m.nodes.y) over the corners of triangle t.</summary>
    Private Shared Function Centre(m As STR_MESH, coord As Double(), t As Integer) As Double
        ' Corners are read from vertices(t, 1) to vertices(t, 3), and the coordinate array is
        ' indexed by node number.
        Return (coord(m.triangles.vertices(t, 1)) + coord(m.triangles.vertices(t, 2)) + coord(m.triangles.vertices(t, 3))) / 3
    End Function

    Private Shared Function Ligne(f As Frm_Main, notation As String) As Integer
        For i = 0 To f.Grid_Properties.Rows.Count - 1
            ' The notation is the first space-separated word of the property name. An unknown
            ' notation throws instead of returning a row.
            If Split(CStr(f.Grid_Properties(f.Col_PropName.Index, i).Value))(0) = notation Then Return i
        Next
        Throw New ArgumentException(notation)
    End Function

    Private Shared Function Prop(f As Frm_Main, notation As String) As String
        Return Trim(CStr(f.Grid_Properties(f.Col_PropVal.Index, Ligne(f, notation)).Value))
    End Function

    ''' <summary>A fingerprint of Img_Plot as its Paint handler draws it now.</summary>
    Private Shared Function Dessin(f As Frm_Main) As Long
        Dim b As New Bitmap(f.Img_Plot.Width, f.Img_Plot.Height)
        f.Img_Plot.DrawToBitmap(b, New Rectangle(0, 0, b.Width, b.Height))
        Dim h As Long = 0
        ' Every second pixel in each direction is folded into a base-31 hash mod 1000000007. The
        ' value is only compared with other calls, never with a fixed number.
        For x = 0 To b.Width - 1 Step 2
            For y = 0 To b.Height - 1 Step 2
                h = (h * 31 + b.GetPixel(x, y).ToArgb()) Mod 1000000007L
            Next
        Next
        Return h
    End Function

    Private Shared Sub Souris(f As Frm_Main, evenement As String, bouton As MouseButtons, x As Integer, y As Integer)
        ' The handler name is "Img_Plot_" plus the event name, and only MouseWheel gets a delta of
        ' 120, one notch.
        Appel(f, "Img_Plot_" & evenement, f.Img_Plot, New MouseEventArgs(bouton, 1, x, y, If(evenement = "MouseWheel", 120, 0)))
    End Sub

    <Fact>
    Public Sub ChaqueFormeDuBandeauSeConstruitSeDessineEtSeCalcule()
        Dim f = UI.MainForm()
        UI.Messages.Clear()
        UI.Run(Sub()
                   ' Columns 1 to 19 are the shapes of the strip. Each must build a contour, cotes
                   ' and a temp.cont with the same node count, and each must calculate a positive
                   ' area.
                   For col = 1 To 19
                       Cliquer(f, col)
                       Assert.Equal(col, f.Grid_Sections.SelectedCells.Cast(Of DataGridViewCell).Single().ColumnIndex)
                       Assert.True(f.contour.nodes.nbnodes > 3, "colonne " & col)
                       Assert.True(f.cotation_param.nbcotes > 0 AndAlso f.Grid_Dimensions.Rows.Count > 0, "colonne " & col)
                       Dim cont = File.ReadAllLines(Path.Combine(Dossiers.temp, "temp.cont"))
                       Assert.Equal(f.contour.nodes.nbnodes, CInt(cont(1).Split(" "c)(0)))
                       f.Btn_CalculateProperties.PerformClick()
                       Assert.True(f.mesh.triangles.nbtriangles > 0 AndAlso Val(Prop(f, "A")) > 0, "colonne " & col)
                       ' Rectangle 300 x 150 mm.
                       If col = 1 Then Assert.Equal(450.0, Val(Prop(f, "A")), 2)
                   Next
                   ' Going back to STARTINDEXSECTION must bring back its default first dimension
                   ' of 300.
                   Cliquer(f, STARTINDEXSECTION)
                   Assert.Equal("300", CStr(f.Grid_Dimensions(1, 0).Value))
                   Application.DoEvents()
               End Sub)
        Assert.Empty(UI.Messages)
    End Sub

    <Fact>
    Public Sub UneCoteSaisieRedessineLaSectionEtLesReglesDeLaFormeBloquentLeCalcul()
        Dim f = UI.MainForm()
        UI.Messages.Clear()
        UI.Run(Sub()
                   Cliquer(f, 5)
                   Saisir(f, 0, "400")
                   Dim n = f.contour.nodes.nbnodes
                   ' The node arrays are read from index 1, so Skip(1).Take(n) keeps exactly the n
                   ' nodes. The entered 400 mm gives a z extent of 40 cm.
                   Dim z = f.contour.nodes.y.Skip(1).Take(n)
                   Assert.Equal(40.0, z.Max() - z.Min(), 3)
                   Saisir(f, 2, "abc")
                   ' A non-numeric entry is flagged with Tag "X" and an error text in column 2. It
                   ' disables calculation, OK and the unit list until a number is typed.
                   Assert.Equal("X", f.Grid_Dimensions(1, 2).Tag)
                   Assert.Equal("Entrer une valeur numérique correcte", f.Grid_Dimensions(2, 2).ErrorText)
                   Assert.False(f.Btn_CalculateProperties.Enabled Or f.Btn_OKDimensions.Enabled Or f.Lst_DataUnits.Enabled)
                   Saisir(f, 2, "300")
                   Assert.True(f.Btn_CalculateProperties.Enabled)
                   ' 300 is numeric, so the buttons come back, but the shape rules refuse the
                   ' dimensions. No area is shown, and the first message puts "-->" in front of
                   ' the broken rule.
                   f.Btn_CalculateProperties.PerformClick()
                   Assert.Equal("", Prop(f, "A"))
                   Saisir(f, 2, "10.7")
                   ' Row 0 is put back to 300 so the shape keeps its usual dimensions.
                   Saisir(f, 0, "300")
                   Application.DoEvents()
               End Sub)
        Assert.Equal(2, UI.Messages.Count)
        Assert.All(UI.Messages, Sub(m) Assert.StartsWith("Dimensions non valides" & vbCr & vbCr & "Conditions à respecter :", m))
        Assert.Contains(vbCr & "-->  h > 2tf + 2r", UI.Messages(0))
        Assert.Contains(vbCr & "      b > tw + 2r", UI.Messages(0))
    End Sub

    <Fact>
    Public Sub LUniteDesCotesEtLaDensiteDesArcsRefontLaSection()
        Dim f = UI.MainForm()
        UI.Run(Sub()
                   Cliquer(f, 5)
                   f.Lst_DataUnits.SelectedIndex = 1
                   ' Choosing cm converts the shown 300 mm to 30 cm, and the frame unit label
                   ' follows.
                   Assert.Equal({"30", "cm"}, {CStr(f.Grid_Dimensions(1, 0).Value), CStr(f.Grid_Dimensions(2, 0).Value)})
                   Assert.Equal("cm", f.Lbl_UnityU.Text)
                   f.Lst_DataUnits.SelectedIndex = 0
                   Assert.Equal({"300", "mm"}, {CStr(f.Grid_Dimensions(1, 0).Value), CStr(f.Grid_Dimensions(2, 0).Value)})
                   Dim noeuds As New List(Of Integer)
                   ' The clicks go 1, 4, 4, 2, so the list holds node counts for densities 1, 4, 4
                   ' and 2. After each click, only the menu clicked is checked.
                   For Each m In {f.Menu_Densité1, f.Menu_Densité4, f.Menu_Densité4, f.Menu_Densité2}
                       m.PerformClick()
                       noeuds.Add(f.contour.nodes.nbnodes)
                       Assert.Equal({m}, {f.Menu_Densité1, f.Menu_Densité2, f.Menu_Densité3, f.Menu_Densité4}.Where(Function(i) i.Checked))
                   Next
                   ' More density gives more nodes (1 < 2 < 4), and repeating density 4 keeps the
                   ' same count.
                   Assert.True(noeuds(0) < noeuds(3) AndAlso noeuds(3) < noeuds(1) AndAlso noeuds(2) = noeuds(1), String.Join(" ", noeuds))
                   ' The last click, Menu_Densité2, leaves LEVEL at 2.
                   Assert.Equal(2, LEVEL)
                   Application.DoEvents()
               End Sub)
    End Sub

    <Fact>
    Public Sub RepereUtilisateurMaillageEtOptionsDeCalcul()
        Dim f = UI.MainForm()
        UI.Messages.Clear()
        UI.Run(Sub()
                   Cliquer(f, 5)
                   f.Btn_CalculateProperties.PerformClick()
                   Dim iz = Val(Prop(f, "Iz")), it6 = Prop(f, "It")
                   f.Txt_yU.Text = "y"
                   Appel(f, "Txt_yU_Leave", f.Txt_yU, EventArgs.Empty)
                   Assert.Equal("Entrer une valeur numérique correcte", f.ErrorProvider.GetError(f.Txt_yU))
                   f.Txt_yU.Text = "0"
                   Appel(f, "Txt_yU_Leave", f.Txt_yU, EventArgs.Empty)
                   f.Txt_AlphaU.Text = "200"
                   Appel(f, "Txt_AlphaU_Leave", f.Txt_AlphaU, EventArgs.Empty)
                   ' Angles outside −180° to 180° are refused, and this keeps calculation disabled
                   ' until a valid angle is entered.
                   Assert.Equal("Valeur hors limites : -180 ° <= α <= 180 °", f.ErrorProvider.GetError(f.Txt_AlphaU))
                   Assert.False(f.Btn_CalculateProperties.Enabled)
                   f.Txt_AlphaU.Text = "90"
                   Appel(f, "Txt_AlphaU_Leave", f.Txt_AlphaU, EventArgs.Empty)
                   Assert.Equal("", f.ErrorProvider.GetError(f.Txt_AlphaU))
                   ' Brown text marks results that no longer match the inputs, and then the
                   ' triangle drawing is unavailable. A new calculation turns the text black.
                   Assert.Equal(Color.Brown, f.Grid_Properties.DefaultCellStyle.ForeColor)
                   Assert.False(f.CHk_DrawTriangles.Enabled Or f.CHk_DrawTriangles.Checked)
                   f.Btn_CalculateProperties.PerformClick()
                   Assert.Equal(Color.Black, f.Grid_Properties.DefaultCellStyle.ForeColor)
                   ' With the frame turned by 90°, Iy about Oy is the former Iz.
                   Assert.Equal(iz, Val(Prop(f, "Iy")), 1)
                   ' Any change of the triangle count marks the results stale again. Adding Count
                   ' − 1 later steps back, so with 3 items, index 2 goes to 0 and back to 2.
                   f.Lst_NbTriUser.SelectedIndex = (f.Lst_NbTriUser.SelectedIndex + 1) Mod f.Lst_NbTriUser.Items.Count
                   Assert.Equal(Color.Brown, f.Grid_Properties.DefaultCellStyle.ForeColor)
                   f.Txt_AlphaU.Text = "0"
                   Appel(f, "Txt_AlphaU_Leave", f.Txt_AlphaU, EventArgs.Empty)
                   f.Lst_NbTriUser.SelectedIndex = (f.Lst_NbTriUser.SelectedIndex + f.Lst_NbTriUser.Items.Count - 1) Mod f.Lst_NbTriUser.Items.Count
                   ' Options > Paramètres de calcul: 6 nodes without bandwidth reduction is refused.
                   f.Menu_RedBandWidth.PerformClick()
                   Assert.Equal("Pas de réduction de largeur de bande", f.Lbl_ReduceBand.Text)
                   f.Btn_CalculateProperties.PerformClick()
                   Assert.Equal(Color.Brown, f.Grid_Properties.DefaultCellStyle.ForeColor)
                   f.Menu_Elem3.PerformClick()
                   f.Menu_Elem3.PerformClick() ' the item already checked stays checked
                   Assert.True(f.Menu_Elem3.Checked And Not f.Menu_Elem6.Checked)
                   Assert.Equal("Eléments triangles à 3 noeuds", f.Lbl_NbNoeudsElem.Text)
                   f.Btn_CalculateProperties.PerformClick()
                   ' With 3-node triangles, It must differ from the 6-node value yet stay
                   ' positive.
                   Assert.NotEqual(it6, Prop(f, "It"))
                   Assert.True(Val(Prop(f, "It")) > 0)
                   f.Menu_Elem6.PerformClick()
                   f.Menu_RedBandWidth.PerformClick()
                   Assert.True(f.Menu_Elem6.Checked And f.Menu_RedBandWidth.Checked And Not f.Menu_Elem3.Checked)
                   Assert.Equal("Réduction de largeur de bande", f.Lbl_ReduceBand.Text)
                   Application.DoEvents()
               End Sub)
        ' The two messages are expected in this order, and there must be no others.
        Assert.Equal({"Le temps de calcul pourra être plus long",
                      "Réduction de largeur de bande obligatoire avec des triangles à 6 noeuds (calcul pouvant être très long)"}, UI.Messages)
    End Sub

    <Fact>
    Public Sub LAffichageLeZoomEtLInspectionDuDessin()
        Dim f = UI.MainForm()
        UI.Run(Sub()
                   Cliquer(f, 5)
                   f.Btn_CalculateProperties.PerformClick()
                   For Each c In {f.Chk_DessinAvecCotation, f.CHk_DrawTriangles, f.Chk_RepereInitial, f.Chk_RepereUtilisateur,
                                  f.Chk_ReperePrincipal, f.Chk_ANP, f.Chk_CentresGS}
                       ' Each check box must change the drawing, and the check compares the
                       ' toggled fingerprint with the one after toggling back.
                       Dim avant = Dessin(f)
                       c.Checked = Not c.Checked
                       Dim apres = Dessin(f)
                       c.Checked = Not c.Checked
                       Assert.True(apres <> avant AndAlso apres <> Dessin(f), c.Name)
                   Next
                   Souris(f, "MouseWheel", MouseButtons.None, 10, 10)
                   ' One wheel notch multiplies the zoom by 1.12.
                   Assert.Equal(1.12, CDbl(Champ(f, "Zoom")), 6)
                   Souris(f, "MouseMove", MouseButtons.None, 100, 100)
                   ' A move with no button sets the anchor, and right-dragging from (100,100) to
                   ' (150,120) shifts the view by 50 and 20.
                   Souris(f, "MouseMove", MouseButtons.Right, 100, 100)
                   Souris(f, "MouseMove", MouseButtons.Right, 150, 120)
                   Assert.Equal({50.0, 20.0}, {CDbl(Champ(f, "ShiftX")), CDbl(Champ(f, "ShiftY"))})
                   ' A double-click restores zoom 1 and zero shift.
                   Souris(f, "MouseDoubleClick", MouseButtons.Left, 0, 0)
                   Assert.Equal({1.0, 0.0, 0.0}, {CDbl(Champ(f, "Zoom")), CDbl(Champ(f, "ShiftX")), CDbl(Champ(f, "ShiftY"))})
                   Dim largeur = Function() Champ(f, "selection").x2 - Champ(f, "selection").x1
                   Dim plein As Double = largeur()
                   Souris(f, "MouseMove", MouseButtons.None, 0, 0)
                   ' A left drag draws a box from (150,50) to (200,150). Releasing zooms to the
                   ' box, so the visible width falls below half.
                   Souris(f, "MouseMove", MouseButtons.Left, 150, 50)
                   Souris(f, "MouseMove", MouseButtons.Left, 200, 150)
                   Souris(f, "MouseMove", MouseButtons.None, 200, 150)
                   Assert.True(largeur() < plein / 2)
                   Souris(f, "MouseDoubleClick", MouseButtons.Left, 0, 0)
                   Assert.Equal(plein, largeur(), 6)
                   ' The small picture painting last must leave the plot's scale to the click.
                   f.Img_Plot.Refresh()
                   ' Height along a vertical cote written horizontally, radius along its leader.
                   Dim textes As STR_TEXT() = Champ(f, "mydrawing").layers(1).texts
                   ' Text angles in layer 1: the vertical cote "300" is written at 0°, and the
                   ' radius "15" at −45° along its leader.
                   Assert.Equal({0.0, -45.0}, {"300", "15"}.Select(Function(x) Math.Round(textes.First(Function(tx) tx.text = x).angle, 6)))
                   Dim p = Champ(f, "MyParAff"), m = f.mesh, t = 100
                   f.Img_ParamSection.Refresh()
                   ' xEcran and yEcran turn the centroid of triangle 100 into plot pixels, so the
                   ' click lands inside that triangle.
                   Dim px = CInt(xEcran(p, Centre(m, m.nodes.x, t))), py = CInt(yEcran(p, Centre(m, m.nodes.y, t)))
                   Souris(f, "MouseClick", MouseButtons.Left, px, py)
                   Assert.True(f.Lbl_InfoTri.Visible)
                   Assert.StartsWith("Triangle n°100" & vbLf, f.Lbl_InfoTri.Text)
                   Assert.Contains(vbLf & "ω = ", f.Lbl_InfoTri.Text)
                   ' Below the pointer, or the label takes the pointer and MouseLeave hides it.
                   Assert.True(f.Lbl_InfoTri.Top > f.PointToClient(f.Img_Plot.PointToScreen(New Point(px, py))).Y + 10)
                   Appel(f, "Img_Plot_MouseLeave", f.Img_Plot, EventArgs.Empty)
                   Assert.False(f.Lbl_InfoTri.Visible)
                   ' Selecting the nvzsup row makes drawPointsExtremes that node number. Selecting
                   ' nωmax sets it to −1 and puts the centroid of triangle tmax in yPointExtreme.
                   f.Grid_Properties.CurrentCell = f.Grid_Properties(f.Col_PropVal.Index, Ligne(f, "nvzsup"))
                   Assert.Equal(CInt(Prop(f, "nvzsup")), CInt(Champ(f, "axesandpoints").drawPointsExtremes))
                   Dim tmax = CInt(Prop(f, "nωmax"))
                   f.Grid_Properties.CurrentCell = f.Grid_Properties(f.Col_PropVal.Index, Ligne(f, "nωmax"))
                   Dim a = Champ(f, "axesandpoints")
                   Assert.Equal(-1, CInt(a.drawPointsExtremes))
                   Assert.Equal(Centre(m, m.nodes.x, tmax), CDbl(a.yPointExtreme), 6)
                   ' A tube: its hole stays drawn when a triangle is coloured.
                   Cliquer(f, 4)
                   f.Btn_CalculateProperties.PerformClick()
                   f.Img_Plot.Refresh()
                   p = Champ(f, "MyParAff") : m = f.mesh
                   Souris(f, "MouseClick", MouseButtons.Left, CInt(xEcran(p, Centre(m, m.nodes.x, 1))), CInt(yEcran(p, Centre(m, m.nodes.y, 1))))
                   Assert.StartsWith("Triangle n°1" & vbLf, f.Lbl_InfoTri.Text)
                   f.Img_Plot.Refresh()
                   Dim polygones As STR_POLYGON() = Champ(f, "mydrawing").layers(1).polygons
                   ' After a triangle is coloured, the outer boundary and the hole remain as 2
                   ' bordered unfilled polygons, plus 1 filled one.
                   Assert.Equal({2, 1}, {polygones.Count(Function(q) q.bordered AndAlso Not q.filled), polygones.Count(Function(q) q.filled)})
                   Cliquer(f, STARTINDEXSECTION)
                   Application.DoEvents()
               End Sub)
    End Sub

    <Fact>
    Public Sub ReinitialiserParametresDuProjetFichierIniEtQuitter()
        Dim f = UI.MainForm()
        UI.Messages.Clear()
        UI.Run(Sub()
                   Cliquer(f, 5)
                   f.Btn_CalculateProperties.PerformClick()
                   Assert.NotEqual("", Prop(f, "A"))
                   f.Btn_InitProperties.PerformClick()
                   ' Btn_InitProperties empties the results and disables the triangle drawing and
                   ' printing of results.
                   Assert.Equal("", Prop(f, "A"))
                   Assert.False(f.CHk_DrawTriangles.Enabled Or f.Menu_PrintResults.Enabled)

                   f.Menu_ParametresProjet.PerformClick()
                   Dim pp = PropSection.My.MyProject.Forms.Frm_ParamProjet
                   pp.txt_SectionName.Text = "Poutre P1"
                   pp.Btn_OK.PerformClick()
                   ' OK copies the name into MyIdentity.Section and hides the form. The test then
                   ' empties Section so later checks start without a name.
                   Assert.Equal("Poutre P1", MyIdentity.Section)
                   Assert.False(pp.Visible)
                   MyIdentity.Section = ""

                   ' The .ini is written when the window closes and read back at the next start.
                   Dim ini = CStr(Champ(f, "fileinit"))
                   f.Lst_DataUnits.SelectedIndex = 1
                   f.Menu_NewVersionAuto.PerformClick()
                   ' The close handler writes the .ini: units, language, version check and a fixed
                   ' CRC line.
                   Appel(f, "Frm_Main_FormClosed", f, New FormClosedEventArgs(CloseReason.UserClosing))
                   Assert.Equal({"UNITS = CM", "LANGUAGE = F", "VERSIONCTRL = YES", "CRC = a$d#7Ia5382pa53z$14G&a89"}, File.ReadAllLines(ini))
                   f.Lst_DataUnits.SelectedIndex = 0
                   f.Menu_NewVersionAuto.PerformClick()
                   ' The window is set back to mm with the version check toggled off before
                   ' Read_INI, so the assertions show values that come from the file.
                   f.Read_INI()
                   Assert.Equal("cm", f.Lst_DataUnits.Text)
                   Assert.True(f.Menu_NewVersionAuto.Checked And f.Menu_LangF.Checked And Not MODEEXPERT)
                   MODEEXPERT = True
                   ' MODEEXPERT is saved while true and cleared before reading back, so only the
                   ' file can make it true again.
                   Appel(f, "Frm_Main_FormClosed", f, New FormClosedEventArgs(CloseReason.UserClosing))
                   MODEEXPERT = False
                   f.Read_INI()
                   Assert.True(MODEEXPERT)
                   MODEEXPERT = False
                   f.Lst_DataUnits.SelectedIndex = 0
                   f.Menu_NewVersionAuto.PerformClick()
                   Appel(f, "Frm_Main_FormClosed", f, New FormClosedEventArgs(CloseReason.UserClosing))
                   Assert.Equal("UNITS = MM", File.ReadAllLines(ini)(0))

                   ' Cancel is queued as the reply to the quit question, so the window must stay
                   ' visible, and the question is the last message.
                   UI.Answers.Enqueue(DialogResult.Cancel)
                   f.Menu_Quitter.PerformClick()
                   Assert.True(f.Visible)
                   Application.DoEvents()
               End Sub)
        Assert.Equal("Voulez-vous quitter l'application?", UI.Messages.Last())
    End Sub

End Class
