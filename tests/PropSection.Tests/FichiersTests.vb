Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' Fichiers contour (.cont, .geo) dans la fenêtre et calcul en ligne de commande (/CONT, /CHEM,
''' /PROP) sur les exemples du dossier examples/, copiés dans un dossier temporaire.
''' </summary>
Public Class FichiersTests

    ''' <summary>
    ''' Copies each file of the examples folder, except the .res files, into a new random folder
    ''' under the temp directory. The folder is found five levels above the test assembly's base
    ''' directory. Every .res file a test later finds there was therefore written during that test,
    ''' and the test's .geo, copies and bad files never touch the originals.
    ''' </summary>
    Private Shared Function Exemples() As String
        Dim src = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "examples"))
        Dim dest = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dest)
        For Each f In Directory.GetFiles(src).Where(Function(n) Not n.EndsWith(".res"))
            File.Copy(f, Path.Combine(dest, Path.GetFileName(f)))
        Next
        Return dest
    End Function

    ''' <summary>Valeurs d'un .res par symbole : "Aire ... [A] [cm^2] =  200".</summary>
    Private Shared Function LireRes(fichier As String) As Dictionary(Of String, Double)
        Dim d As New Dictionary(Of String, Double)
        ' Only lines containing "=" count. For the summary's line, the first bracketed text gives
        ' "A", not the unit "cm^2", and the text after the last "=" parses to 200. A symbol that
        ' appears again keeps its first value.
        For Each l In File.ReadAllLines(fichier).Where(Function(x) x.Contains("="))
            Dim sym = Regex.Match(l, "\[([^\]]+)\]").Groups(1).Value
            If Not d.ContainsKey(sym) Then d(sym) = Double.Parse(l.Substring(l.LastIndexOf("="c) + 1).Trim())
        Next
        Return d
    End Function

    ''' <summary>Remplit le nom du dialogue de fichier de Mono et le valide, comme l'utilisateur.</summary>
    Private Shared Sub Choisir(chemin As String)
        ' Installs the handler that UI's timer calls for each other modal form. It picks the combo
        ' box whose exact type is ComboBox with the DropDown style, writes the path into it and
        ' clicks the accept button. The handler stays in place until Revenir or another Choisir
        ' replaces it, so later dialogs receive the same path.
        UI.OnDialog = Sub(d)
                          d.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = chemin
                          d.AcceptButton.PerformClick()
                      End Sub
    End Sub

    ''' <summary>Calculer, puis les valeurs de la grille (infobulle non arrondie) par notation.</summary>
    Private Shared Function Calculer(f As Frm_Main) As Dictionary(Of String, Double)
        ' The whole click-and-read sequence runs on the UI thread. Rows whose value tooltip does
        ' not parse as a Double are skipped, and a property name seen twice keeps its first value.
        Return UI.Run(Function()
                          f.Btn_CalculateProperties.PerformClick()
                          Dim d As New Dictionary(Of String, Double)
                          For Each r As DataGridViewRow In f.Grid_Properties.Rows
                              Dim t = r.Cells(f.Col_PropVal.Index).ToolTipText, n = CStr(r.Cells(f.Col_PropName.Index).Value)
                              Dim v As Double
                              If Double.TryParse(t, v) AndAlso Not d.ContainsKey(n) Then d(n) = v
                          Next
                          Return d
                      End Function)
    End Function

    ''' <summary>
    ''' Only symbols present in both dictionaries are compared. Requiring more than 20 of them
    ''' prevents a naming mismatch from passing with nothing checked. The tolerance is relative,
    ''' with 1 added so values near zero are compared absolutely: for an expected 200, the allowed
    ''' difference is 1e-9 × 201 ≈ 2.01e-7.
    ''' </summary>
    Private Shared Sub Egales(attendu As Dictionary(Of String, Double), obtenu As Dictionary(Of String, Double))
        Dim communs = attendu.Keys.Where(Function(k) obtenu.ContainsKey(k)).ToList()
        Assert.True(communs.Count > 20, String.Join(" ", communs))
        For Each k In communs
            Assert.True(Math.Abs(attendu(k) - obtenu(k)) <= 0.000000001 * (1 + Math.Abs(attendu(k))), k & " : " & attendu(k) & " <> " & obtenu(k))
        Next
    End Sub

    ''' <summary>Fichier > Ouvrir Contour... (la question, puis le dialogue).</summary>
    Private Shared Sub Ouvrir(f As Frm_Main, chemin As String)
        ' The dialog handler must be installed before the click, because the menu's modal dialog
        ' blocks inside the Invoke and only the timer's handler can answer it there.
        Choisir(chemin)
        UI.Run(Sub() f.Menu_OpenContour.PerformClick())
    End Sub

    ''' <summary>Remet la section de départ dans la fenêtre partagée.</summary>
    Private Shared Sub Revenir(f As Frm_Main)
        ' OnDialog is cleared first so that no leftover path answers a later dialog. Selecting the
        ' STARTINDEXSECTION cell of row 0 then puts back the starting section, because every test
        ' shares the same main window.
        UI.OnDialog = Nothing
        UI.Run(Sub() f.Grid_Sections.CurrentCell = f.Grid_Sections.Rows(0).Cells(STARTINDEXSECTION))
    End Sub

    ''' <summary>
    ''' Each case runs the program as a separate mono process with a keyword and a file. The third
    ''' argument names the files whose .res must be checked; for /PROP these are the three files
    ''' listed in sections.prop. Worked value for the tube: a 20×10 cm outer rectangle minus an 18×8
    ''' cm inner one gives A = 200 − 144 = 56 and IyG = 20·10³/12 − 18·8³/12 = 1666.67 − 768 =
    ''' 898.67.
    ''' </summary>
    <Theory>
    <InlineData("/CONT", "tube_mm.cont", "tube_mm.cont")>
    <InlineData("/CHEM", "u_mince.chem", "u_mince.chem")>
    <InlineData("/PROP", "sections.prop", "rectangle_cm.cont tube_mm.cont u_mince.chem")>
    Public Sub LaLigneDeCommandeEcritLesResultatsDeLaFenetre(motcle As String, fichier As String, calcules As String)
        Dim dossier = Exemples()
        Dim exe = GetType(Frm_Main).Assembly.Location
        Dim p = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & motcle & " """ & Path.Combine(dossier, fichier) & """") With {
                             .UseShellExecute = False, .WorkingDirectory = Path.GetDirectoryName(exe)})
        ' The wait is 120000 ms (two minutes); a run still going after that is killed so that no
        ' process is left behind.
        If Not p.WaitForExit(120000) Then p.Kill()
        Assert.True(p.HasExited AndAlso p.ExitCode = 0, "PropSection " & motcle & " n'a pas fini")
        ' Aire (cm²) et inertie /Gy (cm4) : rectangle 10x20 cm, tube 200x100x10 mm, U mince
        ' 100x200 (ailes 10, âme 6 mm).
        Dim attendus As New Dictionary(Of String, Double()) From {{"rectangle_cm.cont", {200, 6666.6667}},
            {"tube_mm.cont", {56, 898.6667}}, {"u_mince.chem", {32, 2404.6667}}}
        Dim f = UI.MainForm()
        Try
            For Each c In calcules.Split(" "c)
                Dim res = LireRes(Path.Combine(dossier, c & ".res"))
                ' Areas are compared to 6 decimals but inertias only to 3, because the expected
                ' inertias are written with 4 decimals.
                Assert.Equal(attendus(c)(0), res("A"), 6)
                Assert.Equal(attendus(c)(1), res("IyG"), 3)
                ' Only .cont files can be reopened through the Open Contour menu, so .chem results
                ' are checked from their .res file alone.
                If c.EndsWith(".cont") Then
                    Ouvrir(f, Path.Combine(dossier, c))
                    Egales(res, Calculer(f))
                End If
            Next
        Finally
            Revenir(f)
        End Try
    End Sub

    <Fact>
    Public Sub UnContourEnregistrePuisRouvertDonneLeMemeDessinEtLesMemesResultats()
        Dim dossier = Exemples()
        ' Sans ligne d'unité : le contour est lu en cm.
        Dim sansUnite = Path.Combine(dossier, "sans_unite.cont")
        ' Skip(1) drops the first line, the unit line, giving a file the program must read in cm.
        File.WriteAllLines(sansUnite, File.ReadAllLines(Path.Combine(dossier, "rectangle_cm.cont")).Skip(1))
        Dim f = UI.MainForm()
        Try
            Ouvrir(f, sansUnite)
            Dim avant = Calculer(f)
            ' All x values followed by all y values, so the single array comparison after
            ' reopening covers every node coordinate.
            Dim noeuds = UI.Run(Function() f.contour.nodes.x.Concat(f.contour.nodes.y).ToArray())
            Assert.Equal(200, avant("A"), 6)
            Dim copie = Path.Combine(dossier, "copie.cont")
            Choisir(copie)
            UI.Run(Sub() f.Menu_SaveContour.PerformClick())
            Assert.Equal("cm", File.ReadAllLines(copie)(0))
            Ouvrir(f, copie)
            Assert.EndsWith(" - copie", UI.Run(Function() f.Text))
            Assert.Equal(noeuds, UI.Run(Function() f.contour.nodes.x.Concat(f.contour.nodes.y).ToArray()))
            Egales(avant, Calculer(f))
            ' Un contour dont la chaîne ne revient pas à son départ se dessine sans boucler (fenêtre
            ' cachée : le dessin est fait ici, hors de la boucle de l'interface).
            Dim ouvert = Path.Combine(dossier, "ouvert.cont")
            ' Keeps the unit line, the node header and the node lines of the saved copy. It then
            ' appends a header for three segments, 1→2, 2→3 and 3→4, which never close back to
            ' node 1.
            File.WriteAllLines(ouvert, File.ReadAllLines(copie).Take(6).Concat({"3 0", "1 1 2", "2 2 3", "3 3 4"}))
            UI.Run(Sub() f.Hide())
            Ouvrir(f, ouvert)
            Dim c = UI.Run(Function() f.contour), calque As STR_LAYER
            Assert.Equal(3, c.segments.nbsegments)
            Initialize_DrawingLayer(calque)
            ' The drawing runs on a worker task with a 30-second limit, so a drawing that never
            ' ends on the unclosed chain fails the test instead of hanging it.
            Assert.True(Threading.Tasks.Task.Run(Sub() Convert_Contour_Polygons(Nothing, c, calque)).Wait(30000))
        Finally
            Revenir(f)
            UI.Run(Sub() f.Show())
        End Try
    End Sub

    <Fact>
    Public Sub UnGeoExportePuisImporteSeCalculeCommeLeContour()
        Dim dossier = Exemples()
        Dim f = UI.MainForm()
        Try
            ' La section I de départ (cm, congés), puis un contour en mm.
            For Each nom In {"ipe", "tube_mm"}
                If nom <> "ipe" Then Ouvrir(f, Path.Combine(dossier, nom & ".cont"))
                Dim avant = Calculer(f)
                ' Messages are cleared so the Contains check sees only this export's message.
                UI.Messages.Clear()
                ' The same path answers both the export save dialog and the import open dialog
                ' that follows, because the handler stays installed.
                Choisir(Path.Combine(dossier, nom & ".geo"))
                UI.Run(Sub() f.Menu_ExportGEO.PerformClick())
                Assert.Contains("Fichier " & nom.ToUpper() & ".GEO créé pour RDM6", UI.Messages)
                UI.Run(Sub() f.Menu_ImportGEO.PerformClick())
                Assert.Equal(0, UI.Run(Function() f.Grid_Sections.CurrentCell.ColumnIndex))
                ' The temp.cont in Dossiers.temp must start with the cm unit line, even after
                ' importing the tube exported from its mm contour.
                Assert.Equal("cm", File.ReadAllLines(Path.Combine(Dossiers.temp, "temp.cont"))(0))
                Egales(avant, Calculer(f))
            Next
        Finally
            Revenir(f)
        End Try
    End Sub

    <Fact>
    Public Sub UnFichierIlliseibleDonneLeMessageDuProgrammeEtPasDeRes()
        Dim dossier = Exemples()
        ' "quatre" is not a number, so the node count line cannot parse. In plat.cont, the three
        ' nodes (0,0), (5,0) and (10,0) lie on one line, so the closed loop 1→2→3→1 has zero area.
        File.WriteAllText(Path.Combine(dossier, "mauvais.cont"), "cm" & vbLf & "quatre 0" & vbLf)
        File.WriteAllText(Path.Combine(dossier, "mauvais.chem"), "Vrai" & vbLf & "mm" & vbLf)
        File.WriteAllText(Path.Combine(dossier, "mauvais.prop"), "rectangle_cm.txt" & vbLf)
        File.WriteAllText(Path.Combine(dossier, "plat.cont"), "cm" & vbLf & "3 0" & vbLf & "1 0 0" & vbLf & "2 5 0" & vbLf & "3 10 0" & vbLf & "3 0" & vbLf & "1 1 2" & vbLf & "2 2 3" & vbLf & "3 3 1" & vbLf)
        File.WriteAllText(Path.Combine(dossier, "vide.prop"), "")
        ' The non-public InternalCommandLine property holds the arguments that My.Application
        ' reports. Setting it by reflection lets Mod_Demarrage.Main run in-process with each bad
        ' command line.
        Dim ligne = GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim dossierCourant = Environment.CurrentDirectory
        ' The empty expected text for vide.prop matches any output, so that case checks only that
        ' no .res file is written.
        Dim cas = {({"/CONT", "mauvais.cont"}, "has a wrong format!"), ({"/CHEM", "mauvais.chem"}, "has a wrong format!"),
                   ({"/PROP", "mauvais.prop"}, "is neither a "".chem"" nor a "".cont"" file!"), ({"/RES", "mauvais.cont"}, "Mot clé n'est pas reconnu"),
                   ({"/CONT", "plat.cont"}, "Contour non valide : boucle d'aire nulle"), ({"/PROP", "vide.prop"}, "")}
        Try
            For Each c In cas
                UI.Messages.Clear()
                ' My.Application est propre à chaque thread : la ligne de commande est donnée sur celui de l'interface.
                UI.Run(Sub()
                           ' Passes the keyword and the full path as a read-only collection, the
                           ' form in which command-line arguments arrive.
                           ligne.SetValue(PropSection.My.MyProject.Application, Array.AsReadOnly({c.Item1(0), Path.Combine(dossier, c.Item1(1))}))
                           Mod_Demarrage.Main()
                       End Sub)
                Assert.Contains(c.Item2, String.Join(vbLf, UI.Messages))
                Assert.Empty(Directory.GetFiles(dossier, "*.res"))
            Next
        Finally
            ' The property is reset to Nothing and the current directory restored, so later tests
            ' start without the bad command line and from the same directory.
            UI.Run(Sub() ligne.SetValue(PropSection.My.MyProject.Application, Nothing))
            Environment.CurrentDirectory = dossierCourant
        End Try
    End Sub

End Class
