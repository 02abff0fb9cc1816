''' <summary>
''' Contour validé : boucles fermées, orientées matière à gauche (contours extérieurs dans le sens
''' trigonométrique, trous dans le sens horaire), quel que soit le sens donné dans le fichier.
''' </summary>
Friend Class Geometrie

    ''' <summary>Coordonnées des noeuds du contour (indices 1..NbNoeuds), repère yOz : X = y, Y = z.</summary>
    Friend X() As Double
    Friend Y() As Double
    ''' <summary>
    ''' X and Y are sized NbNoeuds + 1 and filled from index 1, so index 0 is never used and every
    ''' node number in Boucles lies in 1..NbNoeuds.
    ''' </summary>
    Friend NbNoeuds As Integer
    ''' <summary>Numéros des noeuds de chaque boucle (premier noeud non répété), matière à gauche.</summary>
    Friend Boucles As New List(Of Integer())
    ''' <summary>Encombrement des noeuds utilisés.</summary>
    Friend Xmin, Xmax, Ymin, Ymax As Double
    ''' <summary>Aire totale (trous déduits).</summary>
    Friend Aire As Double

    ''' <summary>Longueur de référence : diagonale de l'encombrement.</summary>
    Friend ReadOnly Property Diagonale As Double
        Get
            ' Serves as the length scale for every relative tolerance here and in the mesher; it
            ' is zero when all used nodes coincide.
            Return Math.Sqrt((Xmax - Xmin) ^ 2 + (Ymax - Ymin) ^ 2)
        End Get
    End Property

    ''' <summary>
    ''' Vérifie le contour (noeuds, boucles fermées, aire non nulle, segments sans contact) et
    ''' construit les boucles orientées. Rend Nothing et un message si le contour n'est pas valide.
    ''' </summary>
    Friend Shared Function Construire(ByRef contour As STR_CONTOUR, ByRef message As String) As Geometrie
        ' The input arrays are read from index 1 to the count, so each one needs at least count +
        ' 1 elements; index 0 is never read.
        Dim nbn As Integer = contour.nodes.nbnodes
        If nbn <= 0 OrElse contour.nodes.x Is Nothing OrElse contour.nodes.y Is Nothing Then
            message = "Contour non valide : aucun noeud" : Return Nothing
        End If
        ' Checked before any copy so that a short array gives a message instead of an index
        ' exception.
        If contour.nodes.x.Length < nbn + 1 OrElse contour.nodes.y.Length < nbn + 1 Then
            message = "Contour non valide : tableaux de coordonnées trop courts" : Return Nothing
        End If
        Dim nbs As Integer = contour.segments.nbsegments
        ' Segment k runs from deb(k) to fin(k), both 1-based node numbers.
        Dim deb() As Integer = contour.segments.startnode, fin() As Integer = contour.segments.endnode
        If nbs < 3 OrElse deb Is Nothing OrElse fin Is Nothing Then
            message = "Contour non valide : moins de trois segments" : Return Nothing
        End If
        If deb.Length < nbs + 1 OrElse fin.Length < nbs + 1 Then
            message = "Contour non valide : tableaux de segments trop courts" : Return Nothing
        End If

        ' Every node is copied, including nodes no segment uses; only nodes reached through the
        ' loops count in the bounding box and tolerances below.
        Dim g As New Geometrie
        g.NbNoeuds = nbn
        ReDim g.X(nbn) : ReDim g.Y(nbn)
        For k As Integer = 1 To nbn
            g.X(k) = contour.nodes.x(k) : g.Y(k) = contour.nodes.y(k)
        Next

        ' Découpage en boucles : segments consécutifs, une boucle se ferme quand le noeud de fin
        ' est le noeud de départ de son premier segment.
        Dim brutes As New List(Of List(Of Integer))
        ' courante collects the start node of each segment of the open loop, and premier is the
        ' index of that loop's first segment. With segments 1→2, 2→3, 3→1, 4→5, 5→6, 6→4, the loop
        ' [1,2,3] closes at k = 3 and premier becomes 4; [4,5,6] closes at k = 6 and premier
        ' becomes 7, past nbs.
        Dim courante As New List(Of Integer)
        Dim premier As Integer = 1
        For k As Integer = 1 To nbs
            Dim a As Integer = deb(k), b As Integer = fin(k)
            If a < 1 OrElse a > nbn OrElse b < 1 OrElse b > nbn Then
                message = "Contour non valide : numéro de noeud hors limites (segment " & k & ")" : Return Nothing
            End If
            ' Continuity is not checked for the first segment of a loop, because nothing comes
            ' before it in that loop.
            If k > premier AndAlso a <> fin(k - 1) Then
                message = "Contour non valide : boucle ouverte (segment " & k & ")" : Return Nothing
            End If
            courante.Add(a)
            ' A loop closes the first time a segment ends on the loop's start node, so a later
            ' segment cannot extend it.
            If b = deb(premier) Then
                brutes.Add(courante)
                courante = New List(Of Integer)
                premier = k + 1
            End If
        Next
        ' A premier still in range means the last segments never returned to their start node.
        If premier <= nbs Then
            message = "Contour non valide : boucle ouverte (la boucle commençant au segment " & premier & " n'est pas fermée)"
            Return Nothing
        End If

        ' Encombrement et coordonnées finies
        g.Xmin = Double.MaxValue : g.Ymin = Double.MaxValue : g.Xmax = -Double.MaxValue : g.Ymax = -Double.MaxValue
        ' The bounding box covers only nodes used by loops, and each of those nodes is checked for
        ' NaN or infinity before it is used.
        For Each bcl In brutes
            For Each n In bcl
                If Double.IsNaN(g.X(n)) OrElse Double.IsInfinity(g.X(n)) OrElse Double.IsNaN(g.Y(n)) OrElse Double.IsInfinity(g.Y(n)) Then
                    message = "Contour non valide : coordonnée non numérique (noeud " & n & ")" : Return Nothing
                End If
                g.Xmin = Math.Min(g.Xmin, g.X(n)) : g.Xmax = Math.Max(g.Xmax, g.X(n))
                g.Ymin = Math.Min(g.Ymin, g.Y(n)) : g.Ymax = Math.Max(g.Ymax, g.Y(n))
            Next
        Next
        Dim lref As Double = g.Diagonale
        ' A zero diagonal means all used nodes coincide, so no tolerance below could be positive.
        If Not (lref > 0) Then
            message = "Contour non valide : aire nulle" : Return Nothing
        End If

        ' Suppression des segments de longueur nulle (noeuds consécutifs confondus)
        Dim tolLong As Double = 0.000000000001 * lref
        ' aires holds the signed area of each loop and stays parallel to g.Boucles.
        Dim aires As New List(Of Double)
        For Each bcl In brutes
            Dim propre As New List(Of Integer)
            For Each n In bcl
                ' A node within tolLong of the last kept node is dropped, so runs of coincident
                ' consecutive nodes collapse to one node.
                If propre.Count = 0 OrElse Distance(g, propre(propre.Count - 1), n) > tolLong Then propre.Add(n)
            Next
            ' The loop wraps around, so trailing nodes that coincide with the first node are also
            ' dropped; otherwise the closing segment would have zero length.
            While propre.Count > 1 AndAlso Distance(g, propre(propre.Count - 1), propre(0)) <= tolLong
                propre.RemoveAt(propre.Count - 1)
            End While
            ' With fewer than three distinct nodes the area is taken as zero, and the test below
            ' rejects the loop.
            Dim aire As Double = If(propre.Count >= 3, AireBoucle(g, propre), 0.0)
            ' The threshold scales with lref squared, so the test does not depend on the drawing
            ' unit.
            If Math.Abs(aire) <= 0.000000000001 * lref * lref Then
                message = "Contour non valide : boucle d'aire nulle" : Return Nothing
            End If
            ' Loops are stored in their input orientation for now; the nesting step below reverses
            ' them where needed.
            g.Boucles.Add(propre.ToArray())
            aires.Add(aire)
        Next

        ' This runs before the nesting step because that step tests a single node per loop, which
        ' only gives the right containment when loops neither cross nor touch.
        If Not g.VerifierContacts(message) Then Return Nothing

        ' Imbrication : une boucle contenue dans un nombre pair d'autres borde de la matière à
        ' l'intérieur (contour extérieur), dans un nombre impair c'est un trou.
        Dim nb As Integer = g.Boucles.Count
        g.Aire = 0
        For i As Integer = 0 To nb - 1
            ' The first node of loop i is tested against every other loop; since loops do not
            ' touch, that node is strictly inside or outside each one.
            Dim n0 As Integer = g.Boucles(i)(0)
            Dim profondeur As Integer = 0
            For j As Integer = 0 To nb - 1
                If j <> i AndAlso g.PointDansBoucle(g.X(n0), g.Y(n0), g.Boucles(j)) Then profondeur += 1
            Next
            ' An outer contour has depth 0 and is exterior, a hole inside it has depth 1, and an
            ' island inside that hole has depth 2, so it is exterior again.
            Dim exterieur As Boolean = (profondeur Mod 2 = 0)
            ' A positive area means counterclockwise. If the sign disagrees with the role, the
            ' loop is reversed and its area negated; for example, a hole given counterclockwise
            ' with area +4 becomes clockwise with area -4.
            If (aires(i) > 0) <> exterieur Then
                Array.Reverse(g.Boucles(i))
                aires(i) = -aires(i)
            End If
            ' Outer contours add and holes subtract, so Aire is the net material area.
            g.Aire += aires(i)
        Next
        ' This rejects the case where holes cancel the outer area, and any net negative total.
        If Not (g.Aire > 0.000000000001 * lref * lref) Then
            message = "Contour non valide : aire nulle" : Return Nothing
        End If
        Return g
    End Function

    Private Shared Function Distance(g As Geometrie, a As Integer, b As Integer) As Double
        Return Math.Sqrt((g.X(b) - g.X(a)) ^ 2 + (g.Y(b) - g.Y(a)) ^ 2)
    End Function

    ''' <summary>
    ''' Shoelace sum taken relative to the first node, which limits cancellation for coordinates far
    ''' from the origin. For the unit square (0,0),(1,0),(1,1),(0,1), s = 2 and the result is +1,
    ''' which is positive for counterclockwise order.
    ''' </summary>
    Private Shared Function AireBoucle(g As Geometrie, bcl As List(Of Integer)) As Double
        Dim s As Double = 0
        Dim x0 As Double = g.X(bcl(0)), y0 As Double = g.Y(bcl(0))
        For k As Integer = 0 To bcl.Count - 1
            Dim a As Integer = bcl(k), b As Integer = bcl((k + 1) Mod bcl.Count)
            s += (g.X(a) - x0) * (g.Y(b) - y0) - (g.X(b) - x0) * (g.Y(a) - y0)
        Next
        Return s / 2
    End Function

    ''' <summary>Test du point dans le polygone (nombre de croisements).</summary>
    Friend Function PointDansBoucle(px As Double, py As Double, bcl() As Integer) As Boolean
        ' A horizontal ray is cast toward +x from (px, py). The half-open test (ya > py) <> (yb >
        ' py) counts a vertex lying on the ray only once and skips horizontal edges, so yb - ya is
        ' never zero in the division.
        Dim dedans As Boolean = False
        Dim n As Integer = bcl.Length
        For k As Integer = 0 To n - 1
            Dim xa As Double = X(bcl(k)), ya As Double = Y(bcl(k))
            Dim xb As Double = X(bcl((k + 1) Mod n)), yb As Double = Y(bcl((k + 1) Mod n))
            If (ya > py) <> (yb > py) Then
                Dim xi As Double = xa + (py - ya) * (xb - xa) / (yb - ya)
                If px < xi Then dedans = Not dedans
            End If
        Next
        Return dedans
    End Function

    ''' <summary>
    ''' Vérifie que les segments ne se coupent ni ne se touchent (hors segments consécutifs d'une
    ''' même boucle, qui ne doivent pas se replier l'un sur l'autre). Balayage selon x.
    ''' </summary>
    Private Function VerifierContacts(ByRef message As String) As Boolean
        ' This tolerance is much coarser than the area tolerance, so segments that nearly touch
        ' are also rejected.
        Dim tol As Double = 0.000000001 * Diagonale
        ' Every loop edge is flattened into one list; sBoucle and sRang keep its loop and its rank
        ' so that adjacency can be detected later.
        Dim sa As New List(Of Integer), sb As New List(Of Integer), sBoucle As New List(Of Integer), sRang As New List(Of Integer)
        For i As Integer = 0 To Boucles.Count - 1
            Dim bcl() As Integer = Boucles(i)
            For k As Integer = 0 To bcl.Length - 1
                sa.Add(bcl(k)) : sb.Add(bcl((k + 1) Mod bcl.Length)) : sBoucle.Add(i) : sRang.Add(k)
            Next
        Next
        Dim ns As Integer = sa.Count
        Dim x0(ns - 1), x1(ns - 1), y0(ns - 1), y1(ns - 1) As Double
        Dim ordre(ns - 1) As Integer
        For s As Integer = 0 To ns - 1
            ' Each box is enlarged by tol, so segments closer than tol still get tested.
            x0(s) = Math.Min(X(sa(s)), X(sb(s))) - tol : x1(s) = Math.Max(X(sa(s)), X(sb(s))) + tol
            y0(s) = Math.Min(Y(sa(s)), Y(sb(s))) - tol : y1(s) = Math.Max(Y(sa(s)), Y(sb(s))) + tol
            ordre(s) = s
        Next
        ' A copy of x0 is sorted as the key, so x0 itself stays indexed by segment while ordre
        ' gives the sweep order.
        Dim cles() As Double = CType(x0.Clone(), Double())
        Array.Sort(cles, ordre)
        For ii As Integer = 0 To ns - 1
            Dim s As Integer = ordre(ii)
            For jj As Integer = ii + 1 To ns - 1
                Dim r As Integer = ordre(jj)
                ' Candidates come in increasing x0, so once one starts to the right of s's box,
                ' none of the later ones can overlap it.
                If x0(r) > x1(s) Then Exit For
                If y0(r) > y1(s) OrElse y1(r) < y0(s) Then Continue For
                Dim adjacents As Boolean = False
                If sBoucle(s) = sBoucle(r) Then
                    Dim n As Integer = Boucles(sBoucle(s)).Length
                    ' Ranks are compared modulo the loop length, so the last and first segments
                    ' count as adjacent. In a three-segment loop every pair is adjacent, so such
                    ' loops never reach SegmentsEnContact.
                    adjacents = ((sRang(s) + 1) Mod n = sRang(r)) OrElse ((sRang(r) + 1) Mod n = sRang(s))
                End If
                If adjacents Then
                    ' Segments consécutifs : refus d'un repli (aller-retour sur la même droite)
                    Dim v, p, q As Integer
                    ' v is the shared node, p is the far end of s, and q is the far end of r.
                    If sb(s) = sa(r) Then
                        v = sb(s) : p = sa(s) : q = sb(r)
                    Else
                        v = sa(s) : p = sb(s) : q = sa(r)
                    End If
                    Dim ux As Double = X(p) - X(v), uy As Double = Y(p) - Y(v)
                    Dim wx As Double = X(q) - X(v), wy As Double = Y(q) - Y(v)
                    Dim lu As Double = Math.Sqrt(ux * ux + uy * uy), lw As Double = Math.Sqrt(wx * wx + wy * wy)
                    ' A near-zero cross product means collinear, and a positive dot product means
                    ' both segments leave v in the same direction, so they overlap. With v =
                    ' (0,0), p = (2,0), q = (1,0) the test rejects the pair; with q = (-1,0) the
                    ' dot product is negative and the straight continuation is accepted.
                    If Math.Abs(ux * wy - uy * wx) <= 0.000000000001 * lu * lw AndAlso ux * wx + uy * wy > 0 Then
                        message = "Contour non valide : segments superposés (noeud " & v & ")" : Return False
                    End If
                ElseIf SegmentsEnContact(sa(s), sb(s), sa(r), sb(r), tol) Then
                    message = "Contour non valide : segments qui se coupent ou se touchent (noeuds " &
                              sa(s) & "-" & sb(s) & " et " & sa(r) & "-" & sb(r) & ")"
                    Return False
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Twice the signed area of (a, b, c); it is positive when c lies to the left of a→b.
    ''' </summary>
    Private Function Orient(a As Integer, b As Integer, c As Integer) As Double
        Return (X(b) - X(a)) * (Y(c) - Y(a)) - (Y(b) - Y(a)) * (X(c) - X(a))
    End Function

    ''' <summary>
    ''' The projection parameter is clamped to [0, 1] so the nearest point stays on the segment; a
    ''' zero-length segment gives t = 0, which is the distance to a.
    ''' </summary>
    Private Function DistPointSegment(p As Integer, a As Integer, b As Integer) As Double
        Dim dx As Double = X(b) - X(a), dy As Double = Y(b) - Y(a)
        Dim l2 As Double = dx * dx + dy * dy
        Dim t As Double = If(l2 > 0, ((X(p) - X(a)) * dx + (Y(p) - Y(a)) * dy) / l2, 0.0)
        t = Math.Max(0.0, Math.Min(1.0, t))
        Return Math.Sqrt((X(a) + t * dx - X(p)) ^ 2 + (Y(a) + t * dy - Y(p)) ^ 2)
    End Function

    Private Function SegmentsEnContact(a As Integer, b As Integer, c As Integer, d As Integer, tol As Double) As Boolean
        ' A proper crossing needs strictly opposite signs on both sides. Collinear and touching
        ' cases give zero signs and are left to the distance test.
        Dim d1 As Double = Orient(c, d, a), d2 As Double = Orient(c, d, b)
        Dim d3 As Double = Orient(a, b, c), d4 As Double = Orient(a, b, d)
        If ((d1 > 0 AndAlso d2 < 0) OrElse (d1 < 0 AndAlso d2 > 0)) AndAlso
           ((d3 > 0 AndAlso d4 < 0) OrElse (d3 < 0 AndAlso d4 > 0)) Then Return True
        ' When two segments do not cross properly, their closest approach involves an endpoint, so
        ' the smallest endpoint-to-segment distance catches touching and near misses.
        Dim dist As Double = Math.Min(Math.Min(DistPointSegment(a, c, d), DistPointSegment(b, c, d)),
                                      Math.Min(DistPointSegment(c, a, b), DistPointSegment(d, a, b)))
        Return dist <= tol
    End Function

End Class
