Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' The Excel exports, read back from the cells of the last workbook the Excel stand-in opened.
''' </summary>
Public Class ExportExcelTests

    ''' <summary>
    ''' Each export adds a workbook to Excel.Workbooks.Ouverts, so sheet 1 of the last one is the
    ''' export that was just run.
    ''' </summary>
    Private Shared Function Feuille() As Excel.Worksheet
        Return Excel.Workbooks.Ouverts.Last().Worksheets(1)
    End Function

    <Fact>
    Public Sub ExporterProprietesEcritLeRepereEtLaGrilleDesResultats()
        Dim f = UI.MainForm()
        UI.Messages.Clear()
        UI.Run(Sub()
                   ' After Btn_InitProperties there are no results, so the export opens no
                   ' workbook and yields the single "Aucune propriété à exporter" message checked
                   ' at the end.
                   f.Btn_InitProperties.PerformClick()
                   Dim nb = Excel.Workbooks.Ouverts.Count
                   f.Menu_ExportProprietes.PerformClick()
                   Assert.Equal(nb, Excel.Workbooks.Ouverts.Count)

                   f.Btn_CalculateProperties.PerformClick()
                   ' The user frame is set just before the export, and reset to zero right after,
                   ' so the window goes on with a zero frame.
                   f.Txt_yU.Text = "1.5" : f.Txt_zU.Text = "-2" : f.Txt_AlphaU.Text = "30"
                   f.Menu_ExportProprietes.PerformClick()
                   f.Txt_yU.Text = "0" : f.Txt_zU.Text = "0" : f.Txt_AlphaU.Text = "0"
                   Dim ws = Feuille()
                   Assert.Equal("PROPRIETES DE SECTION", ws.Cells(2, 2).Value)
                   Assert.True(ws.Cells(2, 2).Font.Bold)
                   Assert.True(f.NDC_nbtriangles > 0)
                   Assert.Equal(f.NDC_nbtriangles, ws.Cells(4, 4).Value)
                   ' Rows 6 to 8 hold the frame in columns C, D and E: name, value as Single, and
                   ' unit. The unit cells are taken from the window's unit labels, and the angle's
                   ' unit is always "°".
                   Assert.Equal({"yO", 1.5!, f.Lbl_UnityU.Text}, {ws.Cells(6, 3).Value, ws.Cells(6, 4).Value, ws.Cells(6, 5).Value})
                   Assert.Equal({"zO", -2.0!, f.Lbl_UnitzU.Text}, {ws.Cells(7, 3).Value, ws.Cells(7, 4).Value, ws.Cells(7, 5).Value})
                   Assert.Equal({"alpha", 30.0!, "°"}, {ws.Cells(8, 3).Value, ws.Cells(8, 4).Value, ws.Cells(8, 5).Value})
                   ' Each grid row from sheet row 10, columns B to E; numbers as numbers, title rows
                   ' bold on grey.
                   Dim titres = 0
                   For r = 0 To f.Grid_Properties.Rows.Count - 1
                       ' A row is a title when its label begins with "Dans" or "Prop", and there
                       ' must be exactly 3 such rows.
                       Dim titre = CStr(f.Grid_Properties(0, r).Value) Like "Dans*" Or CStr(f.Grid_Properties(0, r).Value) Like "Prop*"
                       If titre Then titres += 1
                       For c = 0 To 3
                           ' Grid row r goes to sheet row 10 + r, and grid column c to sheet
                           ' column 2 + c. For example, grid cell (2, 0) lands in D10, which holds
                           ' 53.892.
                           Dim texte = Trim(CStr(f.Grid_Properties(c, r).Value)), cellule = ws.Cells(10 + r, 2 + c)
                           ' Numeric texts must arrive as Single values and other texts as
                           ' strings. The trimmed text is passed as the failure message to name
                           ' the cell.
                           Assert.True(Object.Equals(If(IsNumeric(texte), CObj(CSng(texte)), texte), cellule.Value), texte)
                           Assert.Equal(titre, cellule.Font.Bold)
                           ' Every title row's fill must be the fixed colour, and every other
                           ' row's fill must not be.
                           Assert.Equal(titre, cellule.Interior.Color = 14540253)
                       Next
                   Next
                   Assert.Equal(3, titres)
                   Assert.Equal(53.892!, ws.Cells(10, 4).Value)
               End Sub)
        Assert.Equal({"Aucune propriété à exporter"}, UI.Messages)
    End Sub

    <Fact>
    Public Sub ExporterInfosContourEcritLesNoeudsEtLesSegments()
        Dim f = UI.MainForm()
        UI.Run(Sub()
                   f.Btn_CalculateProperties.PerformClick()
                   f.Menu_ExportInfosContour.PerformClick()
                   ' Fixed rows: title at row 2, name and counts in rows 4 to 6, node header at
                   ' row 9. Node i sits at row 9 + i and segment i at row 12 + n + i. With n = 8,
                   ' the nodes fill rows 10 to 17, the segment title is at 19, its header at 20,
                   ' and segments at 21 to 28.
                   Dim ws = Feuille(), c = f.contour, n = c.nodes.nbnodes, s = c.segments.nbsegments
                   Assert.Equal("INFORMATIONS SUR LE CONTOUR", ws.Cells(2, 2).Value)
                   Assert.True(ws.Cells(2, 2).Font.Bold)
                   Assert.Equal({"Nom", c.name}, {ws.Cells(4, 2).Value, ws.Cells(4, 4).Value})
                   Assert.Equal({"Nombre de noeuds", n}, {ws.Cells(5, 2).Value, ws.Cells(5, 4).Value})
                   Assert.Equal({"Nombre de segments", s}, {ws.Cells(6, 2).Value, ws.Cells(6, 4).Value})
                   Assert.Equal({"Numéro", "y (cm)", "z (cm)"}, {ws.Cells(9, 2).Value, ws.Cells(9, 3).Value, ws.Cells(9, 4).Value})
                   For i = 1 To n
                       ' nodes.x goes under "y (cm)" and nodes.y under "z (cm)", both written as
                       ' Single.
                       Assert.Equal({i, CSng(c.nodes.x(i)), CSng(c.nodes.y(i))}, {ws.Cells(9 + i, 2).Value, ws.Cells(9 + i, 3).Value, ws.Cells(9 + i, 4).Value})
                   Next
                   Assert.Equal("Description des segments", ws.Cells(11 + n, 2).Value)
                   Assert.Equal({"Numéro", "Noeud Debut", "Noeud Fin"}, {ws.Cells(12 + n, 2).Value, ws.Cells(12 + n, 3).Value, ws.Cells(12 + n, 4).Value})
                   For i = 1 To s
                       Assert.Equal({i, c.segments.startnode(i), c.segments.endnode(i)}, {ws.Cells(12 + n + i, 2).Value, ws.Cells(12 + n + i, 3).Value, ws.Cells(12 + n + i, 4).Value})
                   Next
                   ' A closed contour joins each node to the next, so it has as many segments as
                   ' nodes.
                   Assert.True(n > 4 And s = n)
               End Sub)
    End Sub

End Class
