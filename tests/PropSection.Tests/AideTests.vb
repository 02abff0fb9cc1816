Imports System.Reflection

''' <summary>
''' Fenêtres d'aide, A propos, choix du type de section et paramètres du projet, ouvertes par les
''' boutons et menus du programme.
''' </summary>
Public Class AideTests

    ' Phrases que le Load de chaque fenêtre d'aide met en gras (la première occurrence est vérifiée).
    Private Shared ReadOnly Gras As New Dictionary(Of String, String()) From {
        {"Frm_Help", {"Note importante", "Note", "Triangle", "PropSection"}},
        {"Frm_Help_Section", {}},
        {"Frm_Help_FichierContour", {"PropSection", "Format d'un fichier Contour"}},
        {"Frm_Help_ContourChemin", {"PropSection", "Principe", "Utilisation", "Modification du Contour Chemin", "Une aide détaillée est accessible dans la fenêtre Contour Chemin"}},
        {"Frm_Help_DessinSection", {"Informations affichées", "Actions sur le dessin"}},
        {"Frm_Help_Affichage", {}},
        {"Frm_Help_ParametresCalcul", {"Maillage de la section", "Repère utilisateur", "Modification des paramètres", "Note", "-->", "Triangle", "PropSection"}},
        {"Frm_Help_Informations", {"Nombre de noeuds", "Nombre d'éléments", "Temps de calcul", "Note"}},
        {"Frm_Help_Proprietes", {"PropSection", "Note", "Références"}},
        {"Frm_Help_SectionMince", {"PropSection", "ligne moyenne", "Pour cela, cliquer le bouton ""Type Section mince""", "Epaisseur"}},
        {"Frm_Help_DecriptionChemin", {"PropSection", "Actions", "Utiliser le menu ""?/Aide"" pour une aide plus détaillée sur la description d'un Contour Chemin.", "Enfin, l'utilisateur doit être conscient de la difficulté de traiter un cas quelconque et des limites à ce que l'on peut demander à cette fonctionnalité."}},
        {"Frm_Help_DessinChemin", {"PropSection", "Informations affichées", "Actions sur le dessin"}}}

    Private Shared Function Ouverte(nom As String) As Form
        ' Pending messages are processed first, so that a form shown or closed by the click just
        ' before is reflected in OpenForms and in its Visible flag before the search.
        Application.DoEvents()
        ' The match is on the type name and only among visible forms, so a hidden default instance
        ' is ignored and Nothing comes back, which callers test as absence.
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = nom AndAlso f.Visible)
    End Function

    ''' <summary>Clique le bouton ou le menu, puis vérifie le texte de l'aide ouverte et ses phrases en gras.</summary>
    Private Shared Sub VerifierAide(bouton As Object, nom As String)
        ' bouton is declared as Object, so both buttons and menu items can be passed and the
        ' PerformClick call is resolved at run time.
        bouton.PerformClick()
        Dim f = Ouverte(nom)
        Assert.True(f IsNot Nothing, nom)
        ' The text is looked up by the control name "RichTextBox"; if a form has no control of
        ' that name, the lookup gives Nothing and the next line throws.
        Dim rtb = DirectCast(f.Controls("RichTextBox"), RichTextBox)
        ' More than 500 characters is taken as proof that the help text was actually loaded into
        ' the box.
        Assert.True(rtb.TextLength > 500, nom)
        ' Forms mapped to an empty array in Gras only get the presence and length checks; a form
        ' name with no entry in Gras throws KeyNotFoundException.
        For Each p In Gras(nom)
            ' The ordinal comparison keeps accents and doubled quotes in the phrases from being
            ' matched according to culture rules.
            Dim i = rtb.Text.IndexOf(p, StringComparison.Ordinal)
            Assert.True(i >= 0, nom & " : " & p)
            ' Selecting exactly the phrase makes SelectionFont describe that span; if the span
            ' mixed several fonts, SelectionFont would be Nothing and reading Bold would throw.
            rtb.Select(i, p.Length)
            Assert.True(rtb.SelectionFont.Bold, nom & " en gras : " & p)
        Next
        ' Each help form is closed before the next click, so the checks don't leave windows piling
        ' up.
        f.Close()
    End Sub

    <Fact>
    Public Sub LesBoutonsAideDeLaFenetrePrincipaleOuvrentLeurTexte()
        Dim m = UI.MainForm()
        UI.Run(Sub()
                   VerifierAide(m.Menu_Help, "Frm_Help")
                   VerifierAide(m.Btn_Help_Section, "Frm_Help_Section")
                   VerifierAide(m.Btn_Help_Contour, "Frm_Help_FichierContour")
                   VerifierAide(m.Btn_Help_Chemin, "Frm_Help_ContourChemin")
                   VerifierAide(m.Btn_Help_Dessin, "Frm_Help_DessinSection")
                   VerifierAide(m.Button6, "Frm_Help_Affichage")
                   VerifierAide(m.Button7, "Frm_Help_ParametresCalcul")
                   VerifierAide(m.Button8, "Frm_Help_Informations")
                   VerifierAide(m.Btn_Help_Properties, "Frm_Help_Proprietes")
                   ' Assert.Same compares references, so Button8 must be a direct child of the
                   ' Grp_Infos group box, not merely placed inside the form.
                   Assert.Same(m.Grp_Infos, m.Button8.Parent)
                   ' Un PDF que le système n'ouvre pas (Mono) donne un message, pas une erreur.
                   Dim aide = PropSection.My.MyProject.Forms.Frm_Help_Proprietes
                   aide.Show()
                   ' The list is emptied just before the click, so only entries added by
                   ' Btn_Formules are checked; Assert.All also passes when no entry was added.
                   UI.Messages.Clear()
                   aide.Btn_Formules.PerformClick()
                   Assert.All(UI.Messages, Sub(x) Assert.EndsWith("Formules.pdf", x))
                   aide.Close()
               End Sub)
        ' Formules.pdf est ouvert depuis le dossier du programme, le manuel par un chemin relatif
        ' (le dossier du programme quand on l'y lance).
        Dim dossier = Path.GetDirectoryName(GetType(Frm_Main).Assembly.Location)
        For Each doc In {"Formules.pdf", "Manuel d'utilisation Contour Chemin.pdf"}
            ' The "%PDF-" prefix shows that both documents beside the program's assembly are real
            ' PDF files, not empty placeholders.
            Assert.StartsWith("%PDF-", File.ReadAllText(Path.Combine(dossier, doc)))
        Next
    End Sub

    <Fact>
    Public Sub LeContourCheminPasseParLeChoixDuTypeDeSectionEtOuvreSesAides()
        Dim m = UI.MainForm()
        UI.Run(Sub()
                   m.Button1.PerformClick()
                   ' DirectCast of Nothing stays Nothing, so ts is Nothing when the click showed
                   ' the editor instead of the type chooser.
                   Dim ts = DirectCast(Ouverte("Frm_TypeSection"), Frm_TypeSection)
                   ' Si l'éditeur a déjà été créé, le programme le montre directement ; son menu
                   ' "Nouveau Contour Chemin" rouvre alors le choix du type de section.
                   If ts Is Nothing Then
                       DirectCast(Ouverte("Frm_ContourChemin"), Frm_ContourChemin).NouveauContourCheminToolStripMenuItem.PerformClick()
                       ts = DirectCast(Ouverte("Frm_TypeSection"), Frm_TypeSection)
                   End If
                   ' The main window must be hidden while the type chooser is displayed.
                   Assert.False(m.Visible)
                   Assert.Equal(New Drawing.Size(183, 165), ts.Img_SectionMince.Image.Size)
                   Assert.NotNull(ts.Img_SectionMassive.Image)
                   ts.Btn_SectionMince.PerformClick()
                   Dim ed = DirectCast(Ouverte("Frm_ContourChemin"), Frm_ContourChemin)
                   VerifierAide(ed.Button1, "Frm_Help_SectionMince")
                   VerifierAide(ed.Btn_Help_Section, "Frm_Help_DecriptionChemin")
                   VerifierAide(ed.Button2, "Frm_Help_DessinChemin")
                   ed.AProposDeToolStripMenuItem.PerformClick()
                   ' If the About form did not become visible, Ouverte returns Nothing and Close
                   ' throws, which fails the test.
                   Ouverte("Frm_About").Close()
                   ' Yes is queued before Btn_Quitter is clicked; the next assertion expects the
                   ' editor to have gone and the main window to be visible again.
                   UI.Answers.Enqueue(DialogResult.Yes)
                   ed.Btn_Quitter.PerformClick()
                   Assert.True(m.Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub AProposEtParametresDuProjetAvecCtrlOKPourLeModeExpert()
        Dim m = UI.MainForm()
        UI.Run(Sub()
                   m.Menu_About.PerformClick()
                   Dim a = DirectCast(Ouverte("Frm_About"), Frm_About)
                   Assert.Equal(New Drawing.Size(158, 65), a.PictureBox1.Image.Size)
                   Assert.NotNull(a.PictureBox2.Image)
                   Assert.Contains("Version " & APPVERSION, a.RTxtBx_LogoPropSection.Text)
                   a.Close()

                   m.Menu_ParametresProjet.PerformClick()
                   Dim p = DirectCast(Ouverte("Frm_ParamProjet"), Frm_ParamProjet)
                   Assert.NotNull(p.img_Expert.Image)
                   ' The handler ignores every dialog other than frm_ModeExpert; for that one it
                   ' types the code and confirms with OK.
                   UI.OnDialog = Sub(d)
                                     Dim x = TryCast(d, frm_ModeExpert)
                                     If x Is Nothing Then Return
                                     x.txt_Expert.Text = "expe=prop"
                                     x.btn_OK.PerformClick()
                                 End Sub
                   ' Ctrl tenu pendant le clic sur OK : état du clavier de Mono (X11).
                   Dim kb = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
                   ' The key-state table is a byte array indexed by key code, so Keys.ControlKey
                   ' is used directly as the index.
                   Dim touches = DirectCast(kb.GetType().GetField("key_state_table", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(kb), Byte())
                   ' The byte is reset to 0 in Finally, so that later tests don't run with Ctrl
                   ' still recorded as held.
                   touches(Keys.ControlKey) = &H80
                   ' The Try makes the keyboard state and the dialog handler be restored even if
                   ' the click throws.
                   Try
                       p.Btn_OK.PerformClick()
                   Finally
                       touches(Keys.ControlKey) = 0
                       UI.OnDialog = Nothing
                   End Try
                   ' The expert code entered in the dialog must have switched the global
                   ' MODEEXPERT on.
                   Assert.True(MODEEXPERT)
                   ' After the Ctrl+OK path the parameters window stays open, so the test closes
                   ' it itself.
                   Assert.True(p.Visible)
                   p.Close()
                   Assert.True(m.img_Expert.Visible)
                   Assert.True(m.CheckBox1.Visible)
                   ' The global is put back and the main form's expert widgets are updated again,
                   ' so other tests run in normal mode.
                   MODEEXPERT = False
                   m.Traitement_ModeExpert()
               End Sub)
    End Sub

End Class
