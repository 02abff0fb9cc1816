' Finds where a section being added joins one contour of a base section and returns that junction
' as a STR_Branchement. branchementModif first builds a reference line from the added section's
' first or last mean segment. It then scans every edge of every base contour for the crossing
' nearest one end of that line, and notes a free edge met at that end. From that crossing it walks
' along the contour both ways in three passes (sensnode -1, 0, 1), testing each edge it reaches
' against the branch line pc-pd or against pcbase-pseg1. Free edges go to branchBord, fixed edges
' give one or two points directly, and a hit leaves either by Return or by throwing
' InvalidExpressionException to the outer handler.
Imports SectionProperties
Imports System.Math
Namespace Contour
Partial Public Class TraitementChemin

#Region "Modif_Juin_2015"

    ''' <summary>
    ''' Returns a valid STR_Branchement or throws. It throws a plain Exception when neither the scan
    ''' nor the walks find a junction, and ExecutionEngineException when the chosen contour has zero
    ''' perimeter. dep sets dist_primaire, which picks the end of the added section that gives the
    ''' reference line and the way crossings are ranked. exter is only passed on to branchBord and
    ''' testBranch. pc and pd are reassigned in the last pass, so their entry values are kept in
    ''' pcorig and pdorig, and every branchBord call receives those.
    ''' </summary>
    Private Function branchementModif(ByVal sectionBase_func As STR_SSection, ByVal pc As STR_Point, ByVal pd As STR_Point, ByVal SectAjou As STR_SSection, ByVal dep As Boolean, ByVal exter As Boolean) As STR_Branchement

        ' Each intersection call overwrites betaa and betab. The tests read them as positions
        ' along its first and second point pair, where 0 to 1 means inside the segment. One test
        ' below reads the value an earlier call left behind.
        Dim betab As Double, betaa As Double
        ' pcbase is the foot of the perpendicular from the added section's end point onto pc-pd.
        ' pseg1 is that end point itself. pcroise receives each scan crossing, and psauve holds pc
        ' while it is briefly swapped for pcbase.
        Dim pbc As STR_Point, pbd As STR_Point, p1 As STR_Point, pseg1 As STR_Point, pcbase As STR_Point, pcroise As STR_Point, psauve As STR_Point
        Dim pg As STR_Point, pd2 As STR_Point
        Dim etat As Boolean
        ' j is the perimeter loop counter and is also read after that loop ends. sensnode is the
        ' index of the three walk passes.
        Dim j As Integer, sensnode As Integer
        Dim branchement As STR_Branchement
        Dim branchementFinal As STR_Branchement
        Dim verifedges As Boolean
        ' depuis1seg is raised when a crossing is taken against pcbase-pseg1 instead of pc-pd, or
        ' in the last pass when betab is negative. When raised, a fixed edge yields two points
        ' instead of one. It is cleared after each accepted crossing.
        Dim depuis1seg As Boolean
        Dim bordlibre As Boolean
        Dim basgauch As Boolean
        Dim dist_primaire As Boolean
        Dim longueurmetier As Double
        ' The added section's segments are copied into a local list. The code below indexes
        ' element 0 and element Count - 1 with no check, so SectAjou needs at least one segment.
        ' An empty list throws an index error, which surfaces as the generic not-found Exception
        ' where it happens inside the scan.
        Dim listsegajout As List(Of STR_SegDr) = New List(Of STR_SegDr)
        Dim readtot As Double, readtot2 As Double
        Dim distminadroite As Double
        Dim dist_dep_currentsegajou As Double, dist_fi_currentsegajou As Double
        Dim numseg_debAjou As Integer, numseg_fiAjou As Integer, numseg_debbord As Integer, numseg_finbord As Integer

        'enregistrement des segments du contour de chaque section
        For fl = 0 To SectAjou.ensemble_seg.Count - 1
            listsegajout.Add(SectAjou.ensemble_seg(fl))
        Next

        etat = False
        ' branchementFinal collects the candidate result. Each path that fails replaces it with a
        ' fresh one that has an empty point list, so points from a rejected attempt never leak
        ' into the next one.
        branchementFinal = New STR_Branchement
        branchementFinal.point = New List(Of STR_Point)

        Dim subsectionajout As STR_SSection = New STR_SSection
        subsectionajout.cont = New List(Of STR_CONTOUR)
        subsectionajout.ensemble_seg = New List(Of STR_SegDr)
        ' dist_primaire decides which end of the added section is used and whether the smallest or
        ' the largest betab wins the scan.
        dist_primaire = dep

        ' Kept before pass 1 overwrites pc and pd, so branchBord always receives the branch line
        ' as it was passed in.
        Dim pcorig As STR_Point = pc
        Dim pdorig As STR_Point = pd

        ' basgauch is True only when SectAjou is neither closing nor closed. This is the same open
        ' case that later takes the first segment in reversed order.
        basgauch = Not (SectAjou.section_fermante) And Not (SectAjou.section_fermee)
        If (basgauch = True) Then
            dist_primaire = dep
        End If

        branchementFinal.point = New List(Of STR_Point)

        ' pgainter-pdrinter is the branch line. pgaseg-pdrseg is a line through the chosen end
        ' point of the added section, perpendicular to its segment.
        Dim pgainter As STR_Point = New STR_Point
        Dim pdrinter As STR_Point = New STR_Point
        Dim pgaseg As STR_Point = New STR_Point
        Dim pdrseg As STR_Point = New STR_Point

        If (dist_primaire = True) Then

            ' With dist_primaire the reference end is point A of the first mean segment.
            pgainter = pc
            pdrinter = pd
            pgaseg = listsegajout(0).ligneMoy.point_A
            ' Rotates the segment direction a quarter turn about point A to get a second point on
            ' the perpendicular. Example: A=(1,1), B=(4,5) gives direction (3,4) and pdrseg=(1-4,
            ' 1+3)=(-3,4). The new direction (-4,3) is at right angles to (3,4).
            pdrseg.X = pgaseg.X - (listsegajout(0).ligneMoy.point_B.Y - listsegajout(0).ligneMoy.point_A.Y)
            pdrseg.Y = pgaseg.Y + (listsegajout(0).ligneMoy.point_B.X - listsegajout(0).ligneMoy.point_A.X)

            ' Only the intersection point is kept. It is the foot of the perpendicular on the
            ' branch line, and it becomes pcbase, used in pass 1 and whenever an edge is nearly
            ' parallel to pc-pd.
            Call intersection(pgainter, pdrinter, pgaseg, pdrseg, betaa, betab, etat, pbc)

            pcbase = pbc

            'on n'utilise que le point A du segment actuel afin d'avoir le point le plus à gauche
            pseg1 = listsegajout(0).ligneMoy.point_A
        Else
            pgainter = pc
            pdrinter = pd
            ' A closing or closed added section is joined at its end, so the perpendicular is
            ' raised at point B of its last mean segment.
            If ((SectAjou.section_fermante) Or (SectAjou.section_fermee)) Then

                pgaseg = listsegajout(listsegajout.Count() - 1).ligneMoy.point_B
                pdrseg.X = pgaseg.X - (listsegajout(listsegajout.Count() - 1).ligneMoy.point_B.Y - listsegajout(listsegajout.Count() - 1).ligneMoy.point_A.Y)
                pdrseg.Y = pgaseg.Y + (listsegajout(listsegajout.Count() - 1).ligneMoy.point_B.X - listsegajout(listsegajout.Count() - 1).ligneMoy.point_A.X)
                pseg1 = listsegajout(listsegajout.Count() - 1).ligneMoy.point_B
            Else

                ' An open section with dist_primaire False still uses point A of the first
                ' segment, the same base point as the dist_primaire case.
                pgaseg = listsegajout(0).ligneMoy.point_A
                pdrseg.X = pgaseg.X - (listsegajout(0).ligneMoy.point_B.Y - listsegajout(0).ligneMoy.point_A.Y)
                pdrseg.Y = pgaseg.Y + (listsegajout(0).ligneMoy.point_B.X - listsegajout(0).ligneMoy.point_A.X)
                pseg1 = listsegajout(0).ligneMoy.point_A
            End If

            Call intersection(pgainter, pdrinter, pgaseg, pdrseg, betaa, betab, etat, pbc)

            pcbase = pbc
        End If

        ' From here subsectionajout holds sectionBase_func. The lists allocated for it above are
        ' replaced. Node coordinates of the same contour are then read through either name.
        subsectionajout = sectionBase_func

        ' valid starts False. Only a path that copies in a found result sets it True, and the
        ' final check throws while it is still False.
        branchement.valid = False

        ' On parcourt chaque board du partiel 
        Dim pbest As STR_Point
        ' recalcule = 2 and determine = -1 both lie outside 0 to 1, so the first in-range crossing
        ' always beats them.
        Dim recalcule As Double = 2
        Dim determine As Double = -1
        ' numconttestmin and numsegco record the contour and the starting node of the best
        ' crossing. If the scan finds no crossing, both stay 0 and pbest keeps its default, so the
        ' later walk starts from contour 0, edge 0.
        Dim numconttestmin As Integer = 0
        Dim numsegco As Integer = 0
        ' accepte and numseg_adroite record a free edge whose crossing falls on the reference end
        ' of the added segment. That edge gets a branchBord attempt before and during the walks.
        Dim accepte As Boolean = False
        Dim numseg_adroite As Integer = 0

        ' The scan tests every edge of every contour against the reference segment and keeps a
        ' single best crossing across all contours.
        For i = 0 To subsectionajout.cont.Count - 1
            Dim m As Integer = 0
            etat = False
            ' The loop has no condition of its own. It ends only through the node-count check
            ' below, or when an exception is turned into the not-found error.
            Do
                Try
                    Dim isLibre As Boolean = False

                    If (m > subsectionajout.cont(i).nodes.nbnodes - 1) Then
                        Exit Do
                    End If
                    pbd.X = subsectionajout.cont(i).nodes.x(m)
                    pbd.Y = subsectionajout.cont(i).nodes.y(m)

                    ' The last node pairs with node 0, so the closing edge is tested too. With
                    ' nbnodes = 5, m = 4 yields the edge from node 4 to node 0.
                    If (m + 1) > (sectionBase_func.cont(i).nodes.nbnodes - 1) Then
                        pbc.X = subsectionajout.cont(i).nodes.x(0)
                        pbc.Y = subsectionajout.cont(i).nodes.y(0)
                        ' isLibre marks a free edge of the base contour. Free edges can seed pbest
                        ' but never set the ranking threshold.
                        isLibre = isBordLibre(subsectionajout.cont(i), m, 0)
                    Else
                        pbc.X = subsectionajout.cont(i).nodes.x(m + 1)
                        pbc.Y = subsectionajout.cont(i).nodes.y(m + 1)
                        isLibre = isBordLibre(subsectionajout.cont(i), m, m + 1)
                    End If

                    ' The reference segment pg-pd2 is rebuilt on each pass with the same values.
                    ' It stays set after the scan and is reused by testBranch in pass 0.
                    If (dist_primaire = True) Then

                        'on a besoin de connaître le segment sur lequel se trouve le point dans le cas où il est sur la droite.
                        pg = listsegajout(0).ligneMoy.point_A

                        pd2 = listsegajout(0).ligneMoy.point_B

                    Else
                        If ((SectAjou.section_fermante) Or (SectAjou.section_fermee)) Then

                            ' A closing or closed section is tested along its last mean segment
                            ' from A to B.
                            pg = listsegajout(listsegajout.Count() - 1).ligneMoy.point_A

                            pd2 = listsegajout(listsegajout.Count() - 1).ligneMoy.point_B

                        Else

                            ' Reversing the first segment makes the open, non-primary case rank by
                            ' largest betab and still favour point A. Example: A=(0,0), B=(10,0),
                            ' with edges crossing at x=2 and x=7. Taking betab as running from pg
                            ' (0) to pd2 (1), dist_primaire gives 0.2 and 0.7 and keeps the
                            ' smallest, x=2. The reversed line gives 0.8 and 0.3 and keeps the
                            ' largest, x=2 again.
                            pg = listsegajout(0).ligneMoy.point_B
                            pd2 = listsegajout(0).ligneMoy.point_A

                        End If

                    End If


                    ' Intersects base edge m with the reference segment. pcroise receives the
                    ' crossing point.
                    Call intersection(pbd, pbc, pg, pd2, betaa, betab, etat, pcroise)
                    ' A crossing counts only when it lies inside both the base edge and the
                    ' reference segment and intersection reports success.
                    If (betaa >= 0 And betaa <= 1 And betab <= 1 And betab >= 0 And etat = True) Then


                        ' With dist_primaire the crossing with the smallest betab wins, meaning
                        ' the one closest to pg.
                        If (dist_primaire = True) Then

                            If (betab < recalcule) Then

                                ' pbest is a default-valued point until its first assignment, so X
                                ' = 0 stands for no candidate yet. The first in-range crossing is
                                ' taken even on a free edge. Because a free edge leaves recalcule
                                ' at 2, any later fixed-edge crossing replaces it, so fixed edges
                                ' are preferred.
                                If (pbest.X = 0) Then

                                    pbest = pcroise
                                    numconttestmin = i
                                    numsegco = m
                                    If (isLibre = False) Then
                                        recalcule = betab
                                    End If


                                Else
                                    ' Once pbest is set, a free-edge crossing is ignored, even if
                                    ' it is closer.
                                    If (isLibre = False) Then

                                        pbest = pcroise
                                        numconttestmin = i
                                        numsegco = m
                                        recalcule = betab
                                    End If

                                End If

                            End If

                            ' And binds tighter than Or here. The test reads isLibre And
                            ' ((dist_primaire And betab≈0) Or (Not dist_primaire And betab≈1)),
                            ' where rounding to five places absorbs tiny numeric offsets. In this
                            ' branch dist_primaire is True, so only betab≈0 can set accepte. A
                            ' later qualifying edge overwrites numseg_adroite.
                            If (isLibre = True And (dist_primaire = True And Round(betab, 5) = 0 Or dist_primaire = False And Round(betab, 5) = 1)) Then
                                numseg_adroite = m
                                accepte = True
                            End If


                        Else
                            ' The mirror ranking: the largest betab wins, which with the reversed
                            ' segment is again the end at point A.
                            If (betab > determine) Then
                                If (pbest.X = 0) Then
                                    pbest = pcroise
                                    numconttestmin = i
                                    numsegco = m
                                    If (isLibre = False) Then

                                        determine = betab
                                    End If

                                Else
                                    If (isLibre = False) Then
                                        pbest = pcroise
                                        numconttestmin = i
                                        numsegco = m
                                        determine = betab
                                    End If

                                End If


                            End If
                            ' Here betab rounded to five places equal to 1 sets accepte.
                            If (isLibre = True And (dist_primaire = True And Round(betab, 5) = 0 Or dist_primaire = False And Round(betab, 5) = 1)) Then
                                accepte = True
                                numseg_adroite = m
                            End If

                        End If

                        etat = True
                    Else

                        etat = False

                    End If
                    ' m advances inside the Try, so an exception on one edge stops the whole scan
                    ' instead of skipping that edge.
                    m = m + 1
                Catch ex As Exception
                    ' Any failure while reading nodes or intersecting, such as an index out of
                    ' range, becomes this single not-found message without the original exception.
                    Throw New Exception("Branchement n'a pas été trouvé!")
                End Try
            Loop
        Next

        ' verifedges is cleared here only. Once a later intersection sets it, it stays True for
        ' the rest of the method and widens every later acceptance test.
        verifedges = False

        ' distcompte becomes the perimeter of the chosen contour. It sets the walk step (one
        ' thousandth of it) and the length limit of passes 0 and 1.
        Dim distcompte As Double = 0
        For j = 0 To subsectionajout.cont(numconttestmin).nodes.nbnodes - 2

            distcompte = distcompte + Sqrt((subsectionajout.cont(numconttestmin).nodes.x(j) - subsectionajout.cont(numconttestmin).nodes.x(j + 1)) ^ 2 + (subsectionajout.cont(numconttestmin).nodes.y(j) - subsectionajout.cont(numconttestmin).nodes.y(j + 1)) ^ 2)

        Next

        ' After the For loop, j equals nbnodes - 1, so this adds the closing edge from the last
        ' node back to node 0. Example: nodes (0,0), (3,0), (3,4) add 3 and 4 in the loop, then 5
        ' here, for 12 in all. With a single node the loop never runs, j stays 0, and the sum is
        ' 0.
        distcompte = distcompte + Sqrt((subsectionajout.cont(numconttestmin).nodes.x(j) - subsectionajout.cont(numconttestmin).nodes.x(0)) ^ 2 + (subsectionajout.cont(numconttestmin).nodes.y(j) - subsectionajout.cont(numconttestmin).nodes.y(0)) ^ 2)

        ' A zero perimeter would make the walk step zero, so readtot could never grow and the
        ' walks would not end.
        If distcompte = 0 Then
            Throw New ExecutionEngineException()
        End If

        ' A free edge found at the reference end gets a branchBord attempt before any walking. If
        ' it fails, the walks run as usual.
        If (accepte = True) Then

            numseg_debAjou = numseg_adroite
            numseg_fiAjou = numseg_adroite + 1

            ' This call passes j (now nbnodes - 1) where the other calls pass sensnode. It is the
            ' only call with True as the last argument.
            branchementFinal = branchBord(j, dist_primaire, exter, numseg_debAjou, numseg_fiAjou, numconttestmin, sectionBase_func.cont(numconttestmin), pcorig, pdorig, pcbase, pseg1, True)
            If (branchementFinal.valid = True) Then
                branchement.dist_relAjou = branchementFinal.dist_relAjou
                branchement.dist_relBase = branchementFinal.dist_relBase
                branchement.num_seg = branchementFinal.num_seg
                branchement.num_cont = branchementFinal.num_cont
                branchement.point = branchementFinal.point
                branchement.valid = True
                ' A second point within dimGlob/1000 of the first is dropped. Example: with
                ' dimGlob = 200 the limit is 0.2, so points 0.15 apart leave a one-point result.
                If (branchement.point.Count > 1) Then
                    distminadroite = distancePoint(branchement.point(0), branchement.point(1))
                    If (distminadroite < dimGlob / 1000) Then
                        branchement.point.RemoveAt(1)
                    End If
                End If
                Return branchement
            Else
                branchementFinal = New STR_Branchement
                branchementFinal.point = New List(Of STR_Point)

            End If


        End If
        ' Inside this Try, a walk that finds a junction throws InvalidExpressionException. The
        ' catch at the end turns branchementFinal into the result, which ends all the walk loops
        ' at once.
        Try
            depuis1seg = False
            ' finseg, the length of pc-pd, limits how far pass -1 walks.
            Dim finseg As Double = distancePoint(pc, pd)
            'si le board partiel commence par le début du conteour asservi
            If (numconttestmin = 0) Then
                ' Pass -1 walks a distance up to finseg and only looks for a direct crossing with
                ' pc-pd. Pass 0 walks the whole perimeter and adds free-edge handoffs and the
                ' testBranch filter. Pass 1 does the same against pcbase-pseg1.
                For sensnode = -1 To 1

                    ' In pass 1, pc and pd take new values for the rest of the method. This is why
                    ' branchBord is given pcorig and pdorig.
                    If (sensnode = 1) Then
                        pc = pcbase
                        pd = pseg1
                    End If


                    ' These are the distances from the scan crossing to the two ends of its edge.
                    ' Walked length readtot is compared with them to know when the walk has
                    ' reached the next node in each direction. Both are recomputed at the start of
                    ' every pass.
                    numseg_debAjou = numSegReel(True, numsegco, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                    dist_dep_currentsegajou = Sqrt((pbest.X - subsectionajout.cont(numconttestmin).nodes.x(numseg_debAjou)) ^ 2 + (pbest.Y - subsectionajout.cont(numconttestmin).nodes.y(numseg_debAjou)) ^ 2)

                    numseg_fiAjou = numSegReel(False, numsegco + 1, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                    dist_fi_currentsegajou = Sqrt((pbest.X - subsectionajout.cont(numconttestmin).nodes.x(numseg_fiAjou)) ^ 2 + (pbest.Y - subsectionajout.cont(numconttestmin).nodes.y(numseg_fiAjou)) ^ 2)
                    ' readtot restarts at 0 in each pass, so each pass walks outward from the
                    ' crossing afresh.
                    readtot = 0
                    ' The raw counters are stepped up or down during the walk with no bounds
                    ' check. Only the values passed through numSegReel are used as node indices.
                    numseg_debAjou = numsegco
                    numseg_fiAjou = numsegco + 1

                    numseg_debbord = numSegReel(False, numseg_debAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)


                    numseg_finbord = numSegReel(False, numseg_fiAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)


                    ' Whether the crossing edge itself is free decides below between taking the
                    ' point directly and calling branchBord.
                    bordlibre = isBordLibre(sectionBase_func.cont(numconttestmin), numseg_debbord, numseg_finbord)


                    ' The condition is True for either value of bordlibre, so this first test on
                    ' the crossing edge runs in every pass. The free-edge case is handled inside
                    ' it.
                    If ((bordlibre = False) Or (bordlibre = True)) Then 'branchement en utlisant tout le bord (tous les sommets) car pas encore trouvé le branchement

                        pbc.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_debbord)
                        pbc.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_debbord)
                        pbd.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_finbord)
                        pbd.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_finbord)

                        ' betab still holds the value from the last intersection call made before
                        ' this one.
                        If (sensnode = 1 And betab < 0) Then
                            depuis1seg = True
                        End If
                        Call intersection(pbc, pbd, pc, pd, betaa, betab, etat, p1)
                        ' verifedges accepts a crossing that falls before pc with dist_primaire,
                        ' or past pd without it, so the branch line may be extended at that end.
                        If (dist_primaire = True And betab < 0) Then
                            verifedges = True
                        ElseIf (dist_primaire = False And betab > 1) Then
                            verifedges = True
                        End If

                        ' And binds tighter than Or, so the test reads ((betab in 0..1) Or
                        ' verifedges Or depuis1seg) And (betaa in 0..1) And etat. The crossing
                        ' must always lie on the base edge, but it may lie off the branch line
                        ' when one of the flags is set.
                        If ((betab <= 1 And betab >= 0 Or verifedges = True Or depuis1seg = True) And (betaa <= 1 And betaa >= 0) And etat = True) Then

                            depuis1seg = False
                            branchementFinal.num_cont = numconttestmin
                            branchementFinal.num_seg = numseg_debAjou 'nous renvoyons le segment du partiel qui branche en dist_rel_sect_ajout

                            ' On a fixed edge in pass 1, two points are stored: p1 and pc, which
                            ' now holds pcbase. With dist_primaire p1 comes first, otherwise
                            ' pcbase comes first. Passes -1 and 0 store p1 alone.
                            If (bordlibre = False) Then


                                If sensnode = 1 Then
                                    If (dist_primaire = True) Then
                                        branchementFinal.point.Add(p1)
                                        branchementFinal.point.Add(pc) 'On ajoute le point sommet du conteour asservi

                                    Else
                                        branchementFinal.point.Add(pc)
                                        branchementFinal.point.Add(p1)

                                    End If
                                Else

                                    branchementFinal.point.Add(p1)
                                End If

                                ' dist_relBase is the crossing's position along the base edge.
                                ' dist_relAjou is not set here, so it stays as branchementFinal
                                ' was created.
                                branchementFinal.dist_relBase = betaa
                                branchementFinal.valid = True
                            Else
                                ' A free crossing edge is resolved by branchBord, with the current
                                ' pass passed through.
                                branchementFinal = branchBord(sensnode, dist_primaire, exter, numseg_debAjou, numseg_fiAjou, numconttestmin, sectionBase_func.cont(numconttestmin), pcorig, pdorig, pcbase, pseg1, False)

                            End If

                            ' A valid result is copied field by field, trimmed, and returned.
                            ' Otherwise branchementFinal is reset so the next attempt starts
                            ' empty.
                            If (branchementFinal.valid = True) Then
                                branchement.dist_relAjou = branchementFinal.dist_relAjou
                                branchement.dist_relBase = branchementFinal.dist_relBase
                                branchement.num_seg = branchementFinal.num_seg
                                branchement.num_cont = branchementFinal.num_cont
                                branchement.point = branchementFinal.point
                                branchement.valid = True
                                If (branchement.point.Count > 1) Then
                                    distminadroite = distancePoint(branchement.point(0), branchement.point(1))
                                    If (distminadroite < dimGlob / 1000) Then
                                        branchement.point.RemoveAt(1)
                                    End If
                                End If
                                Return branchement
                            Else
                                branchementFinal = New STR_Branchement
                                branchementFinal.point = New List(Of STR_Point)

                            End If
                        End If

                        ' The free edge found by the scan is retried in each pass, after the
                        ' crossing edge fails, since branchBord receives the pass number.
                        If (accepte = True) Then

                            numseg_debAjou = numseg_adroite
                            numseg_fiAjou = numseg_adroite + 1
                            branchementFinal = branchBord(sensnode, dist_primaire, exter, numseg_debAjou, numseg_fiAjou, numconttestmin, sectionBase_func.cont(numconttestmin), pcorig, pdorig, pcbase, pseg1, False)
                            If (branchementFinal.valid = True) Then
                                branchement.dist_relAjou = branchementFinal.dist_relAjou
                                branchement.dist_relBase = branchementFinal.dist_relBase
                                branchement.num_seg = branchementFinal.num_seg
                                branchement.num_cont = branchementFinal.num_cont
                                branchement.point = branchementFinal.point
                                branchement.valid = True
                                If (branchement.point.Count > 1) Then
                                    distminadroite = distancePoint(branchement.point(0), branchement.point(1))
                                    If (distminadroite < dimGlob / 1000) Then
                                        branchement.point.RemoveAt(1)
                                    End If
                                End If
                                Return branchement
                            Else
                                branchementFinal = New STR_Branchement
                                branchementFinal.point = New List(Of STR_Point)

                            End If
                        End If

                    End If


                    ' Pass -1 advances in equal steps and, at each step, checks whether the walk
                    ' has passed the next node forward, then backward. The first fixed direct
                    ' crossing ends the search.
                    If (sensnode = -1) Then
                        Do While (readtot < finseg)


                            ' Each step is one thousandth of the perimeter. With a perimeter of
                            ' 100 the step is 0.1, so walking a pc-pd length of 5 takes about 50
                            ' steps.
                            readtot = readtot + distcompte / 1000
                            Try
                                ' When readtot passes the distance to the next forward node, the
                                ' walk moves onto the next edge forward and raises the threshold
                                ' by that edge's length. Each edge is therefore tested once.
                                ' Example: with the crossing 1.2 from its end node and a step of
                                ' 0.1, the next edge is tested once readtot passes 1.2.
                                If (readtot > dist_fi_currentsegajou) Then
                                    numseg_debbord = numSegReel(False, numseg_fiAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                    numseg_fiAjou = numseg_fiAjou + 1
                                    numseg_finbord = numSegReel(False, numseg_fiAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                    dist_fi_currentsegajou = dist_fi_currentsegajou + Sqrt((subsectionajout.cont(numconttestmin).nodes.x(numseg_debbord) - subsectionajout.cont(numconttestmin).nodes.x(numseg_finbord)) ^ 2 + (subsectionajout.cont(numconttestmin).nodes.y(numseg_debbord) - subsectionajout.cont(numconttestmin).nodes.y(numseg_finbord)) ^ 2)
                                    pbc.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_debbord)
                                    pbc.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_debbord)
                                    pbd.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_finbord)
                                    pbd.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_finbord)
                                    ' Forward edges are intersected from their start node, and the
                                    ' start node becomes num_seg.
                                    Call intersection(pbc, pbd, pc, pd, betaa, betab, etat, p1)
                                    If (betab <= 1 And betab >= 0 And (betaa <= 1 And betaa >= 0) And etat = True) Then
                                        branchementFinal.num_cont = numconttestmin
                                        branchementFinal.num_seg = numseg_debbord
                                        branchementFinal.point.Add(p1)
                                        branchementFinal.dist_relBase = betaa
                                        branchementFinal.valid = True
                                        ' Thrown only to leave every loop. The inner Catch handles
                                        ' OutOfMemoryException only, so this exception reaches the
                                        ' outer handler, which builds the result.
                                        Throw New InvalidExpressionException
                                    End If
                                End If

                                ' Same as the forward check, but walking toward lower node
                                ' numbers. If both thresholds are passed on the same step, the
                                ' forward edge has already been tested first.
                                If (readtot > dist_dep_currentsegajou) Then
                                    numseg_debbord = numSegReel(True, numseg_debAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                    numseg_debAjou = numseg_debAjou - 1
                                    numseg_finbord = numSegReel(True, numseg_debAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                    dist_dep_currentsegajou = dist_dep_currentsegajou + Sqrt((subsectionajout.cont(numconttestmin).nodes.x(numseg_debbord) - subsectionajout.cont(numconttestmin).nodes.x(numseg_finbord)) ^ 2 + (subsectionajout.cont(numconttestmin).nodes.y(numseg_debbord) - subsectionajout.cont(numconttestmin).nodes.y(numseg_finbord)) ^ 2)
                                    pbc.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_debbord)
                                    pbc.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_debbord)
                                    pbd.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_finbord)
                                    pbd.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_finbord)
                                    ' The backward edge is intersected with its points in reverse
                                    ' order, and its far node becomes num_seg.
                                    Call intersection(pbd, pbc, pc, pd, betaa, betab, etat, p1)
                                    If (betab <= 1 And betab >= 0 And (betaa <= 1 And betaa >= 0) And etat = True) Then
                                        branchementFinal.num_cont = numconttestmin
                                        branchementFinal.num_seg = numseg_finbord
                                        branchementFinal.point.Add(p1)
                                        branchementFinal.dist_relBase = betaa
                                        branchementFinal.valid = True
                                        Throw New InvalidExpressionException
                                    End If
                                End If

                            Catch ex As OutOfMemoryException

                            End Try

                        Loop

                    End If

                    ' Passes 0 and 1 may walk the whole perimeter in both directions before giving
                    ' up.
                    If (sensnode <> -1) Then

                        Do While (readtot < distcompte)

                            readtot = readtot + distcompte / 1000
                            Try
                                If (readtot > dist_fi_currentsegajou) Then 'si deuxième ne marche pas
                                    numseg_debbord = numSegReel(False, numseg_fiAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                    numseg_fiAjou = numseg_fiAjou + 1
                                    numseg_finbord = numSegReel(False, numseg_fiAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                    dist_fi_currentsegajou = dist_fi_currentsegajou + Sqrt((subsectionajout.cont(numconttestmin).nodes.x(numseg_debbord) - subsectionajout.cont(numconttestmin).nodes.x(numseg_finbord)) ^ 2 + (subsectionajout.cont(numconttestmin).nodes.y(numseg_debbord) - subsectionajout.cont(numconttestmin).nodes.y(numseg_finbord)) ^ 2)
                                    ' Freedom is checked again for every newly reached edge.
                                    bordlibre = isBordLibre(sectionBase_func.cont(numconttestmin), numseg_debbord, numseg_finbord)

                                    ' In pass 0 a free forward edge goes straight to branchBord,
                                    ' using that edge's start node and the next one.
                                    If (sensnode = 0) Then
                                        If (bordlibre = True) Then
                                            numseg_debAjou = numSegReel(False, numseg_debbord + 0, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                            numseg_fiAjou = numSegReel(False, numseg_debbord + 1, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                            branchementFinal = branchBord(sensnode, dist_primaire, exter, numseg_debAjou, numseg_fiAjou, numconttestmin, sectionBase_func.cont(numconttestmin), pcorig, pdorig, pcbase, pseg1, False)

                                            If (branchementFinal.valid = True) Then
                                                branchement.dist_relAjou = branchementFinal.dist_relAjou
                                                branchement.dist_relBase = branchementFinal.dist_relBase
                                                branchement.num_seg = branchementFinal.num_seg
                                                branchement.num_cont = branchementFinal.num_cont
                                                branchement.point = branchementFinal.point
                                                branchement.valid = True
                                                If (branchement.point.Count > 1) Then
                                                    distminadroite = distancePoint(branchement.point(0), branchement.point(1))
                                                    If (distminadroite < dimGlob / 1000) Then
                                                        branchement.point.RemoveAt(1)
                                                    End If
                                                End If
                                                Return branchement
                                            Else
                                                branchementFinal = New STR_Branchement
                                                branchementFinal.point = New List(Of STR_Point)

                                            End If

                                        End If

                                    End If


                                    pbc.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_debbord)
                                    pbc.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_debbord)
                                    pbd.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_finbord)
                                    pbd.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_finbord)

                                    ' diffangle compares the direction of the base edge with
                                    ' pc-pd. A value near 0 or 180 means the two are nearly
                                    ' parallel.
                                    Dim diffangle As Double = angleIntersecNorm(pbc, pbd, pc, pd)


                                    ' A nearly parallel edge would give an unreliable crossing
                                    ' with pc-pd, so it is intersected with pcbase-pseg1 instead,
                                    ' and depuis1seg marks the result as a two-point junction.
                                    If (Abs(diffangle) < 0.5 Or Abs(diffangle - 180) < 0.5) Then
                                        depuis1seg = True

                                        intersection(pbc, pbd, pcbase, pseg1, betaa, betab, etat, p1)

                                    Else

                                        intersection(pbc, pbd, pc, pd, betaa, betab, etat, p1)


                                    End If

                                    ' In pass 0, a crossing must also pass testBranch, which
                                    ' checks p1 against the reference segment pg-pd2 left over
                                    ' from the scan, with exter passed on.
                                    If (sensnode = 0) Then
                                        If (etat = True) Then
                                            etat = testBranch(exter, p1, pg, pd2)
                                        End If
                                    End If

                                    If (sensnode = 1 And betab < 0) Then
                                        depuis1seg = True
                                    End If

                                    If (dist_primaire = True And betab < 0) Then
                                        verifedges = True
                                    ElseIf (dist_primaire = False And betab > 1) Then
                                        verifedges = True
                                    End If

                                    If ((betab <= 1 And betab >= 0 Or verifedges = True Or depuis1seg = True) And (betaa <= 1 And betaa >= 0) And etat = True) Then
                                        branchementFinal.num_cont = numconttestmin
                                        branchementFinal.num_seg = numseg_debbord
                                        If (bordlibre = False) Then
                                            ' pc is set to pcbase only to add that point, then
                                            ' restored. In pass 0 pc must stay the original branch
                                            ' point, because later edges are still intersected
                                            ' with pc-pd.
                                            If (depuis1seg = True Or sensnode = 1) Then

                                                psauve = pc
                                                pc = pcbase
                                                If (dist_primaire = True) Then
                                                    branchementFinal.point.Add(p1)
                                                    branchementFinal.point.Add(pc)
                                                Else
                                                    branchementFinal.point.Add(pc)
                                                    branchementFinal.point.Add(p1)
                                                End If
                                                pc = psauve
                                            Else
                                                branchementFinal.point.Add(p1)
                                            End If


                                            branchementFinal.dist_relBase = betaa
                                            branchementFinal.valid = True

                                        Else
                                            branchementFinal = branchBord(sensnode, dist_primaire, exter, numseg_debbord, numseg_finbord, numconttestmin, sectionBase_func.cont(numconttestmin), pcorig, pdorig, pcbase, pseg1, False)

                                        End If
                                        ' Cleared so that one nearly parallel edge does not turn
                                        ' later single-point crossings into two-point ones.
                                        depuis1seg = False

                                        ' A valid junction ends the search through the outer
                                        ' handler. Otherwise the candidate is reset and the walk
                                        ' goes on.
                                        If (branchementFinal.valid = True) Then
                                            Throw New InvalidExpressionException
                                        End If
                                        'on ne crée pas de branchement et l'on continue la boucle pour trouver le branchement du même contour mais de l'autre côté.
                                        branchementFinal = New STR_Branchement
                                        branchementFinal.point = New List(Of STR_Point)

                                    End If
                                End If

                            Catch ex As OutOfMemoryException

                            End Try

                            ' The backward check has its own Try, which catches
                            ' InRowChangingEventException. InvalidExpressionException still passes
                            ' through to the outer handler.
                            Try
                                If (readtot > dist_dep_currentsegajou) Then 'si deuxième ne marche pas

                                    numseg_debbord = numSegReel(True, numseg_debAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                    numseg_debAjou = numseg_debAjou - 1
                                    numseg_finbord = numSegReel(True, numseg_debAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)

                                    dist_dep_currentsegajou = dist_dep_currentsegajou + Sqrt((subsectionajout.cont(numconttestmin).nodes.x(numseg_debbord) - subsectionajout.cont(numconttestmin).nodes.x(numseg_finbord)) ^ 2 + (subsectionajout.cont(numconttestmin).nodes.y(numseg_debbord) - subsectionajout.cont(numconttestmin).nodes.y(numseg_finbord)) ^ 2)
                                    bordlibre = isBordLibre(sectionBase_func.cont(numconttestmin), numseg_debbord, numseg_finbord)
                                    If (sensnode = 0) Then
                                        If (bordlibre = True) Then

                                            ' In pass 0 a free backward edge goes to branchBord
                                            ' with the edge's near node and the node before it.
                                            numseg_debAjou = numSegReel(True, numseg_debbord - 0, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                            numseg_fiAjou = numSegReel(True, numseg_debbord - 1, subsectionajout.cont(numconttestmin).nodes.nbnodes)

                                            branchementFinal = branchBord(sensnode, dist_primaire, exter, numseg_debAjou, numseg_fiAjou, numconttestmin, sectionBase_func.cont(numconttestmin), pcorig, pdorig, pcbase, pseg1, False)

                                            If (branchementFinal.valid = True) Then
                                                branchement.dist_relAjou = branchementFinal.dist_relAjou
                                                branchement.dist_relBase = branchementFinal.dist_relBase
                                                branchement.num_seg = branchementFinal.num_seg
                                                branchement.num_cont = branchementFinal.num_cont
                                                branchement.point = branchementFinal.point
                                                branchement.valid = True
                                                If (branchement.point.Count > 1) Then
                                                    distminadroite = distancePoint(branchement.point(0), branchement.point(1))
                                                    If (distminadroite < dimGlob / 1000) Then
                                                        branchement.point.RemoveAt(1)
                                                    End If
                                                End If
                                                Return branchement
                                            Else
                                                branchementFinal = New STR_Branchement
                                                branchementFinal.point = New List(Of STR_Point)

                                            End If
                                        End If
                                    End If

                                    pbc.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_debbord)
                                    pbc.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_debbord)
                                    pbd.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_finbord)
                                    pbd.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_finbord)

                                    Dim diffangle As Double = angleIntersecNorm(pbc, pbd, pc, pd)


                                    If (Abs(diffangle) < 0.5 Or Abs(diffangle - 180) < 0.5) Then
                                        depuis1seg = True

                                        intersection(pbc, pbd, pcbase, pseg1, betaa, betab, etat, p1)

                                    Else

                                        intersection(pbc, pbd, pc, pd, betaa, betab, etat, p1)


                                    End If

                                    If (sensnode = 1 And betab < 0) Then
                                        depuis1seg = True
                                    End If

                                    If (dist_primaire = True And betab < 0) Then
                                        verifedges = True
                                    ElseIf (dist_primaire = False And betab > 1) Then
                                        verifedges = True
                                    End If


                                    ' Same acceptance rule as the forward check. A free edge is
                                    ' still passed to branchBord.
                                    If ((betab <= 1 And betab >= 0 Or verifedges = True Or depuis1seg = True) And (betaa <= 1 And betaa >= 0) And etat = True) Then
                                        If (bordlibre = False) Then

                                            branchementFinal.num_cont = numconttestmin
                                            ' On a backward edge the far node is reported as
                                            ' num_seg.
                                            branchementFinal.num_seg = numseg_finbord
                                            If (depuis1seg = True Or sensnode = 1) Then
                                                psauve = pc
                                                pc = pcbase
                                                If (dist_primaire = True) Then
                                                    branchementFinal.point.Add(p1)
                                                    branchementFinal.point.Add(pc)
                                                Else
                                                    branchementFinal.point.Add(pc)
                                                    branchementFinal.point.Add(p1)
                                                End If
                                                pc = psauve

                                            Else
                                                branchementFinal.point.Add(p1)
                                            End If


                                            branchementFinal.dist_relBase = betaa
                                            branchementFinal.valid = True
                                        Else
                                            branchementFinal = branchBord(sensnode, dist_primaire, exter, numseg_debbord, numseg_finbord, numconttestmin, sectionBase_func.cont(numconttestmin), pcorig, pdorig, pcbase, pseg1, False)
                                        End If
                                        depuis1seg = False

                                        If (branchementFinal.valid = True) Then
                                            Throw New InvalidExpressionException
                                        End If
                                        'on ne crée pas de branchement et l'on continue la boucle pour trouver le branchement du même contour mais de l'autre côté.
                                        branchementFinal = New STR_Branchement
                                        branchementFinal.point = New List(Of STR_Point)

                                    End If

                                End If

                            Catch ex As InRowChangingEventException

                            End Try

                        Loop
                    End If
                Next

            Else
                ' Any contour other than 0 is walked with the start and end nodes of the crossing
                ' edge swapped. The forward counter falls and the backward counter rises, and the
                ' three passes are otherwise the same.
                For sensnode = -1 To 1

                    If (sensnode = 1) Then
                        pc = pcbase
                        pd = pseg1
                    End If


                    ' The distances are measured from pbest to node numsegco + 1 as the start and
                    ' to node numsegco as the end, the reverse of the contour-0 branch.
                    numseg_debAjou = numSegReel(False, numsegco + 1, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                    dist_dep_currentsegajou = Sqrt((pbest.X - subsectionajout.cont(numconttestmin).nodes.x(numseg_debAjou)) ^ 2 + (pbest.Y - subsectionajout.cont(numconttestmin).nodes.y(numseg_debAjou)) ^ 2)

                    numseg_fiAjou = numSegReel(True, numsegco, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                    dist_fi_currentsegajou = Sqrt((pbest.X - subsectionajout.cont(numconttestmin).nodes.x(numseg_fiAjou)) ^ 2 + (pbest.Y - subsectionajout.cont(numconttestmin).nodes.y(numseg_fiAjou)) ^ 2)
                    ' readtot2 restarts at 0 in each pass, playing the role readtot has in the
                    ' other branch.
                    readtot2 = 0
                    numseg_debAjou = numsegco + 1
                    numseg_fiAjou = numsegco


                    numseg_debbord = numSegReel(False, numseg_debAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)


                    numseg_finbord = numSegReel(True, numseg_fiAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)


                    bordlibre = isBordLibre(sectionBase_func.cont(numconttestmin), numseg_debbord, numseg_finbord)


                    If ((bordlibre = False) Or (bordlibre = True)) Then 'branchement en utlisant tout le bord (tous les sommets) car pas encore trouvé le branchement

                        pbc.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_debbord)
                        pbc.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_debbord)
                        pbd.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_finbord)
                        pbd.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_finbord)

                        ' Unlike the contour-0 branch, the first test on the crossing edge here
                        ' already switches to pcbase-pseg1 for a nearly parallel edge.
                        Dim diffangle As Double = angleIntersecNorm(pbc, pbd, pc, pd)


                        If (Abs(diffangle) < 0.5 Or Abs(diffangle - 180) < 0.5) Then
                            depuis1seg = True

                            intersection(pbc, pbd, pcbase, pseg1, betaa, betab, etat, p1)

                        Else

                            intersection(pbc, pbd, pc, pd, betaa, betab, etat, p1)


                        End If


                        If (sensnode = 1 And betab < 0) Then
                            depuis1seg = True
                        End If

                        If (dist_primaire = True And betab < 0) Then
                            verifedges = True
                        ElseIf (dist_primaire = False And betab > 1) Then
                            verifedges = True
                        End If

                        If ((betab <= 1 And betab >= 0 Or verifedges = True Or depuis1seg = True) And (betaa <= 1 And betaa >= 0) And etat = True) Then

                            ' A fixed edge returns here directly, trimmed, without going through
                            ' the outer handler.
                            If (bordlibre = False) Then

                                branchementFinal.num_cont = numconttestmin
                                branchementFinal.num_seg = numseg_fiAjou 'nous renvoyons le segment du partiel qui branche en dist_rel_sect_ajout
                                If (sensnode = 1 Or depuis1seg = True) Then
                                    If (dist_primaire = True) Then
                                        branchementFinal.point.Add(p1)
                                        branchementFinal.point.Add(pc)
                                    Else
                                        branchementFinal.point.Add(pc)
                                        branchementFinal.point.Add(p1)
                                    End If
                                Else

                                    branchementFinal.point.Add(p1)
                                End If

                                ' Cleared before returning so the flag does not carry into the
                                ' copied result's construction.
                                depuis1seg = False
                                branchementFinal.dist_relBase = betaa
                                branchementFinal.valid = True
                                branchement.dist_relAjou = branchementFinal.dist_relAjou
                                branchement.dist_relBase = branchementFinal.dist_relBase
                                branchement.num_seg = branchementFinal.num_seg
                                branchement.num_cont = branchementFinal.num_cont
                                branchement.point = branchementFinal.point
                                branchement.valid = True
                                If (branchement.point.Count > 1) Then
                                    distminadroite = distancePoint(branchement.point(0), branchement.point(1))
                                    If (distminadroite < dimGlob / 1000) Then
                                        branchement.point.RemoveAt(1)
                                    End If
                                End If
                                Return branchement
                            End If

                            ' Reached only when the crossing edge is free, because a fixed edge
                            ' has already returned above.
                            branchementFinal = branchBord(sensnode, dist_primaire, exter, numseg_debbord, numseg_finbord, numconttestmin, sectionBase_func.cont(numconttestmin), pcorig, pdorig, pcbase, pseg1, False)
                            If (branchementFinal.valid = True) Then
                                branchement.dist_relAjou = branchementFinal.dist_relAjou
                                branchement.dist_relBase = branchementFinal.dist_relBase
                                branchement.num_seg = branchementFinal.num_seg
                                branchement.num_cont = branchementFinal.num_cont
                                branchement.point = branchementFinal.point
                                branchement.valid = True
                                If (branchement.point.Count > 1) Then
                                    distminadroite = distancePoint(branchement.point(0), branchement.point(1))
                                    If (distminadroite < dimGlob / 1000) Then
                                        branchement.point.RemoveAt(1)
                                    End If
                                End If
                                Return branchement
                            End If
                            branchementFinal = New STR_Branchement
                            branchementFinal.point = New List(Of STR_Point)

                            ' The scan's free edge is retried in each pass, after the crossing
                            ' edge fails, just as in the contour-0 branch.
                            If (accepte = True) Then
                                numseg_debAjou = numseg_adroite
                                numseg_fiAjou = numseg_adroite + 1
                                branchementFinal = branchBord(sensnode, dist_primaire, exter, numseg_debAjou, numseg_fiAjou, numconttestmin, sectionBase_func.cont(numconttestmin), pcorig, pdorig, pcbase, pseg1, False)
                                If (branchementFinal.valid = True) Then
                                branchement.dist_relAjou = branchementFinal.dist_relAjou
                                branchement.dist_relBase = branchementFinal.dist_relBase
                                branchement.num_seg = branchementFinal.num_seg
                                branchement.num_cont = branchementFinal.num_cont
                                branchement.point = branchementFinal.point
                                branchement.valid = True
                                If (branchement.point.Count > 1) Then
                                    distminadroite = distancePoint(branchement.point(0), branchement.point(1))
                                    If (distminadroite < dimGlob / 1000) Then
                                        branchement.point.RemoveAt(1)
                                    End If
                                End If
                                Return branchement
                                End If
                                branchementFinal = New STR_Branchement
                                branchementFinal.point = New List(Of STR_Point)
                            End If

                        End If

                    End If


                    ' Pass -1 for this branch: the end-side counter steps toward lower node
                    ' numbers and the start-side counter toward higher ones. Each stops at the
                    ' first fixed direct crossing.
                    If (sensnode = -1) Then
                        Do While (readtot2 < finseg)


                            readtot2 = readtot2 + distcompte / 1000
                            Try
                                ' The walk moves onto the next edge on the lower-numbered side.
                                ' Its far node is reported as num_seg.
                                If (readtot2 > dist_fi_currentsegajou) Then
                                    numseg_debbord = numSegReel(True, numseg_fiAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                    numseg_fiAjou = numseg_fiAjou - 1
                                    numseg_finbord = numSegReel(True, numseg_fiAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                    dist_fi_currentsegajou = dist_fi_currentsegajou + Sqrt((subsectionajout.cont(numconttestmin).nodes.x(numseg_debbord) - subsectionajout.cont(numconttestmin).nodes.x(numseg_finbord)) ^ 2 + (subsectionajout.cont(numconttestmin).nodes.y(numseg_debbord) - subsectionajout.cont(numconttestmin).nodes.y(numseg_finbord)) ^ 2)
                                    pbc.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_debbord)
                                    pbc.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_debbord)
                                    pbd.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_finbord)
                                    pbd.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_finbord)
                                    Call intersection(pbc, pbd, pc, pd, betaa, betab, etat, p1)
                                    If (betab <= 1 And betab >= 0 And (betaa <= 1 And betaa >= 0) And etat = True) Then
                                        branchementFinal.num_cont = numconttestmin
                                        branchementFinal.num_seg = numseg_finbord
                                        branchementFinal.point.Add(p1)
                                        branchementFinal.dist_relBase = betaa
                                        branchementFinal.valid = True
                                        Throw New InvalidExpressionException()
                                    End If
                                End If

                                ' The walk moves onto the next edge on the higher-numbered side.
                                ' Its near node is reported as num_seg, and the same point order
                                ' is used as on the other side.
                                If (readtot2 > dist_dep_currentsegajou) Then
                                    numseg_debbord = numSegReel(False, numseg_debAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                    numseg_debAjou = numseg_debAjou + 1
                                    numseg_finbord = numSegReel(False, numseg_debAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                    dist_dep_currentsegajou = dist_dep_currentsegajou + Sqrt((subsectionajout.cont(numconttestmin).nodes.x(numseg_debbord) - subsectionajout.cont(numconttestmin).nodes.x(numseg_finbord)) ^ 2 + (subsectionajout.cont(numconttestmin).nodes.y(numseg_debbord) - subsectionajout.cont(numconttestmin).nodes.y(numseg_finbord)) ^ 2)

                                    pbc.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_debbord)
                                    pbc.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_debbord)
                                    pbd.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_finbord)
                                    pbd.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_finbord)
                                    Call intersection(pbc, pbd, pc, pd, betaa, betab, etat, p1)
                                    If (betab <= 1 And betab >= 0 And (betaa <= 1 And betaa >= 0) And etat = True) Then
                                        branchementFinal.num_cont = numconttestmin
                                        branchementFinal.num_seg = numseg_debbord
                                        branchementFinal.point.Add(p1)
                                        branchementFinal.dist_relBase = betaa
                                        branchementFinal.valid = True

                                        Throw New InvalidExpressionException()

                                    End If
                                End If

                            Catch ex As OutOfMemoryException

                            End Try

                        Loop

                    End If

                    If (sensnode <> -1) Then
                        ' Passes 0 and 1 for this branch walk up to the full perimeter.
                        Do While (readtot2 < distcompte)
                            readtot2 = readtot2 + distcompte / 1000
                            Try
                                If (readtot2 > dist_fi_currentsegajou) Then 'si deuxième ne marche pas

                                    numseg_debbord = numSegReel(True, numseg_fiAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                    numseg_fiAjou = numseg_fiAjou - 1
                                    numseg_finbord = numSegReel(True, numseg_fiAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                    dist_fi_currentsegajou = dist_fi_currentsegajou + Sqrt((subsectionajout.cont(numconttestmin).nodes.x(numseg_debbord) - subsectionajout.cont(numconttestmin).nodes.x(numseg_finbord)) ^ 2 + (subsectionajout.cont(numconttestmin).nodes.y(numseg_debbord) - subsectionajout.cont(numconttestmin).nodes.y(numseg_finbord)) ^ 2)

                                    bordlibre = isBordLibre(sectionBase_func.cont(numconttestmin), numseg_debbord, numseg_finbord)

                                    If (sensnode = 0) Then
                                        If (bordlibre = True) Then

                                            ' In pass 0, a free edge on the lower-numbered side
                                            ' goes to branchBord with the node before it.
                                            numseg_debAjou = numSegReel(True, numseg_debbord - 0, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                            numseg_fiAjou = numSegReel(True, numseg_debbord - 1, subsectionajout.cont(numconttestmin).nodes.nbnodes)

                                            branchementFinal = branchBord(sensnode, dist_primaire, exter, numseg_debAjou, numseg_fiAjou, numconttestmin, sectionBase_func.cont(numconttestmin), pcorig, pdorig, pcbase, pseg1, False)

                                            If (branchementFinal.valid = True) Then
                                                branchement.dist_relAjou = branchementFinal.dist_relAjou
                                                branchement.dist_relBase = branchementFinal.dist_relBase
                                                branchement.num_seg = branchementFinal.num_seg
                                                branchement.num_cont = branchementFinal.num_cont
                                                branchement.point = branchementFinal.point
                                                branchement.valid = True
                                                If (branchement.point.Count > 1) Then
                                                    distminadroite = distancePoint(branchement.point(0), branchement.point(1))
                                                    If (distminadroite < dimGlob / 1000) Then
                                                        branchement.point.RemoveAt(1)
                                                    End If
                                                End If
                                                Return branchement
                                            Else
                                                branchementFinal = New STR_Branchement
                                                branchementFinal.point = New List(Of STR_Point)

                                            End If
                                        End If
                                    End If

                                    pbc.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_debbord)
                                    pbc.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_debbord)
                                    pbd.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_finbord)
                                    pbd.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_finbord)

                                    Dim diffangle As Double = angleIntersecNorm(pbc, pbd, pc, pd)


                                    If (Abs(diffangle) < 0.5 Or Abs(diffangle - 180) < 0.5) Then
                                        depuis1seg = True

                                        intersection(pbc, pbd, pcbase, pseg1, betaa, betab, etat, p1)

                                    Else

                                        intersection(pbc, pbd, pc, pd, betaa, betab, etat, p1)


                                    End If


                                    If (sensnode = 1 And betab < 0) Then
                                        depuis1seg = True
                                    End If

                                    ' The testBranch filter in pass 0 runs after the pass-1 check
                                    ' here. The two checks touch different flags, so their order
                                    ' does not change the result.
                                    If (sensnode = 0) Then
                                        If (etat = True) Then

                                            etat = testBranch(exter, p1, pg, pd2)

                                        End If
                                    End If

                                    If (dist_primaire = True And betab < 0) Then
                                        verifedges = True
                                    ElseIf (dist_primaire = False And betab > 1) Then
                                        verifedges = True
                                    End If


                                    If ((betab <= 1 And betab >= 0 Or verifedges = True Or depuis1seg = True) And (betaa <= 1 And betaa >= 0) And etat = True) Then
                                        If (bordlibre = False) Then

                                            branchementFinal.num_cont = numconttestmin
                                            branchementFinal.num_seg = numseg_finbord
                                            If (sensnode = 1 Or depuis1seg = True) Then
                                                psauve = pc
                                                pc = pcbase
                                                If (dist_primaire = True) Then
                                                    branchementFinal.point.Add(p1)
                                                    branchementFinal.point.Add(pc)
                                                Else
                                                    branchementFinal.point.Add(pc)
                                                    branchementFinal.point.Add(p1)
                                                End If
                                                pc = psauve
                                            Else
                                                branchementFinal.point.Add(p1)
                                            End If


                                            branchementFinal.dist_relBase = betaa
                                            branchementFinal.valid = True
                                        Else
                                            branchementFinal = branchBord(sensnode, dist_primaire, exter, numseg_debbord, numseg_finbord, numconttestmin, sectionBase_func.cont(numconttestmin), pcorig, pdorig, pcbase, pseg1, False)

                                        End If

                                        depuis1seg = False

                                        If (branchementFinal.valid = True) Then
                                            Throw New InvalidExpressionException
                                        End If
                                        'on ne crée pas de branchement et l'on continue la boucle pour trouver le branchement du même contour mais de l'autre côté.
                                        branchementFinal = New STR_Branchement
                                        branchementFinal.point = New List(Of STR_Point)
                                    End If


                                End If

                            Catch ex As OutOfMemoryException

                            End Try


                            ' The higher-numbered side has its own Try. A found junction still
                            ' reaches the outer handler through it.
                            Try
                                If (readtot2 > dist_dep_currentsegajou) Then 'si deuxième ne marche pas

                                    numseg_debbord = numSegReel(False, numseg_debAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                    numseg_debAjou = numseg_debAjou + 1
                                    numseg_finbord = numSegReel(False, numseg_debAjou, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                    dist_dep_currentsegajou = dist_dep_currentsegajou + Sqrt((subsectionajout.cont(numconttestmin).nodes.x(numseg_debbord) - subsectionajout.cont(numconttestmin).nodes.x(numseg_finbord)) ^ 2 + (subsectionajout.cont(numconttestmin).nodes.y(numseg_debbord) - subsectionajout.cont(numconttestmin).nodes.y(numseg_finbord)) ^ 2)
                                    bordlibre = isBordLibre(sectionBase_func.cont(numconttestmin), numseg_debbord, numseg_finbord)

                                    If (sensnode = 0) Then
                                        If (bordlibre = True) Then

                                            ' In pass 0, a free edge on the higher-numbered side
                                            ' goes to branchBord with the next node after it.
                                            numseg_debAjou = numSegReel(False, numseg_debbord + 0, subsectionajout.cont(numconttestmin).nodes.nbnodes)
                                            numseg_fiAjou = numSegReel(False, numseg_debbord + 1, subsectionajout.cont(numconttestmin).nodes.nbnodes)

                                            branchementFinal = branchBord(sensnode, dist_primaire, exter, numseg_debAjou, numseg_fiAjou, numconttestmin, sectionBase_func.cont(numconttestmin), pcorig, pdorig, pcbase, pseg1, False)

                                            If (branchementFinal.valid = True) Then
                                                branchement.dist_relAjou = branchementFinal.dist_relAjou
                                                branchement.dist_relBase = branchementFinal.dist_relBase
                                                branchement.num_seg = branchementFinal.num_seg
                                                branchement.num_cont = branchementFinal.num_cont
                                                branchement.point = branchementFinal.point
                                                branchement.valid = True
                                                If (branchement.point.Count > 1) Then
                                                    distminadroite = distancePoint(branchement.point(0), branchement.point(1))
                                                    If (distminadroite < dimGlob / 1000) Then
                                                        branchement.point.RemoveAt(1)
                                                    End If
                                                End If
                                                Return branchement
                                            Else
                                                branchementFinal = New STR_Branchement
                                                branchementFinal.point = New List(Of STR_Point)

                                            End If
                                        End If
                                    End If

                                    pbc.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_debbord)
                                    pbc.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_debbord)
                                    pbd.X = sectionBase_func.cont(numconttestmin).nodes.x(numseg_finbord)
                                    pbd.Y = sectionBase_func.cont(numconttestmin).nodes.y(numseg_finbord)

                                    Dim diffangle As Double = angleIntersecNorm(pbc, pbd, pc, pd)


                                    If (Abs(diffangle) < 0.5 Or Abs(diffangle - 180) < 0.5) Then
                                        depuis1seg = True

                                        intersection(pbc, pbd, pcbase, pseg1, betaa, betab, etat, p1)

                                    Else

                                        intersection(pbc, pbd, pc, pd, betaa, betab, etat, p1)


                                    End If


                                    If (sensnode = 1 And betab < 0) Then
                                        depuis1seg = True
                                    End If

                                    If (dist_primaire = True And betab < 0) Then
                                        verifedges = True
                                    ElseIf (dist_primaire = False And betab > 1) Then
                                        verifedges = True
                                    End If


                                    ' Same acceptance rule as the other walks. A fixed edge
                                    ' reports its near node as num_seg.
                                    If ((betab <= 1 And betab >= 0 Or verifedges = True Or depuis1seg = True) And (betaa <= 1 And betaa >= 0) And etat = True) Then
                                        If (bordlibre = False) Then

                                            branchementFinal.num_cont = numconttestmin
                                            branchementFinal.num_seg = numseg_debbord
                                            If (sensnode = 1 Or depuis1seg = True) Then
                                                psauve = pc
                                                pc = pcbase
                                                If (dist_primaire = True) Then
                                                    branchementFinal.point.Add(p1)
                                                    branchementFinal.point.Add(pc)
                                                Else
                                                    branchementFinal.point.Add(pc)
                                                    branchementFinal.point.Add(p1)
                                                End If
                                                pc = psauve
                                            Else
                                                branchementFinal.point.Add(p1)
                                            End If


                                            branchementFinal.dist_relBase = betaa
                                            branchementFinal.valid = True
                                        Else
                                            branchementFinal = branchBord(sensnode, dist_primaire, exter, numseg_debbord, numseg_finbord, numconttestmin, sectionBase_func.cont(numconttestmin), pcorig, pdorig, pcbase, pseg1, False)

                                        End If
                                        depuis1seg = False

                                        If (branchementFinal.valid = True) Then
                                            Throw New InvalidExpressionException
                                        End If
                                        'on ne crée pas de branchement et l'on continue la boucle pour trouver le branchement du même contour mais de l'autre côté.
                                        branchementFinal = New STR_Branchement
                                        branchementFinal.point = New List(Of STR_Point)

                                    End If

                                End If

                            Catch ex As InRowChangingEventException

                            End Try

                        Loop
                    End If
                Next

            End If
        Catch ex As InvalidExpressionException

            ' A walk that found a junction arrives here. Its candidate is copied into the result
            ' and marked valid. Trimming follows below, because this path skipped the trimming
            ' done before each Return.
            branchement.dist_relAjou = branchementFinal.dist_relAjou
            branchement.dist_relBase = branchementFinal.dist_relBase
            branchement.num_seg = branchementFinal.num_seg
            branchement.num_cont = branchementFinal.num_cont
            branchement.point = branchementFinal.point
            branchement.valid = True
        End Try

        ' Reached when every pass ended without a junction, whether its walk limit ran out or
        ' nothing matched.
        If (branchement.valid = False) Then
            Throw New Exception(("Branchement n' a pas été trouvé !"))

        End If


        ' The same rule as before each Return: a second point closer than dimGlob/1000 to the
        ' first is removed.
        If (branchement.point.Count > 1) Then
            longueurmetier = distancePoint(branchement.point(0), branchement.point(1))
            If (longueurmetier < dimGlob / 1000) Then
                branchement.point.RemoveAt(1)
            End If
        End If

        ' Returns the junction found through the outer handler, after trimming.
        Return branchement

    End Function


#End Region
End Class
End Namespace
