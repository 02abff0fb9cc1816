Imports System.Reflection

''' <summary>
''' Editeur de Contour Chemin : chemin décrit dans le grid comme par l'utilisateur, enregistré,
''' rouvert, transféré à la fenêtre principale et calculé.
''' </summary>
Public Class ContourCheminTests

    ''' <summary>Ouvre l'éditeur par le bouton "Contour Chemin" (confirmé), en section pleine ou mince.</summary>
    Private Shared Function Editeur(m As Frm_Main, mince As Boolean) As Frm_ContourChemin
        ' The DataGridView indexer takes the column first, then the row: this selects column
        ' STARTINDEXSECTION of row 0 before the click.
        m.Grid_Sections.CurrentCell = m.Grid_Sections(CInt(STARTINDEXSECTION), 0)
        m.Button1.PerformClick()
        ' The default instance is taken whether the click showed the editor or the type chooser,
        ' so it is the same object in both cases.
        Dim c = PropSection.My.MyProject.Forms.Frm_ContourChemin
        ' Editeur déjà créé : le programme le montre, son menu "Nouveau" rouvre le choix du type.
        If Not Application.OpenForms.OfType(Of Frm_TypeSection).Any(Function(t) t.Visible) Then c.NouveauContourCheminToolStripMenuItem.PerformClick()
        ' The section type is chosen last; both paths above end with the type chooser displayed.
        TypeSection(mince)
        Return c
    End Function

    Private Shared Sub TypeSection(mince As Boolean)
        Dim t = PropSection.My.MyProject.Forms.Frm_TypeSection
        If mince Then t.Btn_SectionMince.PerformClick() Else t.Btn_SectionMassive.PerformClick()
    End Sub

    ''' <summary>Chaque étape "Action;valeur1;valeur2;valeur3" : action choisie dans la liste de sa ligne, puis valeurs.</summary>
    Private Shared Sub Decrire(c As Frm_ContourChemin, ParamArray etapes() As String)
        Dim g = c.Grid_ContourChemin
        For r = 0 To etapes.Length - 1
            Dim p = etapes(r).Split(";"c)
            ' Row r is made current before the action is chosen, so the choice in Lst_Actions
            ' applies to that row.
            g.CurrentCell = g(1, r)
            c.Lst_Actions.SelectedItem = p(0)
            ' Values go in columns 3, 6 and 9; for "Segment droit;100;;10", p is {"Segment
            ' droit","100","","10"}, so column 3 gets 100, k = 2 is skipped and column 9 gets 10.
            For k = 1 To p.Length - 1
                If p(k) = "" Then Continue For
                ' The cell must be editable before it is written, so a value aimed at a locked
                ' column fails the test instead of being forced in.
                Assert.False(g(3 * k, r).InheritedState.HasFlag(DataGridViewElementStates.ReadOnly))  ' modifiable
                g(3 * k, r).Value = p(k)
            Next
        Next
    End Sub

    ''' <summary>Le dialogue de fichiers (Mono) reçoit le nom puis son bouton Ouvrir/Enregistrer est cliqué.</summary>
    Private Shared Sub Fichier(d As FileDialog, nom As String)
        UI.OnDialog = Sub(f)
                          ' The private fields are read from d, the dialog given to Fichier,
                          ' whichever dialog the handler receives as f.
                          Dim champ = Function(n As String) GetType(FileDialog).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d)
                          DirectCast(champ("fileNameComboBox"), ComboBox).Text = nom
                          DirectCast(champ("openSaveButton"), Button).PerformClick()
                      End Sub
    End Sub

    ''' <summary>Cellules (texte, verrou, grisé), mode mince, épaisseur, titre et contour dessiné.</summary>
    Private Shared Function Etat(c As Frm_ContourChemin) As String
        Dim g = c.Grid_ContourChemin, s As New Text.StringBuilder
        For r = 0 To g.Rows.Count - 1
            For k = 0 To g.Columns.Count - 1
                ' Each cell becomes its text, plus "#" if ReadOnly and "~" if grey, then "|"; for
                ' example, a locked grey cell holding 100 gives "100#~|".
                s.Append(CStr(g(k, r).Value) & If(g(k, r).ReadOnly, "#", "") & If(g(k, r).Style.BackColor = Drawing.Color.LightGray, "~", "") & "|")
            Next
            s.AppendLine()
        Next
        Dim ct = CType(GetType(Frm_ContourChemin).GetField("chemin_contour", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(c), STR_CONTOUR)
        ' The tail is "enabled thickness title nodes area", so EndsWith(" 8 3200") checks the node
        ' count and the area.
        Return s.Append(c.Grp_SectionMince.Enabled & " " & c.Txt_Epaisseur.Text & " " & c.Text & " " & ct.nodes.nbnodes & " " & c.AireChemin(ct)).ToString()
    End Function

    <Fact>
    Public Sub UnCheminMinceEnregistreSeRouvreALIdentique_UnFichierIllisibleLaisseLeGrid()
        Dim m = UI.MainForm()
        ' If HOME is not set, Path.Combine receives Nothing and throws before any form is touched.
        Dim nom = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "u_mince.chem")
        Dim tronque = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "tronque.chem")
        UI.Run(Sub()
                   Dim c = Editeur(m, True)
                   c.Txt_Epaisseur.Text = "7.5"
                   ' The asserted area 3200 is consistent with 100×10 + 200×6 + 100×10 from the
                   ' three segments.
                   Decrire(c, "Point Départ;100;0", "Rotation;180", "Segment droit;100;;10", "Rotation;-90", "Segment droit;200;;6", "Rotation;-90", "Segment droit;100;;10")
                   Fichier(c.Dialog_SaveFile, nom)
                   c.Menu_Enregistrer.PerformClick()
                   ' Saving puts the file name, without its extension, in the editor's title.
                   Assert.Equal("Contour Chemin - u_mince", c.Text)
                   Dim avant = Etat(c)
                   Assert.EndsWith(" 8 3200", avant)
                   ' A new massive path with another thickness makes the state differ, so the
                   ' equality after reopening proves that the file restored it.
                   c.NouveauContourCheminToolStripMenuItem.PerformClick()
                   TypeSection(False)
                   c.Txt_Epaisseur.Text = "5"
                   Assert.NotEqual(avant, Etat(c))
                   Fichier(c.Dialog_OpenFile, nom)
                   c.Menu_Ouvrir.PerformClick()
                   Assert.Equal(avant, Etat(c))
                   Assert.True(c.Lbl_SectionMince.Visible)

                   ' Keeping only the first 40 lines gives a truncated file for the failing-read
                   ' case.
                   File.WriteAllLines(tronque, File.ReadAllLines(nom).Take(40))
                   Fichier(c.Dialog_OpenFile, tronque)
                   UI.Messages.Clear()
                   c.Menu_Ouvrir.PerformClick()
                   ' Single() requires exactly one message for the failed read.
                   Assert.StartsWith("Problème de lecture du contour chemin", UI.Messages.Single())
                   Assert.Equal(avant, Etat(c))
                   ' The handler is cleared so later dialogs are not filled in automatically.
                   UI.OnDialog = Nothing
                   UI.Answers.Enqueue(DialogResult.Yes)
                   c.Btn_Quitter.PerformClick()
                   Application.DoEvents()
               End Sub)
    End Sub

    <Fact>
    Public Sub UnRectangleDecritEstTransfereEtCalculeDansLaFenetrePrincipale()
        Dim m = UI.MainForm()
        UI.Run(Sub()
                   Dim c = Editeur(m, True)
                   ' Un chemin non valide (arrivée de branchement introuvable) n'est pas transféré.
                   UI.Messages.Clear()
                   Decrire(c, "Segment droit;100;;10", "Branchement Départ;1;0.5", "Rotation;90", "Segment droit;50;;10", "Branchement Arrivée;1;0.5")
                   Assert.StartsWith("Création du Contour impossible", UI.Messages.Last())
                   c.Grid_ContourChemin.CurrentCell = c.Grid_ContourChemin(1, 0)
                   ' OnCellClick is protected, so it is invoked by reflection to raise CellClick
                   ' on the cell made current just before.
                   GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c.Grid_ContourChemin, {New DataGridViewCellEventArgs(1, 0)})
                   c.Btn_OK.PerformClick()
                   ' The invalid path is refused: the editor stays open.
                   Assert.True(c.Visible, "refus")
                   c.NouveauContourCheminToolStripMenuItem.PerformClick()
                   TypeSection(False)
                   Assert.False(m.Visible)
                   ' A closed rectangle of sides 100 and 50, giving the four nodes and the area of
                   ' 50 asserted below.
                   Decrire(c, "Segment droit;100", "Rotation;90", "Segment droit;50", "Rotation;90", "Segment droit;100", "Rotation;90", "Fermer Chemin")
                   c.Btn_OK.PerformClick()
                   Assert.True(m.Visible)
                   Assert.False(c.Visible)
                   Assert.Equal(4, m.contour.nodes.nbnodes)
                   Assert.Equal(APPTITLE & " - chemin", m.Text)
                   m.Btn_CalculateProperties.PerformClick()
                   Assert.Equal(50, m.section.Aire, 6)
                   ' The first section column is selected again so that later tests start from the
                   ' same selection.
                   m.Grid_Sections.CurrentCell = m.Grid_Sections(CInt(STARTINDEXSECTION), 0)
                   Application.DoEvents()
               End Sub)
    End Sub

    ''' <summary>Seul le segment droit a une longueur (positive) ; Y relatif ou visé peut être négatif.</summary>
    <Fact>
    Public Sub UneLongueurNegativeNestRefuseeQuePourUnSegmentDroit()
        Dim erreur = Function(code As String)
                         Dim t As New PropSection.Contour.TraitementChemin
                         ' Index 0 of each array is left unused; step 1 is the tested action with
                         ' a length of -100.
                         t.Chemin = New STR_CHEMIN With {.nbactions = 1, .sectionmince = True, .discretarc90 = 40,
                             .codeaction = {"", code}, .param1 = {0, -100}, .param2 = {0, 0}, .param3 = {0, 5}}
                         UI.Run(Sub() t.creerContour())
                         ' An empty or Nothing erreur counts as an accepted path.
                         Return t.Chemin.erreur
                     End Function
        Assert.Equal("La longueur du segment 1 est inférieur à 0", erreur("SEGDR"))
        Assert.True(String.IsNullOrEmpty(erreur("SEGDRREL")))
        Assert.True(String.IsNullOrEmpty(erreur("SEGDRVPT")))
    End Sub

    <Fact>
    Public Sub UneValeurSaisieInvalideEstRefuseeUneFoisEtLaCelluleGardeSaValeur()
        Dim m = UI.MainForm()
        UI.Run(Sub()
                   Dim c = Editeur(m, False)
                   Decrire(c, "Segment droit;100")
                   Dim g = c.Grid_ContourChemin
                   g.CurrentCell = g(3, 0)
                   ' BeginEdit(True) selects the whole text of the length cell (column 3) before
                   ' it is replaced.
                   g.BeginEdit(True)
                   g.EditingControl.Text = "-50"
                   UI.Messages.Clear()
                   g.EndEdit()
                   ' Exactly one message: the refused value is reported once, and the cell keeps
                   ' 100.
                   Assert.Equal({"Longueur invalide !"}, UI.Messages)
                   Assert.Equal("100", CStr(g(3, 0).Value))
                   ' The refused EndEdit leaves the cell in edit mode, so the editing control is
                   ' reused without a new BeginEdit.
                   g.EditingControl.Text = "80"
                   g.EndEdit()
                   Assert.Equal("80", CStr(g(3, 0).Value))
                   UI.Answers.Enqueue(DialogResult.Yes)
                   c.Btn_Quitter.PerformClick()
                   Application.DoEvents()
               End Sub)
    End Sub

End Class
