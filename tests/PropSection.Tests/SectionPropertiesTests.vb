Imports Xunit
Imports SP = SectionProperties

''' <summary>
''' Calcul des propriétés par la bibliothèque SectionProperties sur des contours construits ici
''' (tableaux indexés à partir de 1, boucles de segments consécutifs).
''' </summary>
Public Class SectionPropertiesTests

    ''' <summary>Contour dont chaque boucle est donnée à plat : x1, y1, x2, y2, ...</summary>
    Private Shared Function Boucles(unite As String, nbTri As Integer, ParamArray pts()() As Double) As SP.STR_CONTOUR
        ' Arrays are 1-based, with index 0 left unused, and each point gets one node and one
        ' segment. The last segment of a loop returns to that loop's first node. For example, a
        ' rectangle gives segments 1→2, 2→3, 3→4 and 4→1, and a second loop starts at node 5 and
        ' closes back to 5.
        Dim c As New SP.STR_CONTOUR With {.unit = unite, .name = "test", .nbtrianglesuser = nbTri}
        Dim n As Integer = pts.Sum(Function(l) l.Length \ 2)
        ReDim c.nodes.x(n) : ReDim c.nodes.y(n) : ReDim c.nodes.onborder(n)
        ReDim c.segments.startnode(n) : ReDim c.segments.endnode(n) : ReDim c.segments.onborder(n)
        c.nodes.nbnodes = n : c.segments.nbsegments = n
        Dim k As Integer = 0
        For Each l In pts
            Dim premier As Integer = k + 1, m As Integer = l.Length \ 2
            For i As Integer = 0 To m - 1
                k += 1
                c.nodes.x(k) = l(2 * i) : c.nodes.y(k) = l(2 * i + 1) : c.nodes.onborder(k) = True
                c.segments.startnode(k) = k : c.segments.endnode(k) = If(i = m - 1, premier, k + 1) : c.segments.onborder(k) = True
            Next
        Next
        Return c
    End Function

    Private Shared Function Rect(x0 As Double, y0 As Double, b As Double, h As Double) As Double()
        Return {x0, y0, x0 + b, y0, x0 + b, y0 + h, x0, y0 + h}
    End Function

    ''' <summary>Polygone régulier de n côtés (sens horaire si horaire).</summary>
    Private Shared Function Cercle(r As Double, n As Integer, Optional horaire As Boolean = False) As Double()
        Dim a(2 * n - 1) As Double
        For i As Integer = 0 To n - 1
            ' A negative angle walks the polygon clockwise; the tests pass inner circles this way.
            Dim t As Double = 2 * Math.PI * i / n * If(horaire, -1, 1)
            a(2 * i) = r * Math.Cos(t) : a(2 * i + 1) = r * Math.Sin(t)
        Next
        Return a
    End Function

    ''' <summary>Profil en U : âme à y = 0 (ligne moyenne), ailes vers +y de longueur b depuis la ligne moyenne.</summary>
    Private Shared Function ProfilU(h As Double, b As Double, tf As Double, tw As Double) As Double()
        ' The eight points trace the outline: the web's outer face at x = −tw/2, the bottom flange
        ' out to x = b, the web's inner face at x = tw/2, the top flange, and back.
        Return {-tw / 2, -h / 2, b, -h / 2, b, -h / 2 + tf, tw / 2, -h / 2 + tf, tw / 2, h / 2 - tf, b, h / 2 - tf, b, h / 2, -tw / 2, h / 2}
    End Function

    Private Shared Function Tourner(a() As Double, ang As Double) As Double()
        Dim r(a.Length - 1) As Double
        For i As Integer = 0 To a.Length \ 2 - 1
            r(2 * i) = a(2 * i) * Math.Cos(ang) - a(2 * i + 1) * Math.Sin(ang)
            r(2 * i + 1) = a(2 * i) * Math.Sin(ang) + a(2 * i + 1) * Math.Cos(ang)
        Next
        Return r
    End Function

    Private Shared Function Calculer(c As SP.STR_CONTOUR, Optional elem6 As Boolean = True, Optional bande As Boolean = True,
                                     Optional ByRef mesh As SP.STR_MESH = Nothing) As SP.STR_SECTION
        Dim s As SP.STR_SECTION, msg As String = "", ms As Integer, w() As Double = Nothing
        ' Exec fills s, mesh, msg and w by reference and returns 0 on success; otherwise msg
        ' carries the reason, shown by the assertion.
        Dim ret As Short = New SP.SectionProperties().Exec(elem6, bande, c, s, mesh, msg, ms, w)
        Assert.True(ret = 0, msg)
        Return s
    End Function

    Private Shared Sub Proche(attendu As Double, valeur As Double, tolRel As Double)
        Assert.True(Math.Abs(valeur - attendu) <= tolRel * Math.Abs(attendu), $"attendu {attendu}, obtenu {valeur}")
    End Sub

    <Fact>
    Public Sub Rectangle_AireInertiesModulesEtTorsion()
        Dim mesh As SP.STR_MESH
        Dim s = Calculer(Boucles("cm", 1000, Rect(1, 2, 10, 20)), mesh:=mesh)
        ' The rectangle 10×20 cm placed at (1,2) has its centroid at (6,12). The inertia about the
        ' origin axis is therefore 6666.67 + 200·12² = 35466.67.
        Proche(200, s.Aire, 0.000000001) : Proche(6, s.yGu, 0.000000001) : Proche(12, s.zGu, 0.000000001)
        Proche(10 * 20 ^ 3 / 12, s.IyGu, 0.000000001) : Proche(20 * 10 ^ 3 / 12, s.IzGu, 0.000000001)
        Proche(10 * 20 ^ 3 / 12 + 200 * 144, s.Iyu, 0.000000001)
        Assert.Equal(0.0, s.tetau) : Assert.Equal(s.IyGu, s.Iyp, 6) : Assert.Equal(s.Iyp + s.Izp, s.Iyzp, 6)
        Proche(10 * 20 ^ 2 / 6, s.Welysupu, 0.000000001) : Proche(20 * 10 ^ 2 / 6, s.Welzinfp, 0.000000001)
        Proche(10 * 20 ^ 2 / 4, s.Wplyp, 0.000000001) : Proche(20 * 10 ^ 2 / 4, s.Wplzp, 0.000000001)
        ' The top fibre lies 10 cm above the centroid, at the mesh node y = 2 + 20 = 22.
        Assert.Equal(10.0, s.vzsupu, 9) : Assert.Equal(22.0, mesh.nodes.y(s.nvzsupu), 9)
        Assert.Equal(s.yGu, s.yGuS) : Assert.Equal(s.yCu, s.yCuS) : Assert.Equal(s.tetau, s.tetauS)
        ' Maillage : environ 1000 triangles, aires cohérentes, tableaux ω alloués et distincts
        Assert.InRange(mesh.triangles.nbtriangles, 700, 1400)
        Proche(200, Enumerable.Range(1, mesh.triangles.nbtriangles).Sum(Function(t) mesh.triangles.area(t)), 0.000000001)
        Assert.Equal(mesh.triangles.nbtriangles, s.w.GetUpperBound(0))
        Assert.NotSame(s.w, mesh.triangles.w)
        ' Saint-Venant : It = k·b·t³ pour b/t = 1, 2, 4
        For Each cas In {New Double() {1, 0.1406}, New Double() {2, 0.229}, New Double() {4, 0.281}}
            Dim b As Double = cas(0) * 2
            Proche(cas(1) * b * 8, Calculer(Boucles("cm", 1000, Rect(0, 0, b, 2))).It, 0.01)
            Proche(cas(1) * b * 8, Calculer(Boucles("cm", 1000, Rect(0, 0, b, 2)), elem6:=False).It, 0.02)
        Next
    End Sub

    <Fact>
    Public Sub Cercle_ItPolaireEtCentreEnG_Elements3Et6Noeuds()
        For Each elem6 In {False, True}
            Dim s = Calculer(Boucles("cm", 1000, Cercle(5, 128)), elem6)
            ' For the 128-gon approximating a circle of diameter 10, It should be π·10⁴/32, about
            ' 981.7.
            Proche(Math.PI * 10 ^ 4 / 32, s.It, 0.01)
            Assert.Equal(0.0, s.yCu, 6) : Assert.Equal(0.0, s.zCu, 6)
        Next
        ' Coordonnées arrondies en Single, comme la fenêtre les lit : section isotrope, θ = 0
        Dim anneau = Boucles("cm", 1000, Tourner(Cercle(6, 97), 0.1234), Tourner(Cercle(5.2, 97, True), 0.1234))
        For k As Integer = 1 To anneau.nodes.nbnodes
            anneau.nodes.x(k) = CSng(anneau.nodes.x(k) + 3) : anneau.nodes.y(k) = CSng(anneau.nodes.y(k) + 7)
        Next
        Assert.Equal(0.0, Calculer(anneau).tetau)
    End Sub

    <Fact>
    Public Sub TubeMince_It()
        Dim s = Calculer(Boucles("mm", 1000, Cercle(102.5, 160), Cercle(97.5, 160, True)))
        ' For a thin tube, It ≈ 2π·r³·t with r = 100 and t = 5, giving about 3.14e7 mm⁴.
        Proche(2 * Math.PI * 100 ^ 3 * 5, s.It, 0.03)
    End Sub

    <Fact>
    Public Sub SectionI_CentreDeCisaillementEnGEtIw()
        Dim h = 300.0, b = 150.0, tf = 10.7, tw = 7.1
        Dim i = {-b / 2, -h / 2, b / 2, -h / 2, b / 2, -h / 2 + tf, tw / 2, -h / 2 + tf, tw / 2, h / 2 - tf, b / 2, h / 2 - tf, b / 2, h / 2,
                 -b / 2, h / 2, -b / 2, h / 2 - tf, -tw / 2, h / 2 - tf, -tw / 2, -h / 2 + tf, -b / 2, -h / 2 + tf}
        Dim s = Calculer(Boucles("mm", 1000, i))
        Assert.True(Math.Abs(s.yCu) < 0.01 AndAlso Math.Abs(s.zCu) < 0.01)
        ' The expected warping constant is tf·b³·(h−tf)²/24, with a 5% tolerance for the mesh.
        Proche(tf * b ^ 3 * (h - tf) ^ 2 / 24, s.Iw, 0.05)
        Assert.True(s.wmax > 0 AndAlso s.wmin < 0)
    End Sub

    <Fact>
    Public Sub ProfilU_CentreDeCisaillementDerriereLAme()
        Dim h = 200.0, b = 75.0, tf = 8.0, tw = 6.0
        ' e is the distance of the channel's shear centre from the web; since the flanges point
        ' toward +y, yCu is expected at −e.
        Dim e As Double = 3 * b ^ 2 * tf / (6 * b * tf + (h - tf) * tw)
        Dim s = Calculer(Boucles("mm", 1000, ProfilU(h, b, tf, tw)))
        Proche(-e, s.yCu, 0.03)
        Assert.Equal(0.0, s.zCu, 2)
    End Sub

    <Fact>
    Public Sub Rotation_AngleSuitEtValeursPrincipalesInchangees()
        Dim u = ProfilU(200, 75, 8, 6)
        Dim s0 = Calculer(Boucles("mm", 1000, u)), s1 = Calculer(Boucles("mm", 1000, Tourner(u, Math.PI / 6)))
        ' Rotating the channel by 30° must add exactly 30° to the principal angle while leaving
        ' the principal values unchanged.
        Assert.Equal(s0.tetau + Math.PI / 6, s1.tetau, 9)
        Proche(s0.Iyp, s1.Iyp, 0.000000001) : Proche(s0.Izp, s1.Izp, 0.000000001) : Proche(s0.Wplyp, s1.Wplyp, 0.000000001)
        Proche(s0.It, s1.It, 0.001) : Proche(s0.yCp, s1.yCp, 0.001)
        Dim r = Calculer(Boucles("cm", 1000, Tourner(Rect(0, 0, 10, 20), 2 * Math.PI / 3)))
        ' A rotation of 2π/3 gives −π/3, the same principal axis minus π.
        Assert.Equal(-Math.PI / 3, r.tetau, 9)
        Proche(10 * 20 ^ 3 / 12, r.Iyp, 0.000000001)
    End Sub

    <Fact>
    Public Sub ReductionDeBandeEtUnites_MemesResultats()
        For Each elem6 In {False, True}
            Dim c = Boucles("mm", 500, ProfilU(200, 75, 8, 6))
            ' Solving with and without bandwidth reduction must give the same It, Iw and shear
            ' centre to 1e-8.
            Dim s0 = Calculer(c, elem6, True), s1 = Calculer(c, elem6, False)
            Proche(s0.It, s1.It, 0.00000001) : Proche(s0.Iw, s1.Iw, 0.00000001) : Proche(s0.yCu, s1.yCu, 0.00000001)
        Next
        Dim mm = Calculer(Boucles("mm", 1000, ProfilU(200, 75, 8, 6))), cm = Calculer(Boucles("cm", 1000, ProfilU(20, 7.5, 0.8, 0.6)))
        ' Dividing every length by 10 scales It by 10⁴, Iw by 10⁶ and the shear-centre position by
        ' 10.
        Proche(mm.It, cm.It * 10 ^ 4, 0.000001) : Proche(mm.Iw, cm.Iw * 10 ^ 6, 0.000001) : Proche(mm.yCu, cm.yCu * 10, 0.000001)
    End Sub

    <Fact>
    Public Sub ContoursNonValides_CodeNonNulEtMessage()
        ' Pointing segment 4 back to node 3 leaves node 1 without a closing segment. The cases are
        ' an empty contour, this open one, and three collinear points.
        Dim ouvert = Boucles("cm", 100, Rect(0, 0, 1, 1)) : ouvert.segments.endnode(4) = 3
        For Each c In {New SP.STR_CONTOUR, ouvert, Boucles("cm", 100, {0, 0, 1, 0, 2, 0})}
            Dim s As SP.STR_SECTION, m As SP.STR_MESH, msg As String = "", ms As Integer, w() As Double = Nothing
            Assert.NotEqual(0S, New SP.SectionProperties().Exec(True, True, c, s, m, msg, ms, w))
            Assert.StartsWith("Contour non valide", msg)
        Next
    End Sub

End Class
