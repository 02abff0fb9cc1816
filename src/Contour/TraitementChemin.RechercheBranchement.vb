' Finds where a branch axis meets section contours and splices contours together. branchement
' scans every edge of every contour against the axis pc–pd and keeps one crossing: the farthest
' along the axis for a start branch, the nearest for an arrival. rechercheBranchement starts from
' a known branch point and walks outward along a contour, looking for where the perpendicular
' through the nearer axis end lands. premBranch orders two branches by contour, segment and
' relative position, and contourAssemble uses that order to merge base nodes, branch points and
' assembled-contour nodes into one node list. contourSectionOuverte joins an exterior contour and
' a reversed interior contour into a single contour whose segment table holds the two joining
' edges and the free edges.
Imports PropSection.Forme
Imports System.Math
Namespace Contour
    Partial Public Class TraitementChemin

        ''' <summary>recherche d'un branchment</summary>
        ''' <param name="branchValid">branchemnt donnée</param>
        ''' <param name="contBranchement">contour sur le branchement à été valide</param>
        ''' <param name="pBranchA">coordonnées du points A du sgment d'axe</param>
        ''' <param name="pBranchB">coordonnées du points B du sgment d'axe</param>
        ''' <returns>branchement d'arriver valide</returns>
        Private Function rechercheBranchement(ByVal branchValid As STR_Branchement, ByVal contBranchement As SectionProperties.STR_CONTOUR, ByVal pBranchA As STR_Point, ByVal pBranchB As STR_Point) As STR_Branchement

            ' Exceptions drive the control flow here. A free edge on the forward side raises
            ' OutOfMemoryException, a free edge on the backward side raises
            ' InRowChangingEventException, and a found intersection raises
            ' InvalidExpressionException. Each is caught below, fills laBranche_Valide and returns
            ' it. Any other exception, including the not-found message and index errors, escapes
            ' to the caller. branchValid.point must hold at least one point, because point(0) is
            ' the reference for every distance.
            Dim dist_relBase As Double
            Dim dist_relAjou As Double
            Dim laBranche_Valide As STR_Branchement
            Dim seg_axe As Boolean
            Dim seg_branch As Boolean
            Dim Pbase As STR_Point
            Dim Pajou As STR_Point
            Dim pIntBaseBranch As STR_Point
            Dim i As Integer
            Dim j As Integer
            Dim dist_cont_Pa_B1 As Double     'Distance entre point de depart de ls=e branchement A et premiere point B dans contour
            Dim dist_cont_Pb_B1 As Double     'Distance entre point de depart de ls=e branchement B et premiere point B dans contour
            Dim pE As STR_Point
            Dim PBase_axe As STR_Point
            Dim sumDist_Next_AC As Double
            Dim sumDist_Next_CB As Double
            Dim segment_Find As Boolean
            ' The result list is created up front because every exit path adds to it; num_cont,
            ' num_seg and dist_relBase keep their defaults until a path sets them.
            laBranche_Valide.point = New List(Of STR_Point)

            ' Whichever axis end lies nearer the known branch point becomes Pajou, the foot of the
            ' perpendicular; on a tie B is used.
            dist_cont_Pa_B1 = Math.Sqrt(Math.Pow(branchValid.point(0).X - pBranchA.X, 2) + Math.Pow(branchValid.point(0).Y - pBranchA.Y, 2))
            dist_cont_Pb_B1 = Math.Sqrt(Math.Pow(branchValid.point(0).X - pBranchB.X, 2) + Math.Pow(branchValid.point(0).Y - pBranchB.Y, 2))

            If dist_cont_Pa_B1 < dist_cont_Pb_B1 Then
                'si point A est plus proche à branchement que le point B
                Pajou.X = pBranchA.X
                Pajou.Y = pBranchA.Y

                ' Pbase is Pajou plus the axis direction turned 90 degrees anticlockwise, so
                ' Pajou–Pbase is perpendicular to the axis through Pajou. With A (0,0) nearer and
                ' B (2,0), Pbase is (0,2).
                Pbase.X = pBranchA.X - (pBranchB.Y - pBranchA.Y)
                Pbase.Y = pBranchA.Y + (pBranchB.X - pBranchA.X)

            Else
                'si point A est plus loin à branchement que le point B
                Pajou.X = pBranchB.X
                Pajou.Y = pBranchB.Y

                ' Same construction from B: with A (0,0), B (2,0) and B nearer, Pbase is (2,-2).
                Pbase.X = pBranchB.X - (pBranchA.Y - pBranchB.Y)
                Pbase.Y = pBranchB.Y + (pBranchA.X - pBranchB.X)

            End If


            ' i walks backward and j walks forward, both starting from the segment of the known
            ' branch, so the two sides are searched alternately.
            i = branchValid.num_seg
            j = branchValid.num_seg

            ' Each sum accumulates the distance from the branch point to the next node on its
            ' side. The side with the smaller sum advances, and advancing resets the other side's
            ' sum to zero. Example: previous node at 3 and next node at 1 gives CB = 1 < AC = 3,
            ' so j advances and AC restarts from 0.
            sumDist_Next_AC = 0
            sumDist_Next_CB = 0
            segment_Find = True

            Try

                Do

                    'la distance 1

                    If i - 1 < 0 Then

                        ' When i is 0 the previous node wraps to the last node, nbnodes - 1.
                        sumDist_Next_AC += Math.Sqrt(Math.Pow(branchValid.point(0).X - contBranchement.nodes.x(contBranchement.nodes.nbnodes - 1), 2) + Math.Pow(branchValid.point(0).Y - contBranchement.nodes.y(contBranchement.nodes.nbnodes - 1), 2))
                    Else
                        sumDist_Next_AC += Math.Sqrt(Math.Pow(branchValid.point(0).X - contBranchement.nodes.x(i - 1), 2) + Math.Pow(branchValid.point(0).Y - contBranchement.nodes.y(i - 1), 2))
                    End If

                    'La distance 2
                    If j + 1 > contBranchement.nodes.nbnodes - 1 Then
                        ' Past the last node, the next node wraps to node 0.
                        sumDist_Next_CB += Math.Sqrt(Math.Pow(branchValid.point(0).X - contBranchement.nodes.x(0), 2) + Math.Pow(branchValid.point(0).Y - contBranchement.nodes.y(0), 2))
                    Else
                        sumDist_Next_CB += Math.Sqrt(Math.Pow(branchValid.point(0).X - contBranchement.nodes.x(j + 1), 2) + Math.Pow(branchValid.point(0).Y - contBranchement.nodes.y(j + 1), 2))
                    End If

                    ' Forward step; when the sums are equal the backward side is taken instead.
                    If sumDist_Next_CB < sumDist_Next_AC Then


                        ' Uses edge j→j+1 inside the node range, otherwise the closing edge from
                        ' the last node back to node 0.
                        If j + 1 <= contBranchement.nodes.nbnodes - 1 Then
                            ' A free edge on the forward path ends the walk in the
                            ' OutOfMemoryException handler, which measures against the edge after
                            ' it.
                            seg_branch = isBordLibre(contBranchement, j, j + 1)
                            If seg_branch = True Then
                                Throw New OutOfMemoryException
                            End If

                            PBase_axe.X = contBranchement.nodes.x(j)
                            PBase_axe.Y = contBranchement.nodes.y(j)

                            pE.X = contBranchement.nodes.x(j + 1)
                            pE.Y = contBranchement.nodes.y(j + 1)


                            ' Arguments are ordered so that, as in branchement, the value paired
                            ' with the contour edge comes back in dist_relBase and the
                            ' perpendicular's value in dist_relAjou.
                            intersection(Pajou, Pbase, PBase_axe, pE, dist_relAjou, dist_relBase, seg_axe, pIntBaseBranch)

                        Else
                            seg_branch = isBordLibre(contBranchement, j, 0)
                            If seg_branch = True Then
                                Throw New OutOfMemoryException
                            End If

                            PBase_axe.X = contBranchement.nodes.x(j)
                            PBase_axe.Y = contBranchement.nodes.y(j)

                            pE.X = contBranchement.nodes.x(0)
                            pE.Y = contBranchement.nodes.y(0)

                            intersection(Pajou, Pbase, PBase_axe, pE, dist_relAjou, dist_relBase, seg_axe, pIntBaseBranch)

                        End If

                        ' A hit counts only when dist_relBase lies in 0..1 and seg_axe is set. The
                        ' result then holds segment j, with Pajou first and the hit second.
                        If dist_relBase <= 1 And dist_relBase >= 0 And seg_axe = True Then

                            laBranche_Valide.num_cont = branchValid.num_cont
                            laBranche_Valide.num_seg = j
                            laBranche_Valide.point.Add(Pajou)
                            laBranche_Valide.point.Add(pIntBaseBranch)
                            laBranche_Valide.dist_relBase = dist_relBase

                            ' Raised only to reach the InvalidExpressionException handler, which
                            ' returns laBranche_Valide.
                            Throw New InvalidExpressionException

                        End If

                        ' No hit: j moves on and the backward sum restarts.
                        sumDist_Next_AC = 0
                        j += 1
                    Else

                        ' Backward step over edge i→i-1, or, at node 0, over the closing edge from
                        ' the last node to node 0.
                        If i - 1 > -1 Then
                            ' A free edge on the backward path ends the walk in the
                            ' InRowChangingEventException handler.
                            seg_branch = isBordLibre(contBranchement, i, i - 1)
                            If seg_branch = True Then
                                Throw New InRowChangingEventException
                            End If

                            PBase_axe.X = contBranchement.nodes.x(i)
                            PBase_axe.Y = contBranchement.nodes.y(i)

                            pE.X = contBranchement.nodes.x(i - 1)
                            pE.Y = contBranchement.nodes.y(i - 1)

                            intersection(Pajou, Pbase, PBase_axe, pE, dist_relAjou, dist_relBase, seg_axe, pIntBaseBranch)
                        Else

                            seg_branch = isBordLibre(contBranchement, 0, contBranchement.nodes.nbnodes - 1)
                            If seg_branch = True Then
                                Throw New InRowChangingEventException
                            End If

                            ' The closing edge runs from the last node to node 0.
                            PBase_axe.X = contBranchement.nodes.x(contBranchement.nodes.nbnodes - 1)
                            PBase_axe.Y = contBranchement.nodes.y(contBranchement.nodes.nbnodes - 1)

                            pE.X = contBranchement.nodes.x(0)
                            pE.Y = contBranchement.nodes.y(0)

                            intersection(Pajou, Pbase, PBase_axe, pE, dist_relAjou, dist_relBase, seg_axe, pIntBaseBranch)

                            ' Reaching node 0 on the backward side ends the search here. The
                            ' result takes the closing segment index and only the intersection
                            ' point, and dist_relBase is not range-tested.
                            laBranche_Valide.num_cont = branchValid.num_cont
                            laBranche_Valide.num_seg = contBranchement.nodes.nbnodes - 1
                            laBranche_Valide.point.Add(pIntBaseBranch)
                            laBranche_Valide.dist_relBase = dist_relBase

                            Throw New InvalidExpressionException
                        End If

                        ' Backward hit: the points are stored hit first, then Pajou, the reverse
                        ' of the forward case.
                        If dist_relBase <= 1 And dist_relBase >= 0 And seg_axe = True Then

                            laBranche_Valide.num_cont = branchValid.num_cont

                            ' At this point i is at least 1, since i = 0 has already left through
                            ' the throw above; with i = 4 the segment stored is 3.
                            If i - 1 > -1 Then
                                laBranche_Valide.num_seg = i - 1
                            Else
                                laBranche_Valide.num_seg = 0
                            End If
                            laBranche_Valide.point.Add(pIntBaseBranch)
                            laBranche_Valide.point.Add(Pajou)
                            laBranche_Valide.dist_relBase = dist_relBase

                            Throw New InvalidExpressionException
                        End If

                        ' No hit: i moves back and the forward sum restarts.
                        sumDist_Next_CB = 0
                        i -= 1
                    End If

                    ' The plain Exception raised here matches none of the handlers below, so its
                    ' message reaches the caller.
                    If i < 0 And j > contBranchement.nodes.nbnodes - 1 Then
                        segment_Find = False
                        Throw New Exception("Branchement n'est pas trouvé")
                    End If


                Loop While segment_Find = True


            Catch exp As OutOfMemoryException

                ' Forward free edge at j: the result keeps segment j, but measures the axis A–B
                ' itself against the following edge j+1→j+2.
                laBranche_Valide.num_cont = branchValid.num_cont
                laBranche_Valide.num_seg = j

                Try

                    PBase_axe.X = contBranchement.nodes.x(j + 1)
                    PBase_axe.Y = contBranchement.nodes.y(j + 1)

                    pE.X = contBranchement.nodes.x(j + 2)
                    pE.Y = contBranchement.nodes.y(j + 2)

                Catch ex As Exception
                    ' When j+2 or j+1 falls outside the node arrays, the index error lands here
                    ' and the first edge 0→1 is used instead.
                    PBase_axe.X = contBranchement.nodes.x(0)
                    PBase_axe.Y = contBranchement.nodes.y(0)

                    pE.X = contBranchement.nodes.x(1)
                    pE.Y = contBranchement.nodes.y(1)
                End Try

                ' Unlike the walk, this intersects the full axis A–B rather than the
                ' perpendicular, and stores only the hit point.
                intersection(pBranchA, pBranchB, PBase_axe, pE, dist_relAjou, dist_relBase, seg_axe, pIntBaseBranch)
                laBranche_Valide.point.Add(pIntBaseBranch)
                laBranche_Valide.dist_relBase = dist_relBase

                ' The throw-and-catch pair only returns laBranche_Valide.
                Try
                    Throw New InvalidExpressionException
                Catch ex As InvalidExpressionException
                    Return laBranche_Valide
                End Try

            Catch exp As InRowChangingEventException

                laBranche_Valide.num_cont = branchValid.num_cont
                ' Here num_seg receives the index of the free edge (i-1, i) reached by the backward
                ' walk, the closing edge when i = 0. Starting at 5 with i = 3 gives 2.
                laBranche_Valide.num_seg = If(i - 1 > -1, i - 1, contBranchement.nodes.nbnodes - 1)

                ' Backward free edge: measures against the edge before it, i-1→i-2. At i = 1 or 0
                ' an index is negative, so the catch falls back to the edge from node nbnodes-2 to
                ' the last node.
                Try

                    PBase_axe.X = contBranchement.nodes.x(i - 1)
                    PBase_axe.Y = contBranchement.nodes.y(i - 1)

                    pE.X = contBranchement.nodes.x(i - 2)
                    pE.Y = contBranchement.nodes.y(i - 2)

                Catch ex As Exception
                    PBase_axe.X = contBranchement.nodes.x(contBranchement.nodes.nbnodes - 2)
                    PBase_axe.Y = contBranchement.nodes.y(contBranchement.nodes.nbnodes - 2)

                    pE.X = contBranchement.nodes.x(contBranchement.nodes.nbnodes - 1)
                    pE.Y = contBranchement.nodes.y(contBranchement.nodes.nbnodes - 1)
                End Try

                ' Again the full axis A–B is intersected, and only the hit is stored.
                intersection(pBranchA, pBranchB, PBase_axe, pE, dist_relAjou, dist_relBase, seg_axe, pIntBaseBranch)
                laBranche_Valide.point.Add(pIntBaseBranch)
                laBranche_Valide.dist_relBase = dist_relBase


                Try
                    Throw New InvalidExpressionException
                Catch ex As InvalidExpressionException
                    Return laBranche_Valide
                End Try

            Catch exp As InvalidExpressionException

                ' Normal exit for every intersection found during the walk.
                Return laBranche_Valide

            End Try

            Throw New Exception("Branchement n'est pas trouvé")

        End Function

        ''' <summary>retoruner le branchment partant deux point donnée</summary>
        ''' <param name="sectionBase_func">section donnée</param>
        ''' <param name="pc">coordonnée du point pc</param>
        ''' <param name="pd">coordonnée du point pd</param>
        ''' <param name="dep">trie du branchement (true dans le cas du départ et false dans le cas do'arriver)</param>
        ''' <returns>branchmente</returns>
        Private Function branchement(ByVal sectionBase_func As STR_SSection, ByVal pc As STR_Point, ByVal pd As STR_Point, ByVal dep As Boolean) As STR_Branchement

            ' Returns the crossing with valid set, or valid False when none qualifies or when a
            ' leading free edge of the chosen contour crosses the axis beyond it. The first pass
            ' accepts only crossings whose axis value rounds to 0 for a start (dep True), or to 1
            ' for an arrival. A second pass runs only if the first found nothing, and also accepts
            ' any value in 0..1.
            Dim seg_axe As Boolean
            Dim dist_relBase As Double
            Dim dist_relAjou As Double
            Dim px As STR_Point
            Dim py As STR_Point
            Dim pIntersection As STR_Point
            Dim i As Integer
            Dim j As Integer
            Dim nb As Integer
            Dim tourpossible As Integer
            ' param_inf and param_sup bound the accepted axis value. Both are 0 in the first pass
            ' and widen to 0 and 1 for the second.
            Dim param_inf As Integer
            Dim param_sup As Integer
            Dim dernierSegBord As Integer

            tourpossible = 0
            i = 0
            param_inf = 0
            param_sup = 0
            Dim trouverinter As Boolean
            Dim branchinter As STR_Branchement
            branchinter.point = New List(Of STR_Point)
            Dim testsofstr As New STR_SSection
            testsofstr.cont = New List(Of SectionProperties.STR_CONTOUR)
            testsofstr.ensemble_seg = New List(Of STR_SegDr)
            ' This assignment replaces the freshly built lists with those of the given section, so
            ' the scan reads sectionBase_func's contours.
            testsofstr = sectionBase_func

            ' The function name serves as the return value; valid stays False until a crossing is
            ' recorded.
            branchement.valid = False
            nb = 0
            ' At most two passes run: nb goes 0, then 1, and the Loop While test fails at 2.
            Do

                'components the two points amang all segment count
                Dim k As Integer = 0

                For k = 0 To testsofstr.cont.Count - 1

                    'components the two points amang all segment in one countor
                    j = 0

                    Do
                        trouverinter = False

                        ' j runs over node indices; each node starts an edge to its successor.
                        If j > testsofstr.cont(k).nodes.nbnodes - 1 Then
                            Exit Do
                        End If
                        px.X = testsofstr.cont(k).nodes.x(j)
                        px.Y = testsofstr.cont(k).nodes.y(j)

                        ' At the last node, the closing edge back to node 0 exists only for a
                        ' closed section or for any contour after the first. Otherwise the first
                        ' contour's scan stops.
                        If j + 1 > sectionBase_func.cont(k).nodes.nbnodes - 1 Then
                            If testsofstr.section_fermee = True Or k > 0 Then
                                py.X = testsofstr.cont(k).nodes.x(0)
                                py.Y = testsofstr.cont(k).nodes.y(0)
                                trouverinter = isBordLibre(testsofstr.cont(k), j, 0)
                            Else

                                Exit Do
                            End If

                        Else

                            py.X = testsofstr.cont(k).nodes.x(j + 1)
                            py.Y = testsofstr.cont(k).nodes.y(j + 1)
                            trouverinter = isBordLibre(testsofstr.cont(k), j, j + 1)
                        End If

                        ' Free edges are skipped by forcing seg_axe to False.
                        If trouverinter = False Then

                            ' Here the edge comes first, so dist_relBase belongs to the edge px–py
                            ' and dist_relAjou to the axis pc–pd.
                            intersection(px, py, pc, pd, dist_relBase, dist_relAjou, seg_axe, pIntersection)

                        Else
                            seg_axe = False
                        End If

                        If dep = True Then
                            ' And binds tighter than Or, so the axis test reads (inf ≤ value ≤
                            ' sup) or the value rounds to 0. Math.Round uses banker's rounding, so
                            ' values from -0.5 to 0.5 round to 0; in the first pass 0.3 passes and
                            ' 0.7 fails.
                            If dist_relBase >= 0 And dist_relBase <= 1 And (dist_relAjou <= param_sup And dist_relAjou >= param_inf Or Math.Round(dist_relAjou, 0) = 0) And seg_axe = True Then
                                ' The first hit is kept, and seg_axe is cleared so the scan
                                ' continues looking for a better one.
                                If tourpossible = 0 Then
                                    tourpossible += 1
                                    branchinter.dist_relAjou = dist_relAjou
                                    branchinter.dist_relBase = dist_relBase
                                    branchinter.num_cont = k
                                    branchinter.num_seg = j
                                    branchinter.point.Add(pIntersection)
                                    seg_axe = False
                                    branchement.valid = True

                                ElseIf tourpossible = 1 Then
                                    ' With one hit held, a qualifying later hit replaces it only
                                    ' if it lies farther along the axis. Either way seg_axe stays
                                    ' True, so this contour's scan ends, and once tourpossible
                                    ' reaches 2 no further replacement happens.
                                    If dist_relAjou > branchinter.dist_relAjou Then
                                        tourpossible += 1
                                        branchinter.dist_relAjou = dist_relAjou
                                        branchinter.dist_relBase = dist_relBase
                                        branchinter.num_cont = k
                                        branchinter.num_seg = j
                                        branchinter.point(0) = pIntersection
                                        seg_axe = True

                                    End If
                                End If

                            Else
                                seg_axe = False
                            End If
                        Else

                            ' Arrival: values strictly between 0.5 and 1.5 round to 1, because 0.5
                            ' rounds to 0 and 1.5 rounds to 2; so 1.2 passes the first pass.
                            If dist_relBase >= 0 And dist_relBase <= 1 And (dist_relAjou <= param_sup And dist_relAjou >= param_inf Or Math.Round(dist_relAjou, 0) = 1) And seg_axe = True Then

                                If tourpossible = 0 Then
                                    tourpossible += 1
                                    branchinter.dist_relAjou = dist_relAjou
                                    branchinter.dist_relBase = dist_relBase
                                    branchinter.num_cont = k
                                    branchinter.num_seg = j
                                    branchinter.point.Add(pIntersection)
                                    seg_axe = False
                                    branchement.valid = True

                                ElseIf tourpossible = 1 Then

                                    ' For an arrival, the nearer hit along the axis wins.
                                    If dist_relAjou < branchinter.dist_relAjou Then
                                        tourpossible += 1
                                        branchinter.dist_relAjou = dist_relAjou
                                        branchinter.dist_relBase = dist_relBase
                                        branchinter.num_cont = k
                                        branchinter.num_seg = j
                                        branchinter.point(0) = pIntersection
                                        seg_axe = True
                                    End If
                                End If
                            Else
                                seg_axe = False
                            End If
                        End If

                        ' j advances only when seg_axe is False, so a True value ends this
                        ' contour's loop.
                        If seg_axe = False Then
                            j = j + 1
                        End If


                    Loop Until seg_axe = True
                Next

                ' The seg_axe value left after the last contour decides what happens next. True
                ' stops the passes; otherwise the range widens, and the second pass runs only if
                ' nothing was found.
                If seg_axe = True Then
                    Exit Do

                Else
                    param_inf = 0
                    param_sup = 1
                    If branchement.valid = True Then
                        Exit Do
                    End If
                End If

                nb = nb + 1
            Loop While nb <= 1

            'recherche du dernier segment du bord libre au debut du contour
            dernierSegBord = -1
            Try
                ' Counts the leading segments flagged onborder in the chosen contour; num_cont is
                ' 0 when nothing was found. If every entry is flagged, the index error resets the
                ' count to -1 and no segment is checked below.
                Do While testsofstr.cont(branchinter.num_cont).segments.onborder(dernierSegBord + 1)
                    dernierSegBord = dernierSegBord + 1
                Loop
            Catch ex As Exception
                dernierSegBord = -1
            End Try

            ' Each leading free edge is tested against the axis. One crossed within the edge, and
            ' with an axis value beyond the chosen hit (larger for a start, smaller for an
            ' arrival), clears valid.
            For i = 0 To dernierSegBord

                Dim listseg As SectionProperties.STR_SEGMENTS = testsofstr.cont(branchinter.num_cont).segments
                Try
                    px.X = testsofstr.cont(branchinter.num_cont).nodes.x(listseg.startnode(i))
                    px.Y = testsofstr.cont(branchinter.num_cont).nodes.y(listseg.startnode(i))
                    py.X = testsofstr.cont(branchinter.num_cont).nodes.x(listseg.endnode(i))
                    py.Y = testsofstr.cont(branchinter.num_cont).nodes.y(listseg.endnode(i))
                Catch ex As Exception
                End Try

                intersection(px, py, pc, pd, dist_relBase, dist_relAjou, seg_axe, pIntersection)

                ' Rounding to one decimal also admits axis values close to 0 or 1 that fall
                ' outside 0..1, such as 1.04 or -0.04.
                If dist_relBase >= 0 And dist_relBase <= 1 And (dist_relAjou >= 0 And dist_relAjou <= 1 Or Math.Round(dist_relAjou, 1) = 0 _
                                                                Or Math.Round(dist_relAjou, 1) = 1) And seg_axe = True Then

                    If dep = True And dist_relAjou > branchinter.dist_relAjou Then
                        branchement.valid = False
                    ElseIf dep = False And dist_relAjou < branchinter.dist_relAjou Then
                        branchement.valid = False

                    End If

                End If

            Next

            ' Fields are copied only when valid is set; otherwise only valid carries meaning.
            ' point is assigned the same List object that branchinter holds.
            If branchement.valid = True Then

                branchement.dist_relAjou = branchinter.dist_relAjou
                branchement.dist_relBase = branchinter.dist_relBase
                branchement.num_seg = branchinter.num_seg
                branchement.num_cont = branchinter.num_cont
                branchement.point = branchinter.point
            End If

            Return branchement

        End Function

        ''' <summary>fonction qui dire quelle est le premier branchement</summary>
        ''' <param name="bd">premier branchement</param>
        ''' <param name="ba">deuxieme branchement</param>
        ''' <returns>true ou false</returns>
        Private Function premBranch(ByVal bd As STR_Branchement, ByVal ba As STR_Branchement) As Boolean

            ' Orders branches by contour index, then segment index, then dist_relBase, and returns
            ' True only when bd comes strictly first. A full tie returns False. Example: both on
            ' contour 0, segment 3, with 0.2 and 0.6, gives True.
            If bd.num_cont < ba.num_cont Then
                premBranch = True
            ElseIf bd.num_cont > ba.num_cont Then
                premBranch = False
            ElseIf bd.num_cont = ba.num_cont Then
                If bd.num_seg < ba.num_seg Then
                    premBranch = True
                ElseIf bd.num_seg > ba.num_seg Then
                    premBranch = False
                ElseIf bd.num_seg = ba.num_seg Then
                    If bd.dist_relBase < ba.dist_relBase Then
                        premBranch = True
                    Else
                        premBranch = False
                    End If
                End If
            End If

        End Function
        ''' <summary>creation de la Geometrie de section</summary>
        ''' <param name="contExt">contour exterieur</param>
        ''' <param name="contInt">contour interieur</param>
        ''' <returns>contour</returns>
        Private Function contourSectionOuverte(ByVal contExt As SectionProperties.STR_CONTOUR, ByVal contInt As SectionProperties.STR_CONTOUR) As SectionProperties.STR_CONTOUR
            ' Places the exterior nodes in order, followed by the interior nodes in reverse, so
            ' the interior ring is traversed backward. Segments 0 and 1 join the two rings, and
            ' each free edge of either input follows from index 2, re-indexed into the merged node
            ' list.
            Dim cont As SectionProperties.STR_CONTOUR
            cont = New SectionProperties.STR_CONTOUR
            Dim listePoint As New List(Of STR_Point)
            Dim pointTemp As New STR_Point
            Dim i As Integer = 0
            Dim listeBorLibre As New List(Of STR_Bord)
            Dim bordLibre As New STR_Bord
            '1)Sauvegarde des points du contour exterieur
            For i = 0 To contExt.nodes.nbnodes - 1
                pointTemp.X = contExt.nodes.x(i)
                pointTemp.Y = contExt.nodes.y(i)
                listePoint.Add(pointTemp)
                ' Only nodes that start a segment are checked. Exterior segment i becomes the
                ' merged edge i→i+1, because exterior nodes keep their positions.
                If i <= contExt.segments.nbsegments - 1 Then
                    If contExt.segments.onborder(i) = True Then
                        bordLibre.numPA = listePoint.Count - 1
                        bordLibre.numPB = listePoint.Count
                        listeBorLibre.Add(bordLibre)
                    End If
                End If

            Next

            ' Interior nodes are appended from last to first.
            For i = contInt.nodes.nbnodes - 1 To 0 Step -1
                pointTemp.X = contInt.nodes.x(i)
                pointTemp.Y = contInt.nodes.y(i)
                listePoint.Add(pointTemp)
                ' After adding, interior node i sits at Count-1 and node i+1 sits just before it,
                ' so the edge maps to (Count-2, Count-1). With 4 exterior nodes and 3 interior
                ' nodes, interior node 1 lands at index 5 and the edge is 4→5.
                If i <= contInt.segments.nbsegments - 1 Then
                    If contInt.segments.onborder(i) = True Then
                        bordLibre.numPA = listePoint.Count - 2
                        bordLibre.numPB = listePoint.Count - 1
                        listeBorLibre.Add(bordLibre)
                    End If
                End If
            Next

            '2)Stockage du contour
            cont.nodes.nbnodes = listePoint.Count
            ' The segment arrays get one slot per node; slots after the free edges keep their
            ' default values.
            cont.segments.nbsegments = listePoint.Count
            ReDim cont.nodes.onborder(listePoint.Count - 1)
            ReDim cont.nodes.x(listePoint.Count - 1)
            ReDim cont.nodes.y(listePoint.Count - 1)
            ReDim cont.segments.onborder(listePoint.Count - 1)
            ReDim cont.segments.startnode(listePoint.Count - 1)
            ReDim cont.segments.endnode(listePoint.Count - 1)

            '2.1)Points des contours exterieur et interieur
            For i = 0 To listePoint.Count - 1
                cont.nodes.x(i) = listePoint(i).X
                cont.nodes.y(i) = listePoint(i).Y
                cont.nodes.onborder(i) = listePoint(i).border

            Next

            '2.1)Segments des contours exterieur et interieur
            cont.segments.onborder(0) = True
            ' With 4 exterior and 3 interior nodes, segment 0 runs 3→4 (last exterior node to last
            ' interior node) and segment 1 runs 6→0 (interior node 0 back to the first exterior
            ' node).
            cont.segments.startnode(0) = contExt.nodes.nbnodes - 1
            cont.segments.endnode(0) = contExt.nodes.nbnodes
            cont.segments.onborder(1) = True
            cont.segments.startnode(1) = contExt.nodes.nbnodes - 1 + contInt.nodes.nbnodes
            cont.segments.endnode(1) = 0

            '2.2)Segments des bords libres
            For i = 0 To listeBorLibre.Count - 1
                ' Free edges fill the slots from index 2 in the order they were collected,
                ' exterior edges first.
                cont.segments.onborder(2 + i) = True
                cont.segments.startnode(2 + i) = listeBorLibre(i).numPA
                cont.segments.endnode(2 + i) = listeBorLibre(i).numPB
            Next

            Return cont
        End Function
        ''' <summary>assemblage de deux parties de contour</summary>
        ''' <param name="branchDep">branchment du depart</param>
        ''' <param name="branchArr">branchment d'arrive</param>
        ''' <param name="sectionBase">section base</param>
        ''' <param name="sectionAssembl">section à assembler</param>
        ''' <param name="cont_ferm">indique si la section base est feremé</param>
        ''' <returns>contours assembler</returns>
        Private Function contourAssemble(ByVal branchDep As STR_Branchement, ByVal branchArr As STR_Branchement, _
                                         ByVal sectionBase As SectionProperties.STR_CONTOUR, _
                                         ByVal sectionAssembl As SectionProperties.STR_CONTOUR, _
                                         ByVal cont_ferm As Boolean) As SectionProperties.STR_CONTOUR
            ' Builds a node-only contour in this order: base nodes up to the first branch's
            ' segment, that branch's points, the assembled contour's inner nodes, the other
            ' branch's points, then the remaining base nodes. Base nodes flagged onborder are
            ' dropped throughout. Only x and y are written, so nodes.onborder and every segment
            ' entry keep their defaults.
            Dim i As Integer
            Dim pre_branch As Boolean = False
            Dim nv_cont As New List(Of STR_Point)
            Dim pa As New STR_Point

            ' True when the start branch lies before the arrival branch along the base contour,
            ' which fixes which branch is written first.
            pre_branch = premBranch(branchDep, branchArr)

            If pre_branch = True Then
                'creer le contour a parir du seg d'axexe du branchd
                For i = 0 To branchDep.num_seg
                    If sectionBase.nodes.onborder(i) = False Then

                        pa.X = sectionBase.nodes.x(i)
                        pa.Y = sectionBase.nodes.y(i)
                        nv_cont.Add(pa)

                    End If
                Next
                'cas ou le branchement de depart n'est pas un Noeud
                If Math.Round(branchDep.dist_relBase, 5) <> 1 And Math.Round(branchDep.dist_relBase, 5) <> 0 Then
                    ' A dist_relBase that rounds to 0 or 1 at five decimals puts the branch on an
                    ' existing node, so its points are added only when it falls inside an edge.
                    ' For example, 0.000004 counts as a node and 0.3 does not.
                    For i = 0 To branchDep.point.Count - 1
                        nv_cont.Add(branchDep.point(i))
                    Next
                End If

                ' The first and last nodes of the assembled contour are left out of this loop.
                For i = 1 To sectionAssembl.nodes.nbnodes - 2
                    pa.X = sectionAssembl.nodes.x(i)
                    pa.Y = sectionAssembl.nodes.y(i)
                    nv_cont.Add(pa)
                Next
                ' After the For loop, VB leaves i at nbnodes - 1, so a closed section also adds
                ' the assembled contour's last node. With 5 nodes, nodes 1 to 3 are added, then
                ' node 4. With fewer than 3 nodes the loop does not run and i stays 1.
                If cont_ferm = True Then
                    pa.X = sectionAssembl.nodes.x(i)
                    pa.Y = sectionAssembl.nodes.y(i)
                    nv_cont.Add(pa)
                End If

                'cas ou le branchement d'arrive n'est pas un Noeud
                If Math.Round(branchArr.dist_relBase, 5) <> 1 And Math.Round(branchArr.dist_relBase, 5) <> 0 Then
                    For i = 0 To branchArr.point.Count - 1
                        nv_cont.Add(branchArr.point(i))
                    Next
                End If

                ' Base nodes after the start node of the arrival segment, through to the end.
                For i = branchArr.num_seg + 1 To sectionBase.nodes.nbnodes - 1
                    If sectionBase.nodes.onborder(i) = False Then
                        pa.X = sectionBase.nodes.x(i)
                        pa.Y = sectionBase.nodes.y(i)
                        nv_cont.Add(pa)

                    End If
                Next

                contourAssemble.nodes.nbnodes = nv_cont.Count
                contourAssemble.segments.nbsegments = nv_cont.Count
                ReDim contourAssemble.nodes.onborder(nv_cont.Count - 1)
                ReDim contourAssemble.nodes.x(nv_cont.Count - 1)
                ReDim contourAssemble.nodes.y(nv_cont.Count - 1)
                ReDim contourAssemble.segments.onborder(nv_cont.Count - 1)
                ReDim contourAssemble.segments.endnode(nv_cont.Count - 1)
                ReDim contourAssemble.segments.startnode(nv_cont.Count - 1)
                '2.1)Points du contour

                For i = 0 To nv_cont.Count - 1
                    contourAssemble.nodes.x(i) = nv_cont(i).X
                    contourAssemble.nodes.y(i) = nv_cont(i).Y
                Next

            Else


                ' Arrival first: base nodes up to the arrival segment, then the arrival points.
                For i = 0 To branchArr.num_seg
                    If sectionBase.nodes.onborder(i) = False Then
                        pa.X = sectionBase.nodes.x(i)
                        pa.Y = sectionBase.nodes.y(i)
                        nv_cont.Add(pa)
                    End If
                Next

                If Math.Round(branchArr.dist_relBase, 5) <> 1 And Math.Round(branchArr.dist_relBase, 5) <> 0 Then
                    For i = 0 To branchArr.point.Count - 1
                        nv_cont.Add(branchArr.point(i))
                    Next
                End If

                ' The assembled contour is walked backward: its last node only for a closed
                ' section, then nodes nbnodes-2 down to 1.
                If cont_ferm = True Then
                    pa.X = sectionAssembl.nodes.x(sectionAssembl.nodes.nbnodes - 1)
                    pa.Y = sectionAssembl.nodes.y(sectionAssembl.nodes.nbnodes - 1)
                    nv_cont.Add(pa)
                End If

                For i = sectionAssembl.nodes.nbnodes - 2 To 1 Step -1
                    pa.X = sectionAssembl.nodes.x(i)
                    pa.Y = sectionAssembl.nodes.y(i)
                    nv_cont.Add(pa)
                Next


                ' The start branch's points follow, under the same inside-an-edge test as the
                ' arrival's.
                If Math.Round(branchDep.dist_relBase, 5) <> 1 And Math.Round(branchDep.dist_relBase, 5) <> 0 Then
                    For i = 0 To branchDep.point.Count - 1
                        nv_cont.Add(branchDep.point(i))
                    Next
                End If

                ' For a closed section with distinct segments, base nodes run downward. With start
                ' segment 5 and arrival segment 2 this adds nodes 6, 5, 4 and 3; if the start
                ' segment is the smaller one, the loop adds nothing.
                If cont_ferm = True And branchDep.num_seg <> branchArr.num_seg Then
                    For i = branchDep.num_seg + 1 To branchArr.num_seg + 1 Step -1
                        If sectionBase.nodes.onborder(i) = False Then
                            pa.X = sectionBase.nodes.x(i)
                            pa.Y = sectionBase.nodes.y(i)
                            nv_cont.Add(pa)
                        End If
                    Next

                Else
                    ' Otherwise, base nodes from after the start segment's first node through to
                    ' the end.
                    For i = branchDep.num_seg + 1 To sectionBase.nodes.nbnodes - 1
                        If sectionBase.nodes.onborder(i) = False Then
                            pa.X = sectionBase.nodes.x(i)
                            pa.Y = sectionBase.nodes.y(i)
                            nv_cont.Add(pa)
                        End If
                    Next
                End If

                contourAssemble.nodes.nbnodes = nv_cont.Count
                contourAssemble.segments.nbsegments = nv_cont.Count
                ReDim contourAssemble.nodes.onborder(nv_cont.Count - 1)
                ReDim contourAssemble.nodes.x(nv_cont.Count - 1)
                ReDim contourAssemble.nodes.y(nv_cont.Count - 1)
                ReDim contourAssemble.segments.onborder(nv_cont.Count - 1)
                ReDim contourAssemble.segments.endnode(nv_cont.Count - 1)
                ReDim contourAssemble.segments.startnode(nv_cont.Count - 1)
                '2.1)Points du contour

                For i = 0 To nv_cont.Count - 1
                    contourAssemble.nodes.x(i) = nv_cont(i).X
                    contourAssemble.nodes.y(i) = nv_cont(i).Y
                Next

            End If

            ' Segment arrays and count are sized above to match the rebuilt node list.

            Return contourAssemble
        End Function
    End Class
End Namespace
