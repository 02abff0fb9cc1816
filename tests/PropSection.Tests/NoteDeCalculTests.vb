''' <summary>
''' Draws calculation-note pages into 1050×1485 bitmaps (a 210×297 mm page at 5 px/mm) and counts
''' dark pixels inside rectangles given in mm to check the layout. One test builds the note from the
''' main window: the print menu opens the preview form, which OnDialog catches to read every page
''' before closing it. The other two tests fill the shared MyNote directly through AddLigneNDC,
''' InitialiseLigne and AddCellule, then dispose it.
''' </summary>
Public Class NoteDeCalculTests

    'Page de la note dessinée à 5 pixels par mm
    Private Shared Function Dessine(note As Cls_Rapport, page As Integer) As Drawing.Bitmap
        Dim img As New Drawing.Bitmap(1050, 1485)
        Using g = Drawing.Graphics.FromImage(img)
            note.DessinePage(g, page, New Drawing.RectangleF(0, 0, 1050, 1485))
        End Using
        Return img
    End Function

    'Pixels foncés dans un rectangle de la page (mm)
    Private Shared Function Encre(img As Drawing.Bitmap, x1 As Single, y1 As Single, x2 As Single, y2 As Single) As Integer
        ' Each mm bound is multiplied by 5 and rounded by CInt, with both ends included, and a
        ' brightness below 0.5 counts as ink. For example, y from 267.5 to 272.5 mm scans pixel
        ' rows 1338 to 1362, since 1337.5 rounds to even.
        Dim n = 0
        For x = CInt(x1 * 5) To CInt(x2 * 5)
            For y = CInt(y1 * 5) To CInt(y2 * 5)
                If img.GetPixel(x, y).GetBrightness() < 0.5 Then n += 1
            Next
        Next
        Return n
    End Function

    <Fact>
    Public Sub LaNoteDUneSectionCalculeeTientToutesLesValeursDeLaGrilleSurSixPagesSansDeborder()
        Dim f = UI.MainForm()
        Dim lignes As New List(Of String), nbPages = 0, debordement = 0
        ' The handler acts only on the preview form. It reads every page while that form is open
        ' and then closes it, which lets the print menu click return.
        UI.OnDialog = Sub(d)
                          If TypeOf d IsNot Frm_NoteCalcul Then Return
                          nbPages = MyNote.NombrePages
                          For p = 1 To nbPages
                              lignes.AddRange(MyNote.Page(p))
                              'Rien entre le bas du texte (297 - 30 mm) et le trait du pied de page
                              Using img = Dessine(MyNote, p)
                                  debordement += Encre(img, 20, 267.5, 190, 272.5)
                              End Using
                          Next
                          d.Close()
                      End Sub
        Try
            UI.Run(Sub()
                       ' The project and user fields are reset to empty in Finally, so later notes
                       ' do not carry them.
                       MyIdentity.Projet = "Passerelle"
                       MyIdentity.Utilisateur = "J. Martin"
                       f.Btn_CalculateProperties.PerformClick()
                       f.Menu_PrintResults.PerformClick()
                   End Sub)
        Finally
            UI.OnDialog = Nothing
            MyIdentity.Projet = ""
            MyIdentity.Utilisateur = ""
        End Try
        Assert.Equal(6, nbPages)
        Assert.Equal(0, debordement)
        UI.Run(Sub()
                   'La fenêtre principale se redessine après l'aperçu
                   Application.DoEvents()
                   For Each r As DataGridViewRow In f.Grid_Properties.Rows
                       Dim v = CStr(r.Cells(f.Col_PropVal.Index).Value)
                       ' Each non-empty value shown in the grid must end some note line, after the
                       ' property's ":" and wrapped in the \1 … \0 marks.
                       If v <> "" Then Assert.Contains(lignes, Function(l) l.EndsWith(":\1" & v & "\0"))
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub UneRangeeDeTableauDessineSesCellulesAvecFondBorduresEtAlignements()
        MyNote = New Cls_Rapport("Arial", 1.5, 3, 3)
        MyNote.SautePage()
        AddLigneNDC("\TABLEAU 20")
        InitialiseLigne(2, HLIGNEENTETE, 60, False, True, True)
        AddCelluleFond(30, Bordures.Tous, PositionTexteInCell.Gauche, "\GAbc\g")
        AddCellule(30, Bordures.Tous, PositionTexteInCell.Droite, "x\+2\=")
        FinTableau()
        'Cellules de 54 à 105 et de 105 à 156 mm, rangée de 34,2 à 41,9 mm
        Using img = UI.Run(Function() Dessine(MyNote, 1))
            ' The left-aligned text of the first cell leaves ink near its left edge and none
            ' between 76 and 104 mm. Pixel (500,190), which is (100 mm, 38 mm), must show the
            ' Gainsboro background.
            Assert.True(Encre(img, 55, 35, 75, 41) > 20)
            Assert.Equal(0, Encre(img, 76, 35, 104, 41))
            Assert.Equal(Drawing.Color.Gainsboro.ToArgb, img.GetPixel(500, 190).ToArgb)
            Assert.Equal(0, Encre(img, 106, 35, 140, 41))
            ' The right-aligned second cell has ink only near its right edge.
            Assert.True(Encre(img, 141, 35, 155, 41) > 10)
            ' The thin strip from 34 to 34.4 mm is the top border. It spans pixel columns 300 to
            ' 750 and rows 170 to 172, about 1350 pixels, so more than 300 of them must be dark.
            Assert.True(Encre(img, 60, 34, 150, 34.4) > 300)
        End Using
        MyNote.Dispose()
    End Sub

    <Fact>
    Public Sub UneImageOuUneRangeeQuiNeTientPlusPasseALaPageSuivanteAvecLEnteteDuTableau()
        MyNote = New Cls_Rapport("Arial", 1.5, 3, 3)
        MyNote.SautePage()
        For i = 1 To 35
            AddLigneNDC("ligne")
        Next
        ' After 35 text lines the image no longer fits on page 1, so it must start page 2, leaving
        ' the line count at 25.2.
        MyNote.AddLigneInRapport("\IMG SECTION 10 80 45 NoCadre cotat")
        Assert.Equal(2, MyNote.NombrePages)
        Assert.Equal(25.2, MyNote.nbLignes, 3)
        AddLigneNDC("ligne")
        AddLigneNDC("\TABLEAU 20")
        InitialiseLigne(1, HLIGNEENTETE, 50, True, True, True)
        AddCellule(50, Bordures.Tous, PositionTexteInCell.Centre, "Entête")
        For i = 1 To 20
            InitialiseLigne(1, HLIGNE, 50, False, False, True)
            AddCellule(50, Bordures.Tous, PositionTexteInCell.Centre, CStr(i))
        Next
        Dim p2 = MyNote.Page(2)
        ' The table marker and the two lines after it on page 2 must reappear as the first three
        ' lines of page 3, so the table header repeats there.
        Assert.Equal(p2.Skip(p2.IndexOf("\TABLEAU 20")).Take(3), MyNote.Page(3).Take(3))
        ' The fifth line of page 3 must end with ":20", the last row.
        Assert.EndsWith(":20", MyNote.Page(3)(4))
        ' Page 3 then holds exactly one line plus the header height and one row height.
        Assert.Equal(1 + HLIGNEENTETE + HLIGNE, MyNote.nbLignes, 3)
        MyNote.Dispose()
    End Sub

End Class
