''' <summary>
''' Propriétés exactes de la section calculées sur les polygones du contour (formules de Green),
''' modules plastiques par découpage exact des polygones, fibres extrêmes sur les noeuds du maillage.
''' </summary>
Friend Module Proprietes

    ''' <summary>Intégrales de monômes jusqu'au degré 3 sur le domaine : ∫u^i v^j dA.</summary>
    Friend Structure Moments
        Public A, Su, Sv, Iuu, Ivv, Iuv, Iuuu, Iuuv, Iuvv, Ivvv As Double
    End Structure

    ''' <summary>Polygone en coordonnées (u, v), sommets 0..n-1 (fermé implicitement), matière à gauche.</summary>
    Friend Structure Polygone
        Public u() As Double
        Public v() As Double
    End Structure

    ''' <summary>Ajoute la contribution de l'arête (u1, v1) → (u2, v2) (triangle origine - arête).</summary>
    Private Sub AjouterArete(ByRef m As Moments, u1 As Double, v1 As Double, u2 As Double, v2 As Double)
        Dim cr As Double = u1 * v2 - u2 * v1
        m.A += cr / 2
        m.Su += (u1 + u2) * cr / 6
        m.Sv += (v1 + v2) * cr / 6
        m.Iuu += (u1 * u1 + u1 * u2 + u2 * u2) * cr / 12
        m.Ivv += (v1 * v1 + v1 * v2 + v2 * v2) * cr / 12
        m.Iuv += (2 * u1 * v1 + u1 * v2 + u2 * v1 + 2 * u2 * v2) * cr / 24
        m.Iuuu += (u1 * u1 * u1 + u1 * u1 * u2 + u1 * u2 * u2 + u2 * u2 * u2) * cr / 20
        m.Ivvv += (v1 * v1 * v1 + v1 * v1 * v2 + v1 * v2 * v2 + v2 * v2 * v2) * cr / 20
        m.Iuuv += (v1 * (3 * u1 * u1 + 2 * u1 * u2 + u2 * u2) + v2 * (u1 * u1 + 2 * u1 * u2 + 3 * u2 * u2)) * cr / 60
        m.Iuvv += (u1 * (3 * v1 * v1 + 2 * v1 * v2 + v2 * v2) + u2 * (v1 * v1 + 2 * v1 * v2 + 3 * v2 * v2)) * cr / 60
    End Sub

    Friend Function CalculerMoments(polys As List(Of Polygone)) As Moments
        Dim m As New Moments
        For Each p In polys
            Dim n As Integer = p.u.Length
            For k As Integer = 0 To n - 1
                Dim k2 As Integer = If(k = n - 1, 0, k + 1)
                AjouterArete(m, p.u(k), p.v(k), p.u(k2), p.v(k2))
            Next
        Next
        Return m
    End Function

    ''' <summary>Boucles de la géométrie en coordonnées relatives à (y0, z0), tournées de l'angle teta (repère principal si teta ≠ 0).</summary>
    Friend Function Polygones(geo As Geometrie, y0 As Double, z0 As Double, teta As Double) As List(Of Polygone)
        Dim c As Double = Math.Cos(teta), s As Double = Math.Sin(teta)
        Dim liste As New List(Of Polygone)
        For Each bcl In geo.Boucles
            Dim p As New Polygone
            ReDim p.u(bcl.Length - 1) : ReDim p.v(bcl.Length - 1)
            For k As Integer = 0 To bcl.Length - 1
                Dim dy As Double = geo.X(bcl(k)) - y0, dz As Double = geo.Y(bcl(k)) - z0
                p.u(k) = dy * c + dz * s
                p.v(k) = -dy * s + dz * c
            Next
            liste.Add(p)
        Next
        Return liste
    End Function

    ''' <summary>
    ''' Aire et moment statique (∫coordonnée dA) de la partie où la coordonnée (axe 0 : u, 1 : v) est
    ''' inférieure à c : découpage de Sutherland-Hodgman de chaque boucle par le demi-plan, exact.
    ''' </summary>
    Private Sub PartieInferieure(polys As List(Of Polygone), axe As Integer, c As Double, ByRef aire As Double, ByRef statique As Double)
        Dim m As New Moments
        Dim ku As New List(Of Double), kv As New List(Of Double)
        For Each p In polys
            ku.Clear() : kv.Clear()
            Dim n As Integer = p.u.Length
            For k As Integer = 0 To n - 1
                Dim k2 As Integer = If(k = n - 1, 0, k + 1)
                Dim w1 As Double = If(axe = 0, p.u(k), p.v(k)), w2 As Double = If(axe = 0, p.u(k2), p.v(k2))
                Dim in1 As Boolean = w1 <= c, in2 As Boolean = w2 <= c
                If in1 Then ku.Add(p.u(k)) : kv.Add(p.v(k))
                If in1 <> in2 Then
                    Dim r As Double = (c - w1) / (w2 - w1)
                    If axe = 0 Then
                        ku.Add(c) : kv.Add(p.v(k) + r * (p.v(k2) - p.v(k)))
                    Else
                        ku.Add(p.u(k) + r * (p.u(k2) - p.u(k))) : kv.Add(c)
                    End If
                End If
            Next
            For k As Integer = 0 To ku.Count - 1
                Dim k2 As Integer = If(k = ku.Count - 1, 0, k + 1)
                AjouterArete(m, ku(k), kv(k), ku(k2), kv(k2))
            Next
        Next
        aire = m.A
        statique = If(axe = 0, m.Su, m.Sv)
    End Sub

    ''' <summary>
    ''' Axe plastique (coordonnée c partageant l'aire en deux moitiés, par dichotomie) et module
    ''' plastique ∫|w - c| dA, pour l'axe de découpage 0 (u) ou 1 (v).
    ''' </summary>
    Private Sub AxePlastique(polys As List(Of Polygone), axe As Integer, aireTotale As Double, statiqueTotal As Double,
                             ByRef c As Double, ByRef wpl As Double)
        Dim lo As Double = Double.MaxValue, hi As Double = -Double.MaxValue
        For Each p In polys
            For k As Integer = 0 To p.u.Length - 1
                Dim w As Double = If(axe = 0, p.u(k), p.v(k))
                lo = Math.Min(lo, w) : hi = Math.Max(hi, w)
            Next
        Next
        Dim etendue As Double = hi - lo
        Dim aire, stat As Double
        For it As Integer = 1 To 200
            c = (lo + hi) / 2
            PartieInferieure(polys, axe, c, aire, stat)
            If aire < aireTotale / 2 Then lo = c Else hi = c
            If hi - lo <= 0.00000000000001 * etendue Then Exit For
        Next
        c = (lo + hi) / 2
        PartieInferieure(polys, axe, c, aire, stat)
        Dim aireSup As Double = aireTotale - aire, statSup As Double = statiqueTotal - stat
        wpl = (statSup - c * aireSup) - (stat - c * aire)
    End Sub

    ''' <summary>Remplit toutes les propriétés hors torsion (unités du contour, repère yOz du contour).</summary>
    Friend Sub Calculer(geo As Geometrie, ByRef mesh As STR_MESH, ByRef s As STR_SECTION)
        ' Centre de gravité : intégrales relatives au centre de l'encombrement (arrondis réduits)
        Dim y0 As Double = (geo.Xmin + geo.Xmax) / 2, z0 As Double = (geo.Ymin + geo.Ymax) / 2
        Dim m0 As Moments = CalculerMoments(Polygones(geo, y0, z0, 0))
        Dim A As Double = m0.A
        s.Aire = A
        s.yGu = y0 + m0.Su / A
        s.zGu = z0 + m0.Sv / A
        ' Moments par rapport à G (axes // yOz)
        Dim mg As Moments = CalculerMoments(Polygones(geo, s.yGu, s.zGu, 0))
        s.IyGu = mg.Ivv
        s.IzGu = mg.Iuu
        s.IyzGu = mg.Iuv
        s.Syu = A * s.zGu
        s.Szu = A * s.yGu
        s.Iyu = s.IyGu + A * s.zGu * s.zGu
        s.Izu = s.IzGu + A * s.yGu * s.yGu
        s.IyzOu = s.IyzGu + A * s.yGu * s.zGu

        ' Axes principaux : GY axe fort (IY maximal), teta dans ]-π/2, π/2], 0 si IY = IZ
        Dim demiDiff As Double = (s.IyGu - s.IzGu) / 2
        Dim rayon As Double = Math.Sqrt(demiDiff * demiDiff + s.IyzGu * s.IyzGu)
        Dim moy As Double = (s.IyGu + s.IzGu) / 2
        Dim teta As Double = 0
        If rayon > 0.000001 * moy Then ' à la précision des coordonnées (Single)
            teta = Math.Atan2(-s.IyzGu, demiDiff) / 2
            If teta <= -Math.PI / 2 + 0.000000000000001 Then teta += Math.PI
        End If
        s.tetau = teta
        ' Moments dans le repère principal (u = Y, v = Z)
        Dim polysP As List(Of Polygone) = Polygones(geo, s.yGu, s.zGu, teta)
        Dim mp As Moments = CalculerMoments(polysP)
        s.Iyp = mp.Ivv
        s.Izp = mp.Iuu
        If s.Izp > s.Iyp Then ' cas isotrope à la tolérance près
            Dim tmp As Double = s.Iyp : s.Iyp = s.Izp : s.Izp = tmp
        End If
        s.Iyzp = s.Iyp + s.Izp
        s.ryp = Math.Sqrt(s.Iyp / A)
        s.rzp = Math.Sqrt(s.Izp / A)
        s.ryzp = Math.Sqrt(s.Iyzp / A)
        s.betastabyp = mp.Iuuu + mp.Iuvv
        s.betastabzp = mp.Iuuv + mp.Ivvv

        ' Axes plastiques // GY (coordonnée Z) et // GZ (coordonnée Y)
        AxePlastique(polysP, 1, A, mp.Sv, s.zplyp, s.Wplyp)
        AxePlastique(polysP, 0, A, mp.Su, s.yplzp, s.Wplzp)

        ' Fibres extrêmes sur les noeuds du maillage
        Dim c As Double = Math.Cos(teta), sn As Double = Math.Sin(teta)
        Dim zmax, zmin, ymax, ymin, Zpmax, Zpmin, Ypmax, Ypmin As Double
        zmax = -Double.MaxValue : ymax = zmax : Zpmax = zmax : Ypmax = zmax
        zmin = Double.MaxValue : ymin = zmin : Zpmin = zmin : Ypmin = zmin
        For k As Integer = 1 To mesh.nodes.nbnodes
            Dim dy As Double = mesh.nodes.x(k) - s.yGu, dz As Double = mesh.nodes.y(k) - s.zGu
            Dim Yp As Double = dy * c + dz * sn, Zp As Double = -dy * sn + dz * c
            If dz > zmax Then zmax = dz : s.nvzsupu = k
            If dz < zmin Then zmin = dz : s.nvzinfu = k
            If dy > ymax Then ymax = dy : s.nvysupu = k
            If dy < ymin Then ymin = dy : s.nvyinfu = k
            If Zp > Zpmax Then Zpmax = Zp : s.nvzsupp = k
            If Zp < Zpmin Then Zpmin = Zp : s.nvzinfp = k
            If Yp > Ypmax Then Ypmax = Yp : s.nvysupp = k
            If Yp < Ypmin Then Ypmin = Yp : s.nvyinfp = k
        Next
        s.vzsupu = zmax : s.vzinfu = zmin : s.vysupu = ymax : s.vyinfu = ymin
        s.vzsupp = Zpmax : s.vzinfp = Zpmin : s.vysupp = Ypmax : s.vyinfp = Ypmin
        s.Welysupu = ModuleElastique(s.IyGu, zmax) : s.Welyinfu = ModuleElastique(s.IyGu, zmin)
        s.Welzsupu = ModuleElastique(s.IzGu, ymax) : s.Welzinfu = ModuleElastique(s.IzGu, ymin)
        s.Welysupp = ModuleElastique(s.Iyp, Zpmax) : s.Welyinfp = ModuleElastique(s.Iyp, Zpmin)
        s.Welzsupp = ModuleElastique(s.Izp, Ypmax) : s.Welzinfp = ModuleElastique(s.Izp, Ypmin)
    End Sub

    ''' <summary>Module élastique I / |v| (0 si la fibre passe par G).</summary>
    Private Function ModuleElastique(inertie As Double, v As Double) As Double
        Return If(Math.Abs(v) > 0, inertie / Math.Abs(v), 0.0)
    End Function

End Module
