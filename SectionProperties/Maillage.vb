''' <summary>
''' Mailleur en triangles : triangulation de Delaunay contrainte par insertion incrémentale
''' (basculements de Lawson), récupération des segments du contour par découpage en leur milieu,
''' puis raffinement de Ruppert (découpage des segments empiétés, insertion des centres des cercles
''' circonscrits des triangles trop grands ou trop aplatis, coquilles concentriques aux coins).
''' Les triangles sont rangés dans le sens trigonométrique ; le triangle t a les sommets
''' tv(3t..3t+2), le voisin tn(3t+i) et le segment tSeg(3t+i) (-1 si l'arête n'est pas sur le
''' contour) opposés à son sommet local i.
''' </summary>
Friend Class Mailleur

    ''' <summary>Angle minimal visé (degrés).</summary>
    Private Const AngleMin As Double = 20.0
    ''' <summary>Nombre maximal de sommets (soit au plus 32 000 triangles environ).</summary>
    Private Const NbSommetsMax As Integer = 16000
    ''' <summary>Rapport aire visée / (aire / nombre de triangles demandé), étalonné pour obtenir à peu près le nombre demandé.</summary>
    Private Const FacteurAire As Double = 1.6

    ''' <summary>
    ''' Vertex kinds: interior points added by refinement, original contour nodes, split points on
    ''' contour segments, and super-triangle corners. CouperSegment and EstMauvais rely on telling
    ''' contour nodes apart from split points.
    ''' </summary>
    Private Const SommetInterieur As Byte = 0, SommetContour As Byte = 1, SommetSegment As Byte = 2, SommetSuper As Byte = 3

    ' Sommets (0..2 : super-triangle)
    Private nv As Integer
    ''' <summary>
    ''' Vertex arrays start with 256 slots and are doubled by NouveauSommet. Indices 0..2 are the
    ''' super-triangle, so output node numbers are the internal index minus 2.
    ''' </summary>
    Private px(255), py(255) As Double
    Private vType(255) As Byte
    ''' <summary>
    ''' For a split point, vSeg holds the index into segA/segB of the segment it lies on; it is -1
    ''' for other vertices.
    ''' </summary>
    Private vSeg(255) As Integer
    ''' <summary>
    ''' vTri holds one triangle that contains the vertex. DefinirTriangle keeps it current, and
    ''' walks and rotations start from it.
    ''' </summary>
    Private vTri(255) As Integer

    ' Triangles
    Private nt As Integer
    ''' <summary>
    ''' There are three slots per triangle, so the capacity of these arrays is kept at three times
    ''' the length of tIn.
    ''' </summary>
    Private tv(767), tn(767), tSeg(767) As Integer
    ''' <summary>
    ''' tIn is set by MarquerDomaine, and triangles created by splits inherit it from the triangle
    ''' they split.
    ''' </summary>
    Private tIn(255) As Boolean
    ''' <summary>
    ''' Raising marque before each cavity search makes older marks stale without clearing the array.
    ''' </summary>
    Private tMarque(255) As Integer
    Private marque As Integer

    ' Segments du contour (sommets internes de leurs extrémités)
    Private segA As New List(Of Integer), segB As New List(Of Integer)

    ''' <summary>
    ''' These tolerances are set from the diagonal at the start of Mailler and are used by every
    ''' predicate.
    ''' </summary>
    Private lref, tolDist, longMin As Double
    ''' <summary>
    ''' The xorshift state starts from a fixed seed, so the same input always produces the same
    ''' walks and the same mesh.
    ''' </summary>
    Private alea As UInteger = 2463534242UI
    ''' <summary>
    ''' pile holds edge codes 3t + i, meaning the edge opposite local vertex i of triangle t, that
    ''' are waiting for a Delaunay check.
    ''' </summary>
    Private ReadOnly pile As New Stack(Of Integer)
    Private ReadOnly geo As Geometrie

    Friend Sub New(g As Geometrie)
        geo = g
    End Sub

    '==================================================================================================
    ' Programme principal
    '==================================================================================================

    ''' <summary>
    ''' Maille le domaine de geo avec environ nbTriangles triangles et remplit mesh (noeuds, arêtes,
    ''' triangles). triAretes(t, k) est le numéro (1..nbAretes) de l'arête opposée au sommet k.
    ''' </summary>
    Friend Function Mailler(nbTriangles As Integer, ByRef mesh As STR_MESH, ByRef triAretes(,) As Integer,
                            ByRef nbAretes As Integer, ByRef message As String) As Boolean
        ' These must be set before the first insertion, because Classer and Localiser already
        ' depend on them.
        lref = geo.Diagonale
        tolDist = 0.000000000001 * lref
        longMin = 0.0000001 * lref

        ' Super-triangle englobant
        Dim cx As Double = (geo.Xmin + geo.Xmax) / 2, cy As Double = (geo.Ymin + geo.Ymax) / 2
        ' The corners lie at 90°, 210° and 330° on a circle of radius 20·lref, which gives
        ' counterclockwise order. The inscribed circle has radius 10·lref, far beyond the bounding
        ' box, which fits within lref/2 of the centre.
        For k As Integer = 0 To 2
            Dim ang As Double = Math.PI / 2 + k * 2 * Math.PI / 3
            NouveauSommet(cx + 20 * lref * Math.Cos(ang), cy + 20 * lref * Math.Sin(ang), SommetSuper, -1)
        Next
        Dim t0 As Integer = NouveauTriangle()
        ' Neighbours of -1 mark the outer hull, and walks stop there.
        DefinirTriangle(t0, 0, 1, 2, -1, -1, -1, -1, -1, -1)

        ' Noeuds du contour utilisés par les boucles, dans l'ordre de leur numéro
        Dim sommetDuNoeud(geo.NbNoeuds) As Integer
        ' Only nodes that appear in a loop are inserted, so nodes dropped in Geometrie get no
        ' vertex.
        Dim utilise(geo.NbNoeuds) As Boolean
        For Each bcl In geo.Boucles
            For Each n In bcl
                utilise(n) = True
            Next
        Next
        Dim tDepart As Integer = t0
        For n As Integer = 1 To geo.NbNoeuds
            If Not utilise(n) Then Continue For
            Dim t, i As Integer
            Dim loc As Integer = Localiser(geo.X(n), geo.Y(n), tDepart, t, i)
            ' A node within tolDist of a vertex already inserted would merge with it.
            If loc = LocSommet Then
                message = "Contour non valide : noeuds confondus (noeud " & n & ")" : Return False
            End If
            ' A node on an existing edge splits the two triangles that share the edge; otherwise
            ' the containing triangle splits in three.
            Dim v As Integer = If(loc = LocArete, InsererSurArete(t, i, geo.X(n), geo.Y(n), SommetContour, -1),
                                  InsererDansTriangle(t, geo.X(n), geo.Y(n), SommetContour, -1))
            sommetDuNoeud(n) = v
            ' The next walk starts at the last inserted vertex, which is short when consecutive
            ' node numbers are close in space.
            tDepart = vTri(v)
        Next

        ' Segments du contour
        For Each bcl In geo.Boucles
            For k As Integer = 0 To bcl.Length - 1
                ' Segment index s follows loop order, so s joins node k to node k + 1, and the
                ' last segment joins back to the loop's first node.
                segA.Add(sommetDuNoeud(bcl(k))) : segB.Add(sommetDuNoeud(bcl((k + 1) Mod bcl.Length)))
            Next
        Next
        ' Segments must be recovered before MarquerDomaine, because the inside/outside parity
        ' counts crossings of edges marked in tSeg.
        If Not RecupererSegments(message) Then Return False

        MarquerDomaine()

        ' A non-positive request falls back to 1000 triangles.
        Dim nbVise As Integer = If(nbTriangles > 0, nbTriangles, 1000)
        ' For example, an area of 100 with 1000 triangles requested gives a maximum triangle area
        ' of 1.6 × 100 / 1000 = 0.16.
        Raffiner(FacteurAire * geo.Aire / nbVise)

        Sortie(mesh, triAretes, nbAretes)
        ' Sortie runs first, so this check uses the final number of triangles inside the material
        ' and of nodes.
        If mesh.triangles.nbtriangles > 32767 OrElse mesh.nodes.nbnodes > 32767 Then
            message = "Maillage trop fin (plus de 32767 triangles)" : Return False
        End If
        Return True
    End Function

    '==================================================================================================
    ' Stockage
    '==================================================================================================

    Private Function NouveauSommet(x As Double, y As Double, typ As Byte, seg As Integer) As Integer
        ' When full, all five vertex arrays double together so that they share one index range.
        If nv >= px.Length Then
            Dim n As Integer = 2 * px.Length
            ReDim Preserve px(n - 1) : ReDim Preserve py(n - 1) : ReDim Preserve vType(n - 1)
            ReDim Preserve vSeg(n - 1) : ReDim Preserve vTri(n - 1)
        End If
        ' vTri stays -1 until DefinirTriangle first uses the vertex.
        px(nv) = x : py(nv) = y : vType(nv) = typ : vSeg(nv) = seg : vTri(nv) = -1
        nv += 1
        Return nv - 1
    End Function

    Private Function NouveauTriangle() As Integer
        ' Triangles are never freed: each local rewrite redefines old indices and appends new
        ' ones, so nt only grows.
        If nt >= tIn.Length Then
            Dim n As Integer = 2 * tIn.Length
            ReDim Preserve tIn(n - 1) : ReDim Preserve tMarque(n - 1)
            ReDim Preserve tv(3 * n - 1) : ReDim Preserve tn(3 * n - 1) : ReDim Preserve tSeg(3 * n - 1)
        End If
        nt += 1
        Return nt - 1
    End Function

    Private Sub DefinirTriangle(t As Integer, a As Integer, b As Integer, c As Integer, na As Integer, nb As Integer,
                                nc As Integer, sa As Integer, sb As Integer, sc As Integer)
        ' Each rewrite in this class redefines every triangle around the vertices it touches, so
        ' setting vTri here keeps each one pointing at a triangle that contains it.
        Dim k As Integer = 3 * t
        tv(k) = a : tv(k + 1) = b : tv(k + 2) = c
        tn(k) = na : tn(k + 1) = nb : tn(k + 2) = nc
        tSeg(k) = sa : tSeg(k + 1) = sb : tSeg(k + 2) = sc
        vTri(a) = t : vTri(b) = t : vTri(c) = t
    End Sub

    ''' <summary>Dans le triangle voisin nb, remplace la référence à ancien par nouveau.</summary>
    Private Sub Remplacer(nb As Integer, ancien As Integer, nouveau As Integer)
        ' A neighbour of -1 is the hull, and there is nothing to update.
        If nb < 0 Then Return
        For k As Integer = 3 * nb To 3 * nb + 2
            If tn(k) = ancien Then tn(k) = nouveau : Return
        Next
    End Sub

    ''' <summary>
    ''' Returns which local edge of u faces t; it throws if the two triangles are not linked.
    ''' </summary>
    Private Function IndiceVoisin(u As Integer, t As Integer) As Integer
        For k As Integer = 0 To 2
            If tn(3 * u + k) = t Then Return k
        Next
        Throw New InvalidOperationException("maillage incohérent (voisinage)")
    End Function

    Private Function IndiceSommet(t As Integer, v As Integer) As Integer
        For k As Integer = 0 To 2
            If tv(3 * t + k) = v Then Return k
        Next
        Throw New InvalidOperationException("maillage incohérent (sommet)")
    End Function

    '==================================================================================================
    ' Prédicats géométriques
    '==================================================================================================

    Private Function Orient(a As Integer, b As Integer, x As Double, y As Double) As Double
        ' Twice the signed area of (a, b, (x, y)); it is positive when the point lies to the left
        ' of a→b.
        Return (px(b) - px(a)) * (y - py(a)) - (py(b) - py(a)) * (x - px(a))
    End Function

    Private Function Longueur(a As Integer, b As Integer) As Double
        Return Math.Sqrt((px(b) - px(a)) ^ 2 + (py(b) - py(a)) ^ 2)
    End Function

    ''' <summary>Vrai si (x, y) est strictement dans le cercle circonscrit au triangle (a, b, c) trigonométrique.</summary>
    Private Function DansCercle(a As Integer, b As Integer, c As Integer, x As Double, y As Double) As Boolean
        ' This is the incircle determinant with the point as origin, positive inside for a
        ' counterclockwise triangle. perm bounds its rounding scale, so near-cocircular points
        ' count as outside and do not trigger flips back and forth.
        Dim adx As Double = px(a) - x, ady As Double = py(a) - y
        Dim bdx As Double = px(b) - x, bdy As Double = py(b) - y
        Dim cdx As Double = px(c) - x, cdy As Double = py(c) - y
        Dim ad As Double = adx * adx + ady * ady, bd As Double = bdx * bdx + bdy * bdy, cd As Double = cdx * cdx + cdy * cdy
        Dim det As Double = ad * (bdx * cdy - cdx * bdy) + bd * (cdx * ady - adx * cdy) + cd * (adx * bdy - bdx * ady)
        Dim perm As Double = ad * (Math.Abs(bdx * cdy) + Math.Abs(cdx * bdy)) + bd * (Math.Abs(cdx * ady) + Math.Abs(adx * cdy)) +
                             cd * (Math.Abs(adx * bdy) + Math.Abs(bdx * ady))
        Return det > 0.000000000001 * perm
    End Function

    Private Sub CentreCercle(t As Integer, ByRef x As Double, ByRef y As Double)
        Dim a As Integer = tv(3 * t), b As Integer = tv(3 * t + 1), c As Integer = tv(3 * t + 2)
        Dim bx As Double = px(b) - px(a), by As Double = py(b) - py(a)
        Dim cx As Double = px(c) - px(a), cy As Double = py(c) - py(a)
        ' d is zero for a flat triangle, which gives an infinite centre.
        Dim d As Double = 2 * (bx * cy - by * cx)
        Dim b2 As Double = bx * bx + by * by, c2 As Double = cx * cx + cy * cy
        x = px(a) + (cy * b2 - by * c2) / d
        y = py(a) + (bx * c2 - cx * b2) / d
    End Sub

    Private Function Alea3() As Integer
        ' xorshift step with shifts 13, 17 and 5; the remainder modulo 3 picks which edge the walk
        ' tries first.
        alea = alea Xor (alea << 13) : alea = alea Xor (alea >> 17) : alea = alea Xor (alea << 5)
        Return CInt(alea Mod 3UI)
    End Function

    '==================================================================================================
    ' Localisation
    '==================================================================================================

    Private Const LocDedans As Integer = 0, LocArete As Integer = 1, LocSommet As Integer = 2, LocBloque As Integer = 3

    ''' <summary>Classe (x, y) dans le triangle t qui le contient : dedans, sur l'arête i ou sur le sommet i.</summary>
    Private Function Classer(t As Integer, x As Double, y As Double, ByRef i As Integer) As Integer
        ' Vertices are tested before edges, so a point on a vertex is not reported as lying on one
        ' of its edges.
        For k As Integer = 0 To 2
            Dim v As Integer = tv(3 * t + k)
            If (px(v) - x) ^ 2 + (py(v) - y) ^ 2 <= tolDist * tolDist Then i = k : Return LocSommet
        Next
        For k As Integer = 0 To 2
            Dim a As Integer = tv(3 * t + (k + 1) Mod 3), b As Integer = tv(3 * t + (k + 2) Mod 3)
            ' Edge k is opposite vertex k. Orient divided by the edge length is the distance to
            ' the edge line, so the point is on the edge when it lies within tolDist of it.
            If Orient(a, b, x, y) <= tolDist * Longueur(a, b) Then i = k : Return LocArete
        Next
        Return LocDedans
    End Function

    ''' <summary>Marche aléatoire de visibilité à partir de tDepart (sans tenir compte des segments).</summary>
    Private Function Localiser(x As Double, y As Double, tDepart As Integer, ByRef t As Integer, ByRef i As Integer) As Integer
        t = tDepart
        Dim pas As Integer = 0
        Do
            pas += 1
            ' After more steps than there are triangles, the walk is assumed to cycle and the
            ' search falls back to scanning every triangle.
            If pas > nt + 100 Then Return LocaliserExhaustif(x, y, t, i)
            ' Starting from a random edge breaks the cycles a fixed-order visibility walk can
            ' enter.
            Dim r As Integer = Alea3()
            Dim suivant As Integer = -2
            For k As Integer = 0 To 2
                Dim e As Integer = (r + k) Mod 3
                Dim a As Integer = tv(3 * t + (e + 1) Mod 3), b As Integer = tv(3 * t + (e + 2) Mod 3)
                ' The walk crosses the first edge the point lies strictly beyond, by more than the
                ' tolerance.
                If Orient(a, b, x, y) < -tolDist * Longueur(a, b) Then suivant = tn(3 * t + e) : Exit For
            Next
            ' -2 means no edge separates the point from t, so the point is inside or on t.
            If suivant = -2 Then Exit Do
            ' The point is beyond a hull edge, outside the super-triangle.
            If suivant = -1 Then Return LocBloque
            t = suivant
        Loop
        Return Classer(t, x, y, i)
    End Function

    Private Function LocaliserExhaustif(x As Double, y As Double, ByRef t As Integer, ByRef i As Integer) As Integer
        ' This linear scan returns the first triangle that is not strictly separated from the
        ' point.
        For s As Integer = 0 To nt - 1
            Dim ok As Boolean = True
            For k As Integer = 0 To 2
                Dim a As Integer = tv(3 * s + (k + 1) Mod 3), b As Integer = tv(3 * s + (k + 2) Mod 3)
                If Orient(a, b, x, y) < -tolDist * Longueur(a, b) Then ok = False : Exit For
            Next
            If ok Then t = s : Return Classer(s, x, y, i)
        Next
        Return LocBloque
    End Function

    ''' <summary>
    ''' Marche en ligne droite du centre de gravité de t0 vers (x, y), arrêtée par les segments du
    ''' contour : rend LocBloque et l'arête (t, i) du segment rencontré.
    ''' </summary>
    Private Function LocaliserLigne(t0 As Integer, x As Double, y As Double, ByRef t As Integer, ByRef i As Integer) As Integer
        ' The walk starts at the centroid of t0, which is strictly inside it, so the line to the
        ' target is well defined.
        Dim sx As Double = (px(tv(3 * t0)) + px(tv(3 * t0 + 1)) + px(tv(3 * t0 + 2))) / 3
        Dim sy As Double = (py(tv(3 * t0)) + py(tv(3 * t0 + 1)) + py(tv(3 * t0 + 2))) / 3
        Dim dx As Double = x - sx, dy As Double = y - sy
        t = t0
        Dim precedent As Integer = -1
        For pas As Integer = 0 To nt + 100
            Dim sortie As Integer = -1, repli As Integer = -1
            For k As Integer = 0 To 2
                Dim a As Integer = tv(3 * t + (k + 1) Mod 3), b As Integer = tv(3 * t + (k + 2) Mod 3)
                ' Only edges the target lies strictly beyond are candidates for leaving t.
                If Orient(a, b, x, y) < -tolDist * Longueur(a, b) Then
                    ' Going back to the previous triangle is not allowed, which prevents ping-pong
                    ' between two triangles.
                    If tn(3 * t + k) = precedent Then Continue For
                    If repli < 0 Then repli = k
                    ' oa and ob are the sides of a and b relative to the line from the centroid to
                    ' the target. Opposite signs or zero mean the line passes through this edge.
                    Dim oa As Double = dx * (py(a) - sy) - dy * (px(a) - sx)
                    Dim ob As Double = dx * (py(b) - sy) - dy * (px(b) - sx)
                    If (oa <= 0 AndAlso ob >= 0) OrElse (oa >= 0 AndAlso ob <= 0) Then sortie = k : Exit For
                End If
            Next
            ' If rounding leaves no edge straddling the line, the first candidate edge is used
            ' instead.
            If sortie < 0 Then sortie = repli
            If sortie < 0 Then
                ' Aucune arête ne sépare t du point : il est dans t (ou le pas arrière seul le sépare)
                Dim ok As Boolean = True
                For k As Integer = 0 To 2
                    Dim a As Integer = tv(3 * t + (k + 1) Mod 3), b As Integer = tv(3 * t + (k + 2) Mod 3)
                    If Orient(a, b, x, y) < -tolDist * Longueur(a, b) Then ok = False
                Next
                If ok Then Return Classer(t, x, y, i)
                Return LocBloque
            End If
            ' A contour segment or the hull stops the walk; i names the edge that was hit, so
            ' Raffiner can split it.
            If tSeg(3 * t + sortie) >= 0 OrElse tn(3 * t + sortie) < 0 Then i = sortie : Return LocBloque
            precedent = t
            t = tn(3 * t + sortie)
        Next
        ' i = -1 means the step limit ran out and there is no edge to split.
        i = -1
        Return LocBloque
    End Function

    '==================================================================================================
    ' Insertion
    '==================================================================================================

    Private Function InsererDansTriangle(t As Integer, x As Double, y As Double, typ As Byte, seg As Integer) As Integer
        ' Each of the three new triangles keeps p as local vertex 2, so the edges opposite p have
        ' codes 3t + 2 and are pushed for legalisation.
        Dim p As Integer = NouveauSommet(x, y, typ, seg)
        Dim k As Integer = 3 * t
        Dim a As Integer = tv(k), b As Integer = tv(k + 1), c As Integer = tv(k + 2)
        Dim nA As Integer = tn(k), nB As Integer = tn(k + 1), nC As Integer = tn(k + 2)
        Dim sA As Integer = tSeg(k), sB As Integer = tSeg(k + 1), sC As Integer = tSeg(k + 2)
        Dim t2 As Integer = NouveauTriangle(), t3 As Integer = NouveauTriangle()
        tIn(t2) = tIn(t) : tIn(t3) = tIn(t)
        DefinirTriangle(t, a, b, p, t2, t3, nC, -1, -1, sC)
        DefinirTriangle(t2, b, c, p, t3, t, nA, -1, -1, sA)
        DefinirTriangle(t3, c, a, p, t, t2, nB, -1, -1, sB)
        ' nC still borders t through edge a-b, so only the other two outer neighbours need
        ' relinking.
        Remplacer(nA, t, t2) : Remplacer(nB, t, t3)
        pile.Push(3 * t + 2) : pile.Push(3 * t2 + 2) : pile.Push(3 * t3 + 2)
        Legaliser()
        Return p
    End Function

    ''' <summary>Insère (x, y) sur l'arête opposée au sommet local e de t (un segment reste un segment).</summary>
    Private Function InsererSurArete(t As Integer, e As Integer, x As Double, y As Double, typ As Byte, seg As Integer) As Integer
        ' a is the vertex opposite edge b-c, and u is the triangle across that edge with apex d. u
        ' is indexed directly, so the edge must have a triangle on its other side.
        Dim k As Integer = 3 * t
        Dim a As Integer = tv(k + e), b As Integer = tv(k + (e + 1) Mod 3), c As Integer = tv(k + (e + 2) Mod 3)
        Dim nB As Integer = tn(k + (e + 1) Mod 3), sB As Integer = tSeg(k + (e + 1) Mod 3)
        Dim nC As Integer = tn(k + (e + 2) Mod 3), sC As Integer = tSeg(k + (e + 2) Mod 3)
        Dim s As Integer = tSeg(k + e)
        Dim u As Integer = tn(k + e)
        Dim j As Integer = IndiceVoisin(u, t)
        Dim m As Integer = 3 * u
        Dim d As Integer = tv(m + j)
        Dim uC As Integer = tn(m + (j + 1) Mod 3), svC As Integer = tSeg(m + (j + 1) Mod 3)
        Dim uB As Integer = tn(m + (j + 2) Mod 3), svB As Integer = tSeg(m + (j + 2) Mod 3)
        Dim p As Integer = NouveauSommet(x, y, typ, seg)
        Dim t2 As Integer = NouveauTriangle(), u2 As Integer = NouveauTriangle()
        tIn(t2) = tIn(t) : tIn(u2) = tIn(u)
        ' All four triangles carry s on the edge halves along b-c, so a split segment stays marked
        ' on both halves; s is -1 for ordinary edges.
        DefinirTriangle(t, a, b, p, u2, t2, nC, s, -1, sC)
        DefinirTriangle(t2, a, p, c, u, nB, t, s, sB, -1)
        DefinirTriangle(u, d, c, p, t2, u2, uB, s, -1, svB)
        DefinirTriangle(u2, d, p, b, t, uC, u, s, svC, -1)
        ' nC and uB still border t and u, which keep those edges.
        Remplacer(nB, t, t2) : Remplacer(uC, u, u2)
        ' These four codes are the edges opposite p in the four triangles.
        pile.Push(3 * t + 2) : pile.Push(3 * t2 + 1) : pile.Push(3 * u + 2) : pile.Push(3 * u2 + 1)
        Legaliser()
        Return p
    End Function

    ''' <summary>Basculements de Lawson des arêtes empilées (opposées au nouveau sommet), jamais à travers un segment.</summary>
    Private Sub Legaliser()
        While pile.Count > 0
            Dim code As Integer = pile.Pop()
            ' Segment edges are never flipped, which keeps the triangulation constrained; hull
            ' edges have no triangle to flip with.
            If tSeg(code) >= 0 Then Continue While
            Dim u As Integer = tn(code)
            If u < 0 Then Continue While
            Dim t As Integer = code \ 3, i As Integer = code Mod 3
            Dim p As Integer = tv(code), a As Integer = tv(3 * t + (i + 1) Mod 3), b As Integer = tv(3 * t + (i + 2) Mod 3)
            Dim j As Integer = IndiceVoisin(u, t)
            Dim q As Integer = tv(3 * u + j)
            ' p is the vertex that was inserted, and q is the apex across the edge; a flip happens
            ' only if q lies inside the circumcircle of (p, a, b).
            If Not DansCercle(p, a, b, px(q), py(q)) Then Continue While
            ' The flip needs a strictly convex quadrilateral p, a, q, b; otherwise the new edge
            ' p-q would leave the quadrilateral.
            If Orient(p, a, px(q), py(q)) <= 0 OrElse Orient(q, b, px(p), py(p)) <= 0 Then Continue While
            Dim nA As Integer = tn(3 * t + (i + 1) Mod 3), sA As Integer = tSeg(3 * t + (i + 1) Mod 3)
            Dim nB As Integer = tn(3 * t + (i + 2) Mod 3), sB As Integer = tSeg(3 * t + (i + 2) Mod 3)
            Dim uB As Integer = tn(3 * u + (j + 1) Mod 3), svB As Integer = tSeg(3 * u + (j + 1) Mod 3)
            Dim uA As Integer = tn(3 * u + (j + 2) Mod 3), svA As Integer = tSeg(3 * u + (j + 2) Mod 3)
            ' After the flip t = (p, a, q) and u = (q, b, p), sharing edge p-q, and the outer
            ' neighbours and segment marks are moved to their new slots.
            DefinirTriangle(t, p, a, q, uB, u, nB, svB, -1, sB)
            DefinirTriangle(u, q, b, p, nA, t, uA, sA, -1, svA)
            Remplacer(uB, u, t) : Remplacer(nA, t, u)
            ' The newly exposed edges opposite p, a-q in t and q-b in u, are checked next.
            pile.Push(3 * t) : pile.Push(3 * u + 2)
        End While
    End Sub

    '==================================================================================================
    ' Segments
    '==================================================================================================

    ''' <summary>Cherche l'arête (a, b) en tournant autour de a : rend le triangle t et l'indice local e du sommet opposé.</summary>
    Private Function TrouverArete(a As Integer, b As Integer, ByRef t As Integer, ByRef e As Integer) As Boolean
        ' The search turns around a by crossing the edge opposite the vertex after a. It stops on
        ' a full turn back to t0, on reaching the hull, or after 100000 steps.
        Dim t0 As Integer = vTri(a)
        t = t0
        For n As Integer = 0 To 100000
            Dim k As Integer = IndiceSommet(t, a)
            ' e is the local index of the vertex opposite edge a-b.
            If tv(3 * t + (k + 1) Mod 3) = b Then e = (k + 2) Mod 3 : Return True
            If tv(3 * t + (k + 2) Mod 3) = b Then e = (k + 1) Mod 3 : Return True
            t = tn(3 * t + (k + 1) Mod 3)
            If t < 0 OrElse t = t0 Then Return False
        Next
        Return False
    End Function

    ''' <summary>
    ''' Both triangles that share the edge get the segment mark, so either side can see it.
    ''' </summary>
    Private Sub MarquerSegment(t As Integer, e As Integer, s As Integer)
        tSeg(3 * t + e) = s
        Dim u As Integer = tn(3 * t + e)
        If u >= 0 Then tSeg(3 * u + IndiceVoisin(u, t)) = s
    End Sub

    ''' <summary>Fait apparaître chaque segment du contour comme une suite d'arêtes (découpage en leur milieu).</summary>
    Private Function RecupererSegments(ByRef message As String) As Boolean
        ' The stack is filled in reverse, so segment 0 comes off first, and each segment's pieces
        ' are handled depth-first.
        Dim aFaire As New Stack(Of Integer())
        For s As Integer = segA.Count - 1 To 0 Step -1
            aFaire.Push({segA(s), segB(s), s})
        Next
        While aFaire.Count > 0
            Dim item() As Integer = aFaire.Pop()
            Dim a As Integer = item(0), b As Integer = item(1), s As Integer = item(2)
            Dim t, e As Integer
            If TrouverArete(a, b, t, e) Then
                MarquerSegment(t, e, s)
                Continue While
            End If
            ' A piece shorter than longMin, or a full vertex budget, means repeated halving has
            ' not produced the edge.
            If Longueur(a, b) < longMin OrElse nv >= NbSommetsMax Then
                message = "Contour non valide : segments trop proches les uns des autres" : Return False
            End If
            Dim x As Double = (px(a) + px(b)) / 2, y As Double = (py(a) + py(b)) / 2
            Dim i As Integer
            Dim loc As Integer = Localiser(x, y, vTri(a), t, i)
            ' A midpoint landing on a vertex, on another segment, or in no triangle can only
            ' happen when segments come too close.
            If loc = LocSommet OrElse loc = LocBloque OrElse (loc = LocArete AndAlso tSeg(3 * t + i) >= 0) Then
                message = "Contour non valide : segments qui se coupent ou se touchent" : Return False
            End If
            Dim m As Integer = If(loc = LocArete, InsererSurArete(t, i, x, y, SommetSegment, s),
                                  InsererDansTriangle(t, x, y, SommetSegment, s))
            ' (a, m) is pushed last, so the half next to a is recovered first.
            aFaire.Push({m, b, s})
            aFaire.Push({a, m, s})
        End While
        Return True
    End Function

    ''' <summary>Triangles dans la matière : parité du nombre de segments traversés depuis le super-triangle.</summary>
    Private Sub MarquerDomaine()
        ' Breadth-first search from the triangle at super-triangle vertex 0, which lies outside
        ' every contour. Parity flips each time a segment edge is crossed, so the region outside
        ' all contours gets 0, the material gets 1, and a hole gets 0 again.
        Dim parite(nt - 1) As Integer
        Dim vu(nt - 1) As Boolean
        Dim file As New Queue(Of Integer)
        Dim t0 As Integer = vTri(0)
        vu(t0) = True : file.Enqueue(t0)
        While file.Count > 0
            Dim t As Integer = file.Dequeue()
            For k As Integer = 0 To 2
                Dim u As Integer = tn(3 * t + k)
                If u < 0 OrElse vu(u) Then Continue For
                vu(u) = True
                parite(u) = parite(t) Xor If(tSeg(3 * t + k) >= 0, 1, 0)
                file.Enqueue(u)
            Next
        End While
        For t As Integer = 0 To nt - 1
            ' Triangles that touch a super-triangle vertex (index 0, 1 or 2) are never counted as
            ' material.
            tIn(t) = (parite(t) = 1) AndAlso tv(3 * t) > 2 AndAlso tv(3 * t + 1) > 2 AndAlso tv(3 * t + 2) > 2
        Next
    End Sub

    '==================================================================================================
    ' Raffinement de Ruppert
    '==================================================================================================

    Private fileSeg As New Queue(Of Long)
    Private fileTri As New Queue(Of Integer)

    Private Sub EmpilerSegment(t As Integer, e As Integer)
        Dim a As Integer = tv(3 * t + (e + 1) Mod 3), b As Integer = tv(3 * t + (e + 2) Mod 3)
        ' Segments are queued by their endpoint pair, because triangle indices change when
        ' triangles are rewritten; Raffiner finds the edge again with TrouverArete.
        fileSeg.Enqueue(CLng(a) << 32 Or CLng(b))
    End Sub

    ''' <summary>Vrai si l'un des sommets opposés (côté matière) est dans le cercle diamétral de l'arête (t, e).</summary>
    Private Function EstEmpiete(t As Integer, e As Integer) As Boolean
        ' A vertex encroaches when it sees a-b under an obtuse angle, which shows as a negative
        ' dot product. Only triangles on the material side are looked at.
        Dim a As Integer = tv(3 * t + (e + 1) Mod 3), b As Integer = tv(3 * t + (e + 2) Mod 3)
        Dim u As Integer = tn(3 * t + e)
        For cote As Integer = 0 To 1
            Dim s As Integer = If(cote = 0, t, u)
            If s < 0 OrElse Not tIn(s) Then Continue For
            Dim v As Integer = If(cote = 0, tv(3 * t + e), tv(3 * u + IndiceVoisin(u, t)))
            Dim ax As Double = px(a) - px(v), ay As Double = py(a) - py(v)
            Dim bx As Double = px(b) - px(v), by As Double = py(b) - py(v)
            If ax * bx + ay * by < -0.0000000001 * Math.Sqrt((ax * ax + ay * ay) * (bx * bx + by * by)) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Coupe le segment (t, e) : au milieu, ou à une distance puissance de 2 du sommet du contour
    ''' s'il n'y en a qu'un aux extrémités (coquilles concentriques). Rend le nouveau sommet ou -1.
    ''' </summary>
    Private Function CouperSegment(t As Integer, e As Integer) As Integer
        Dim a As Integer = tv(3 * t + (e + 1) Mod 3), b As Integer = tv(3 * t + (e + 2) Mod 3)
        Dim L As Double = Longueur(a, b)
        ' -1 means the piece is too short or the vertex budget is used up.
        If L < longMin OrElse nv >= NbSommetsMax Then Return -1
        Dim r As Double = 0.5
        ' Exactly one endpoint is an original contour node.
        If (vType(a) = SommetContour) <> (vType(b) = SommetContour) Then
            ' Puissance de 2 de la longueur de référence : coquilles indépendantes de l'unité
            Dim d As Double = lref * Math.Pow(2, Math.Round(Math.Log(L / 2 / lref, 2)))
            r = If(vType(a) = SommetContour, d / L, 1 - d / L)
        End If
        Dim x As Double = px(a) + r * (px(b) - px(a)), y As Double = py(a) + r * (py(b) - py(a))
        ' The new vertex records the segment it lies on, which EstMauvais reads through vSeg.
        Dim m As Integer = InsererSurArete(t, e, x, y, SommetSegment, tSeg(3 * t + e))
        ApresInsertion(m)
        Return m
    End Function

    ''' <summary>Met en file les triangles autour du nouveau sommet m et leurs segments.</summary>
    Private Sub ApresInsertion(m As Integer)
        ' The loop turns around m through the neighbour opposite the vertex after m, and stops on
        ' coming back to t0 or on reaching the hull.
        Dim t0 As Integer = vTri(m), t As Integer = t0
        Do
            If tIn(t) Then fileTri.Enqueue(t)
            For k As Integer = 0 To 2
                ' Segment edges of the surrounding triangles are queued, including the two halves
                ' of a segment m has just split.
                If tSeg(3 * t + k) >= 0 Then EmpilerSegment(t, k)
            Next
            Dim i As Integer = IndiceSommet(t, m)
            t = tn(3 * t + (i + 1) Mod 3)
        Loop While t >= 0 AndAlso t <> t0
    End Sub

    Private Function EstMauvais(t As Integer, aireMax As Double, b2 As Double) As Boolean
        Dim a As Integer = tv(3 * t), b As Integer = tv(3 * t + 1), c As Integer = tv(3 * t + 2)
        ' Triangles are counterclockwise, so this area is positive for any triangle that is not
        ' flat.
        Dim aire As Double = Orient(a, b, px(c), py(c)) / 2
        If aire > aireMax Then Return True
        Dim la As Double = (px(b) - px(c)) ^ 2 + (py(b) - py(c)) ^ 2  ' opposée à a
        Dim lb As Double = (px(c) - px(a)) ^ 2 + (py(c) - py(a)) ^ 2
        Dim lc As Double = (px(a) - px(b)) ^ 2 + (py(a) - py(b)) ^ 2
        Dim lmin As Double = Math.Min(la, Math.Min(lb, lc))
        ' Flat or inverted triangles are never reported as bad.
        If aire <= 0 Then Return False
        ' R = la'·lb'·lc' / (4A) with side lengths la' etc., so R² = la·lb·lc / (16A²) using the
        ' squared lengths.
        Dim r2 As Double = la * lb * lc / (16 * aire * aire)
        ' The smallest angle θ satisfies R / lmin = 1 / (2 sin θ), so R² ≤ b2·lmin means θ is at
        ' least AngleMin.
        If r2 <= b2 * lmin Then Return False
        ' Edges shorter than longMin are left alone, which bounds refinement near tiny features.
        If lmin < longMin * longMin Then Return False
        ' Petit angle du contour : les deux extrémités de l'arête la plus courte sont sur deux segments
        ' issus d'un même sommet, à la même distance de lui (coquilles) : on ne coupe pas.
        Dim p, q As Integer
        If lmin = la Then
            p = b : q = c
        ElseIf lmin = lb Then
            p = c : q = a
        Else
            p = a : q = b
        End If
        ' Two split points on different segments that meet at a shared node, at distances within
        ' 0.1% of each other, sit on the same shell; refining there would keep cutting that small
        ' corner angle.
        If vType(p) = SommetSegment AndAlso vType(q) = SommetSegment AndAlso vSeg(p) <> vSeg(q) Then
            Dim s1 As Integer = vSeg(p), s2 As Integer = vSeg(q), sommet As Integer = -1
            If segA(s1) = segA(s2) OrElse segA(s1) = segB(s2) Then sommet = segA(s1)
            If segB(s1) = segA(s2) OrElse segB(s1) = segB(s2) Then sommet = segB(s1)
            If sommet >= 0 Then
                Dim d1 As Double = Longueur(p, sommet), d2 As Double = Longueur(q, sommet)
                If Math.Abs(d1 - d2) <= 0.001 * Math.Max(d1, d2) Then Return False
            End If
        End If
        Return True
    End Function

    Private Sub Raffiner(aireMax As Double)
        ' sin 20° ≈ 0.342, so b2 = 1 / 0.684² ≈ 2.14.
        Dim b2 As Double = 1 / (2 * Math.Sin(AngleMin * Math.PI / 180)) ^ 2
        ' The queues are seeded with every material triangle and every segment edge it has.
        For t As Integer = 0 To nt - 1
            If Not tIn(t) Then Continue For
            fileTri.Enqueue(t)
            For k As Integer = 0 To 2
                If tSeg(3 * t + k) >= 0 Then EmpilerSegment(t, k)
            Next
        Next
        Dim empietes As New List(Of Long)
        Do
            ' 1. Segments empiétés
            While fileSeg.Count > 0
                Dim cle As Long = fileSeg.Dequeue()
                Dim a As Integer = CInt(cle >> 32), b As Integer = CInt(cle And &HFFFFFFFFL)
                Dim t, e As Integer
                ' A key can be stale: the edge may be gone, or it may no longer be a segment.
                If Not TrouverArete(a, b, t, e) OrElse tSeg(3 * t + e) < 0 Then Continue While
                If Not EstEmpiete(t, e) Then Continue While
                ' A full vertex budget stops refinement, and the mesh built so far is still
                ' written out.
                If nv >= NbSommetsMax Then Return
                CouperSegment(t, e)
            End While
            ' 2. Un triangle trop grand ou trop aplati
            If fileTri.Count = 0 Then Exit Do
            Dim tm As Integer = fileTri.Dequeue()
            ' The queued index may now name a redefined triangle, so the test is run on its
            ' current shape.
            If Not tIn(tm) OrElse Not EstMauvais(tm, aireMax, b2) Then Continue Do
            If nv >= NbSommetsMax Then Return
            Dim cx, cy As Double
            CentreCercle(tm, cx, cy)
            Dim tc, ic As Integer
            Dim loc As Integer = LocaliserLigne(tm, cx, cy, tc, ic)
            ' A circumcentre on an existing vertex is skipped, and the triangle is left as it is.
            If loc = LocSommet Then Continue Do
            If loc = LocBloque OrElse (loc = LocArete AndAlso tSeg(3 * tc + ic) >= 0) Then
                ' Le centre est derrière un segment du contour : on coupe ce segment
                If ic >= 0 AndAlso tSeg(3 * tc + ic) >= 0 Then
                    ' tm is queued again so that it is re-tested after the split changes its
                    ' neighbourhood.
                    If CouperSegment(tc, ic) >= 0 Then fileTri.Enqueue(tm)
                End If
                Continue Do
            End If
            ' A centre that falls in a triangle outside the material is not inserted.
            If Not tIn(tc) Then Continue Do
            ' Segments dont le cercle diamétral contient le centre (dans la cavité de Delaunay)
            empietes.Clear()
            ' False means the centre lies within 1000·tolDist of a cavity vertex, so it is
            ' skipped.
            If Not ChercherEmpietes(tc, cx, cy, empietes) Then Continue Do
            ' This is the rule of Ruppert's refinement: a centre that encroaches a segment is not
            ' inserted, and the encroached segments are split instead.
            If empietes.Count > 0 Then
                Dim coupe As Boolean = False
                For Each cle In empietes
                    Dim t, e As Integer
                    If TrouverArete(CInt(cle >> 32), CInt(cle And &HFFFFFFFFL), t, e) AndAlso tSeg(3 * t + e) >= 0 Then
                        If CouperSegment(t, e) >= 0 Then coupe = True
                    End If
                Next
                If coupe Then fileTri.Enqueue(tm)
                Continue Do
            End If
            Dim m As Integer = If(loc = LocArete, InsererSurArete(tc, ic, cx, cy, SommetInterieur, -1),
                                  InsererDansTriangle(tc, cx, cy, SommetInterieur, -1))
            ApresInsertion(m)
        Loop
    End Sub

    ''' <summary>
    ''' Parcourt la cavité de (x, y) (triangles dont le cercle circonscrit le contient, sans
    ''' traverser de segment) et relève les segments empiétés. Rend False si le point est trop près
    ''' d'un sommet existant.
    ''' </summary>
    Private Function ChercherEmpietes(t0 As Integer, x As Double, y As Double, liste As List(Of Long)) As Boolean
        ' Depth-first search over material triangles whose circumcircle contains the point, never
        ' crossing a segment edge; the area it covers is the area the insertion would
        ' retriangulate.
        marque += 1
        Dim aVoir As New Stack(Of Integer)
        aVoir.Push(t0) : tMarque(t0) = marque
        While aVoir.Count > 0
            Dim t As Integer = aVoir.Pop()
            For k As Integer = 0 To 2
                Dim v As Integer = tv(3 * t + k)
                ' Any vertex within 1000·tolDist of the point stops the search and makes the
                ' caller skip the centre.
                If (px(v) - x) ^ 2 + (py(v) - y) ^ 2 < (1000 * tolDist) ^ 2 Then Return False
                Dim code As Integer = 3 * t + k
                If tSeg(code) >= 0 Then
                    Dim a As Integer = tv(3 * t + (k + 1) Mod 3), b As Integer = tv(3 * t + (k + 2) Mod 3)
                    ' A negative dot product means the point sees a-b under an obtuse angle, so it
                    ' lies inside the diametral circle of that segment.
                    If (px(a) - x) * (px(b) - x) + (py(a) - y) * (py(b) - y) < 0 Then liste.Add(CLng(a) << 32 Or CLng(b))
                Else
                    Dim u As Integer = tn(code)
                    If u >= 0 AndAlso tMarque(u) <> marque AndAlso tIn(u) AndAlso
                       DansCercle(tv(3 * u), tv(3 * u + 1), tv(3 * u + 2), x, y) Then
                        tMarque(u) = marque : aVoir.Push(u)
                    End If
                End If
            Next
        End While
        Return True
    End Function

    '==================================================================================================
    ' Sortie
    '==================================================================================================

    Private Sub Sortie(ByRef mesh As STR_MESH, ByRef triAretes(,) As Integer, ByRef nbAretes As Integer)
        ' Noeuds : tous les sommets hors super-triangle, numéros internes - 2
        Dim nn As Integer = nv - 3
        ' There are nv - 3 output nodes, numbered 1..nn, with node number equal to internal index
        ' minus 2.
        mesh.nodes.nbnodes = nn
        ReDim mesh.nodes.x(nn) : ReDim mesh.nodes.y(nn) : ReDim mesh.nodes.onborder(nn)
        For v As Integer = 3 To nv - 1
            mesh.nodes.x(v - 2) = px(v) : mesh.nodes.y(v - 2) = py(v)
            ' Both original contour nodes and segment split points count as border nodes.
            mesh.nodes.onborder(v - 2) = (vType(v) = SommetContour OrElse vType(v) = SommetSegment)
        Next
        ' Triangles dans la matière
        Dim numTri(nt - 1) As Integer
        Dim ntri As Integer = 0
        For t As Integer = 0 To nt - 1
            ' numTri gives each material triangle a 1-based output number in order of its internal
            ' index.
            If tIn(t) Then ntri += 1 : numTri(t) = ntri
        Next
        mesh.triangles.nbtriangles = ntri
        ReDim mesh.triangles.vertices(ntri, 3) : ReDim mesh.triangles.area(ntri) : ReDim mesh.triangles.w(ntri)
        ReDim triAretes(ntri, 3)
        Dim debA As New List(Of Integer), finA As New List(Of Integer), bordA As New List(Of Boolean)
        For t As Integer = 0 To nt - 1
            If Not tIn(t) Then Continue For
            Dim r As Integer = numTri(t)
            For k As Integer = 0 To 2
                mesh.triangles.vertices(r, k + 1) = tv(3 * t + k) - 2
            Next
            ' The area is positive because triangles are counterclockwise.
            mesh.triangles.area(r) = Orient(tv(3 * t), tv(3 * t + 1), px(tv(3 * t + 2)), py(tv(3 * t + 2))) / 2
            For k As Integer = 0 To 2
                Dim u As Integer = tn(3 * t + k)
                ' An edge is on the border if it is a segment, lies on the hull, or faces a
                ' triangle outside the material.
                Dim bord As Boolean = tSeg(3 * t + k) >= 0 OrElse u < 0 OrElse Not tIn(u)
                ' An interior edge is numbered by the triangle with the smaller index; the larger
                ' one reuses that number, since triangles are visited in increasing index order.
                If bord OrElse u > t Then
                    debA.Add(tv(3 * t + (k + 1) Mod 3) - 2) : finA.Add(tv(3 * t + (k + 2) Mod 3) - 2) : bordA.Add(bord)
                    ' Edge numbers are 1-based: the count right after adding the edge.
                    triAretes(r, k + 1) = debA.Count
                Else
                    triAretes(r, k + 1) = triAretes(numTri(u), IndiceVoisin(u, t) + 1)
                End If
            Next
        Next
        nbAretes = debA.Count
        mesh.segments.nbsegments = nbAretes
        ' Output edge arrays are 1-based and index 0 stays unused, like the node and triangle
        ' arrays.
        ReDim mesh.segments.startnode(nbAretes) : ReDim mesh.segments.endnode(nbAretes) : ReDim mesh.segments.onborder(nbAretes)
        For k As Integer = 1 To nbAretes
            mesh.segments.startnode(k) = debA(k - 1) : mesh.segments.endnode(k) = finA(k - 1) : mesh.segments.onborder(k) = bordA(k - 1)
        Next
    End Sub

End Class
