Imports SectionProperties

Namespace Contour
Partial Public Class TraitementChemin

#Region "Fonctions privées"

    'Description : Fonctions qui donne le vrai numéro du segment
    'Entrée : numSeg
    'Sortie : /
    Private Function numSegReel(ByVal av As Boolean, _
                                ByVal numSeg As Integer, _
                                ByVal nbrSegTot As Integer) As Integer
        ' Maps an index into 0 to nbrSegTot - 1, and nbrSegTot must be at least 1. With av True,
        ' negatives wrap by adding nbrSegTot and values above the top give 0. With av False,
        ' values above the top wrap by subtracting it and negatives give nbrSegTot - 1. For
        ' nbrSegTot = 5: (True, -7) gives 3, (True, 6) gives 0, (False, 12) gives 2, (False, -3)
        ' gives 4.
        Dim temp As Integer = numSeg

        If av Then 'Sens avant
            While numSeg < 0
                If numSeg < 0 Then
                    numSeg = temp
                    If numSeg < 0 Then
                        temp += nbrSegTot
                    End If
                ElseIf numSeg > 0 Then
                    temp = numSeg
                End If
            End While
            If numSeg > nbrSegTot - 1 Then
                temp = 0
            End If

        Else 'Sens arrière
            While numSeg > nbrSegTot - 1
                numSeg = temp
                If numSeg > nbrSegTot - 1 Then
                    temp -= nbrSegTot
                Else
                    temp = numSeg
                End If
            End While
            If numSeg < 0 Then
                temp = nbrSegTot - 1
            End If

        End If

        Return temp

    End Function

    'Description : Fonction du type du branchement (Normal ou Rentrant)
    'Entrée : 
    'Sortie : /
    Private Function testBranch(ByVal exter As Boolean, _
                                ByVal pBranch As STR_Point, _
                                ByVal pA As STR_Point, _
                                ByVal pB As STR_Point) As Boolean
        'Déclaration
        Dim airePart As Double
        ' Returns True when AireChemin gives the triangle pA, pB, pBranch a negative area for an
        ' exterior contour, or a positive one for an interior contour. A zero area, as with three
        ' aligned points, gives False in both cases.
        Dim contour As STR_CONTOUR

        'Définition d'un contour pour calculer l'aire
        contour = New STR_CONTOUR
        contour.nodes.x = New Double(3) {}
        contour.nodes.y = New Double(3) {}
        contour.segments.startnode = New Integer(3) {}
        contour.segments.endnode = New Integer(3) {}
        contour.nodes.nbnodes = 3
        contour.segments.nbsegments = 3

        contour.nodes.x(0) = pA.X
        contour.nodes.y(0) = pA.Y
        contour.nodes.x(1) = pB.X
        contour.nodes.y(1) = pB.Y
        contour.nodes.x(2) = pBranch.X
        contour.nodes.y(2) = pBranch.Y

        contour.segments.startnode(0) = 1
        contour.segments.endnode(0) = 2
        contour.segments.startnode(1) = 2
        contour.segments.endnode(1) = 3
        contour.segments.startnode(2) = 3
        contour.segments.endnode(2) = 1

        'Calcul aire
        airePart = AireChemin(contour)

        If exter Then
            If airePart < 0 Then
                Return True
            Else
                Return False
            End If
        Else
            If airePart > 0 Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

    'Description : Fonctions qui recherche le segment où le branchement devient valide
    'Entrée : Nom du segment et le contour
    'Sortie : Numéro de la ligne où il devient valide
    Private Function recherchInvalBranch(ByVal numCont As Integer, _
                                         ByVal dep As Boolean) As Integer

        ' Scans Chemin actions from 1 to nbactions. The BRDEP count is raised before it is tested,
        ' so for numCont > 0 with dep True the result is the index of the BRDEP that brings the
        ' count to numCont. With dep False it is the first BRARV or FRMCHM after that BRDEP.
        ' Without a match the result is nbactions + 1.
        Dim nbBrDep As Integer = 0

        Dim find As Boolean = False

        Dim i As Integer = 1
        While i <= Chemin.nbactions
            If Chemin.codeaction(i) = "BRDEP" Then
                nbBrDep += 1
            End If
            If find And _
               (Chemin.codeaction(i) = "BRARV" Or Chemin.codeaction(i) = "FRMCHM") Then
                Exit While
            ElseIf nbBrDep = numCont Then
                If dep Then
                    Exit While
                Else
                    find = True
                End If
            End If
            i += 1
        End While

        Return i
    End Function

    'Description : Fonction d'ajout de branchement au bord libre de la section
    '
    '              Deux casses sont possibles: 
    '                  - L'enregistrement est très précis          (La tolerance d'aire est inférieure à 10)
    '                  - L'enregistrement n'est pas très précis    (La tolerance d'aire est superieure à 10)
    'Intrant :
    '       - contFunc       : Contour de la section
    '       - pc,pd          : Les points du branchement du début et de la fin
    '       - pcNorm,pdNorm  : Normal du branchement
    '       - dep            : Determine le type du bouton (Branchement Début ou Fin)
    '       - exter          : Determine le type de la section (Section Intérieur ou Extérieure)
    '       - boucl_1        : Boucle pour effectuer la tolérance de l'ajout de branchement
    '
    'Extran :
    '       - branchBord     : Retourne le branchement recherché
    Private Function branchBord(ByVal boucl_1 As Integer, _
                                ByVal dep As Boolean, _
                                ByVal exter As Boolean, _
                                ByVal comptSegAv As Integer, _
                                ByVal comptSegAp As Integer, _
                                ByVal contBranch As Integer, _
                                ByVal contFunc As STR_CONTOUR, _
                                ByVal pc As STR_Point, _
                                ByVal pd As STR_Point, _
                                ByVal pcNorm As STR_Point, _
                                ByVal pdNorm As STR_Point, _
                                Optional ByVal lignMoy As Boolean = False _
                                ) As STR_Branchement
        ' Walks away from segments comptSegAv and comptSegAp, skipping free edges, until a segment
        ' cut by the branch line is found. Pass 0 uses pc and pd, pass 1 uses pcNorm and pdNorm. A
        ' negative contBranch enters neither search and always ends in the exception below.
        Dim retour As STR_Branchement = New STR_Branchement
        retour.point = New List(Of STR_Point)

        Dim angle As Double
        Dim bordLibr As Boolean
        Dim figIntls As Boolean
        Dim boucl_2 As Integer

        Dim pa As STR_Point
        Dim pb As STR_Point

        ' Keeps the original branch ends, since pc and pd are overwritten by the normal.
        Dim pc_1 As STR_Point = pc
        Dim pd_1 As STR_Point = pd

        Dim dis_rel, ful_dis_rel As Double, att_ful_dis_rel As Boolean

        Dim pBranch As STR_Point

        Dim compt_seg_av As Integer
        Dim compt_seg_ap As Integer

        Dim dist_ptA_ptB As Double, dist_fin_ptA_deb_ptB As Double, dist_fin_ptB_deb_ptA As Double

        Dim dist_seg_cont As Double

        Dim u As Integer

        Dim pca As STR_Point
        Dim pda As STR_Point

        ' Setting u to 1 inside pass 0 makes Next raise it to 2, so a switch to the normal ends
        ' the For after that pass with no separate pass 1.
        For u = 0 To 1

            If u = 1 Then
                pc = pcNorm
                pd = pdNorm
            End If

            ' Each pass restarts from the caller's segment indices.
            compt_seg_av = comptSegAv
            compt_seg_ap = comptSegAp

            ' For contBranch >= 0 this block runs exactly when dep differs from exter, and the
            ' block below when they match. The counters step forward here and backward there.
            If (dep And Not exter And contBranch = 0) Or (Not dep And exter And contBranch = 0) _
            Or (Not dep And exter And contBranch > 0) Or (dep And Not exter And contBranch > 0) Then

                boucl_2 = 0

                'On récupere la distance entre pc et pd(Distance du segment du branchement)
                dist_seg_cont = distancePoint(pc, pd)

                'Boucle pour inserer les branchements, et tester de proche en proche les segments 
                'adjacents jusqu'à ce que on trouve le branchement valide
                Do

                    pca = New STR_Point
                    pda = New STR_Point

                    dist_fin_ptA_deb_ptB = 0
                    dist_fin_ptB_deb_ptA = 0
                    dist_ptA_ptB = 0

                    'Récuperer les points des segments adjacents de plus en plus éloigné du segment de branchement
                    Do

                        ' A forward step past the last node wraps to 0 through numSegReel(False,
                        ' ...), e.g. index 5 becomes 0 when nbnodes is 5.
                        compt_seg_av = compt_seg_av + 1
                        compt_seg_ap = compt_seg_ap + 1

                        compt_seg_av = numSegReel(False, compt_seg_av, contFunc.nodes.nbnodes)
                        compt_seg_ap = numSegReel(False, compt_seg_ap, contFunc.nodes.nbnodes)

                        ' Free edges are skipped; boucl_2 counts every step so the walk can stop
                        ' after one full turn.
                        bordLibr = isBordLibre(contFunc, compt_seg_av, compt_seg_ap)

                        ' Count boucl pour le contour prise d'une forme positif (sens trigonométrique)
                        boucl_2 += 1

                    Loop While bordLibr

                    'Les points des segments adjacents
                    pa.X = contFunc.nodes.x(compt_seg_av)
                    pa.Y = contFunc.nodes.y(compt_seg_av)
                    pb.X = contFunc.nodes.x(compt_seg_ap)
                    pb.Y = contFunc.nodes.y(compt_seg_ap)

                    If u = 0 Then
                        angle = angleIntersecNorm(pa, pb, pc, pd)

                        ' An angle within 10 of 0, 180 or 360 means the branch runs almost along
                        ' this segment, so the normal is used instead.
                        If Math.Abs(angle) < 10 Or _
                           Math.Abs(angle - 180) < 10 Or _
                           Math.Abs(angle - 360) < 10 Then

                            pc = pcNorm
                            pd = pdNorm

                            u = 1
                        End If
                    End If

                    ' These are the nodes after pa and pb; index nbnodes becomes 0.
                    pca.X = contFunc.nodes.x((numSegReel(True, compt_seg_av + 1, contFunc.nodes.nbnodes)))
                    pca.Y = contFunc.nodes.y((numSegReel(True, compt_seg_av + 1, contFunc.nodes.nbnodes)))
                    pda.X = contFunc.nodes.x((numSegReel(True, compt_seg_ap + 1, contFunc.nodes.nbnodes)))
                    pda.Y = contFunc.nodes.y((numSegReel(True, compt_seg_ap + 1, contFunc.nodes.nbnodes)))

                    'La distance entre pca et pda
                    dist_fin_ptA_deb_ptB = distancePoint(pca, pda)
                    'La distance entre pa et pb
                    dist_ptA_ptB = distancePoint(pa, pb)

                    ' The lower node index goes first so the segment follows node order. The pair
                    ' 0 and nbnodes - 1 is the exception, where the last node starts the closing
                    ' segment.
                    If compt_seg_av < compt_seg_ap Then
                        If compt_seg_ap = contFunc.nodes.nbnodes - 1 And compt_seg_av = 0 Then
                            intersection(pb, pa, pc, pd, dis_rel, ful_dis_rel, att_ful_dis_rel, pBranch)
                            dist_fin_ptB_deb_ptA = distancePoint(pb, pBranch)
                        Else
                            intersection(pa, pb, pc, pd, dis_rel, ful_dis_rel, att_ful_dis_rel, pBranch)
                            dist_fin_ptB_deb_ptA = distancePoint(pa, pBranch)
                        End If
                    Else
                        If compt_seg_av = contFunc.nodes.nbnodes - 1 And compt_seg_ap = 0 Then
                            intersection(pa, pb, pc, pd, dis_rel, ful_dis_rel, att_ful_dis_rel, pBranch)
                            dist_fin_ptB_deb_ptA = distancePoint(pb, pBranch)
                        Else
                            intersection(pb, pa, pc, pd, dis_rel, ful_dis_rel, att_ful_dis_rel, pBranch)
                            dist_fin_ptB_deb_ptA = distancePoint(pa, pBranch)
                        End If
                    End If

                    ' The walk stops after more than nbnodes steps, once the normal is in use, or
                    ' when dis_rel is 1 or less. A dis_rel above 1 moves on to the next segments.
                    If boucl_2 > contFunc.nodes.nbnodes Then
                        figIntls = True
                    ElseIf u = 1 Then
                        figIntls = True
                    ElseIf dis_rel > 1 Then
                        figIntls = False
                    Else
                        figIntls = True
                    End If
                Loop While figIntls <> True

                ' A cut is accepted only when att_ful_dis_rel is set and, on pass 0, both relative
                ' distances are within 10 in size.
                If att_ful_dis_rel And (u = 1 Or (Math.Abs(dis_rel) < 10 And Math.Abs(ful_dis_rel) < 10)) Then

                    If u = 0 Then
                        ' On pass 0, a ful_dis_rel beyond ±0.5 for a start branch or ±2 for an end
                        ' branch is rejected. Jumping to ligneSuivi leaves retour invalid, so pass
                        ' 1 retries with the normal.
                        If (dep And (ful_dis_rel > 0.5 Or ful_dis_rel < -0.5)) Or _
                           (Not dep And (ful_dis_rel > 2 Or ful_dis_rel < -2)) Then
                            GoTo ligneSuivi
                        End If
                    End If

                    retour.dist_relAjou = ful_dis_rel
                    retour.dist_relBase = dis_rel

                    ' num_seg is the lower of the two node indices, or nbnodes - 1 when the pair
                    ' spans the wrap.
                    If compt_seg_av < compt_seg_ap Then
                        If compt_seg_ap = contFunc.nodes.nbnodes - 1 And compt_seg_av = 0 Then
                            retour.num_seg = compt_seg_ap
                        Else
                            retour.num_seg = compt_seg_av
                        End If
                    Else
                        If compt_seg_av = contFunc.nodes.nbnodes - 1 And compt_seg_ap = 0 Then
                            retour.num_seg = compt_seg_av
                        Else
                            retour.num_seg = compt_seg_ap
                        End If
                    End If

                    retour.num_cont = contBranch

                    ' With the normal, the start branch lists pBranch then pc, and the end branch
                    ' lists pc then pBranch. pc is left out when within 0.001 of pBranch so no
                    ' zero-length piece is added.
                    If u = 1 Then
                        'Pour le début du branchement l'angle positive, il faut prendre en compte le point de 
                        'segment libre comme morceau du branchement
                        If dep Then
                            'Si l'angle positif, 

                            'Ajout du point du segment libre
                            retour.point.Add(pBranch)

                            If Math.Sqrt((pBranch.X - pc.X) ^ 2 + (pBranch.Y - pc.Y) ^ 2) > 0.001 Then
                                'Ajout de la racine du branchement 
                                retour.point.Add(pc)
                            End If
                        Else
                            'Sinon,
                            If Math.Sqrt((pBranch.X - pc.X) ^ 2 + (pBranch.Y - pc.Y) ^ 2) > 0.001 Then
                                'Ajout de la racine du branchement 
                                retour.point.Add(pc)
                            End If
                            'Comme dans les autres cas 
                            retour.point.Add(pBranch)
                        End If
                    Else
                        'Ajout du point du segment libre
                        retour.point.Add(pBranch)
                    End If
                    retour.valid = True

                End If
            ElseIf (dep And exter And contBranch = 0) Or (dep And exter And contBranch > 0) _
            Or (Not dep And Not exter And contBranch = 0) Or (Not dep And Not exter And contBranch > 0) Then

                boucl_2 = 0

                'On récupere la distance entre pc et pd(Distance du segment du branchement)
                dist_seg_cont = distancePoint(pc, pd)

                'Boucle pour inserer les branchements, et tester de proche en proche les segments 
                'adjacents jusqu'à ce que on trouve le branchement valide
                Do
                    pca = New STR_Point
                    pda = New STR_Point

                    dist_ptA_ptB = 0
                    dist_fin_ptB_deb_ptA = 0
                    dist_fin_ptA_deb_ptB = 0


                    'Récuperer les points des segments adjacents de plus en plus éloigné du segment de branchement
                    Do

                        ' A backward step below 0 wraps to nbnodes - 1 through numSegReel(True,
                        ' ...).
                        compt_seg_av = compt_seg_av - 1
                        compt_seg_ap = compt_seg_ap - 1

                        compt_seg_av = numSegReel(True, compt_seg_av, contFunc.nodes.nbnodes)
                        compt_seg_ap = numSegReel(True, compt_seg_ap, contFunc.nodes.nbnodes)

                        bordLibr = isBordLibre(contFunc, compt_seg_av, compt_seg_ap)


                        ' Count boucl pour le contour prise d'une forme positif (sens trigonométrique)
                        boucl_2 += 1
                    Loop While bordLibr


                    pa.X = contFunc.nodes.x(compt_seg_av)
                    pa.Y = contFunc.nodes.y(compt_seg_av)
                    pb.X = contFunc.nodes.x(compt_seg_ap)
                    pb.Y = contFunc.nodes.y(compt_seg_ap)

                    If u = 0 Then
                        angle = angleIntersecNorm(pa, pb, pc, pd)

                        If Math.Abs(angle) < 10 Or _
                           Math.Abs(angle - 180) < 10 Or _
                           Math.Abs(angle - 360) < 10 Then

                            pc = pcNorm
                            pd = pdNorm

                            u = 1
                        End If
                    End If

                    ' These are the nodes before pa and pb; index -1 becomes nbnodes - 1.
                    pca.X = contFunc.nodes.x(numSegReel(True, compt_seg_av - 1, contFunc.nodes.nbnodes))
                    pca.Y = contFunc.nodes.y(numSegReel(True, compt_seg_av - 1, contFunc.nodes.nbnodes))
                    pda.X = contFunc.nodes.x(numSegReel(True, compt_seg_ap - 1, contFunc.nodes.nbnodes))
                    pda.Y = contFunc.nodes.y(numSegReel(True, compt_seg_ap - 1, contFunc.nodes.nbnodes))

                    'La distance entre pca et pda
                    dist_fin_ptB_deb_ptA = distancePoint(pca, pda)
                    'La distance entre pa et pb
                    dist_ptA_ptB = distancePoint(pa, pb)

                    If compt_seg_av < compt_seg_ap Then
                        If compt_seg_ap = contFunc.nodes.nbnodes - 1 And compt_seg_av = 0 Then
                            intersection(pb, pa, pc, pd, dis_rel, ful_dis_rel, att_ful_dis_rel, pBranch)
                            dist_fin_ptA_deb_ptB = distancePoint(pa, pBranch)
                        Else
                            intersection(pa, pb, pc, pd, dis_rel, ful_dis_rel, att_ful_dis_rel, pBranch)
                            dist_fin_ptA_deb_ptB = distancePoint(pb, pBranch)
                        End If
                    Else
                        If compt_seg_av = contFunc.nodes.nbnodes - 1 And compt_seg_ap = 0 Then
                            intersection(pa, pb, pc, pd, dis_rel, ful_dis_rel, att_ful_dis_rel, pBranch)
                            dist_fin_ptA_deb_ptB = distancePoint(pa, pBranch)
                        Else
                            intersection(pb, pa, pc, pd, dis_rel, ful_dis_rel, att_ful_dis_rel, pBranch)
                            dist_fin_ptA_deb_ptB = distancePoint(pb, pBranch)
                        End If
                    End If

                    ' Same stop rules as the forward search, except that a negative dis_rel moves
                    ' on.
                    If boucl_2 > contFunc.nodes.nbnodes Then
                        figIntls = True
                    ElseIf u = 1 Then
                        figIntls = True
                    ElseIf dis_rel < 0 Then
                        figIntls = False
                    Else
                        figIntls = True
                    End If
                Loop While figIntls <> True

                ' Ending back on the start index means no other segment was found.
                If compt_seg_av = comptSegAv Then
                    Throw New Exception("Branchement n'a pas été trouvé !")
                End If

                If att_ful_dis_rel And (u = 1 Or (Math.Abs(dis_rel) < 10 And Math.Abs(ful_dis_rel) < 10)) Then

                    ' As in the forward search, the ±2 limit for an end branch and the ±0.5 limit
                    ' for a start branch apply only in pass 0.
                    If u = 0 And ((dep And ((ful_dis_rel > 0.5 Or ful_dis_rel < -0.5))) Or _
                       (Not dep And (ful_dis_rel > 2 Or ful_dis_rel < -2))) Then
                        GoTo ligneSuivi
                    End If

                    retour.dist_relAjou = ful_dis_rel
                    retour.dist_relBase = dis_rel

                    If compt_seg_av < compt_seg_ap Then
                        If compt_seg_ap = contFunc.nodes.nbnodes - 1 And compt_seg_av = 0 Then
                            retour.num_seg = compt_seg_ap
                        Else
                            retour.num_seg = compt_seg_av
                        End If
                    Else
                        If compt_seg_av = contFunc.nodes.nbnodes - 1 And compt_seg_ap = 0 Then
                            retour.num_seg = compt_seg_av
                        Else
                            retour.num_seg = compt_seg_ap
                        End If
                    End If

                    retour.num_cont = contBranch

                    ' Here the end branch always keeps pc and drops pBranch when it lies within
                    ' 0.001 of pc.
                    If u = 1 Then
                        'Pour le début du branchement l'angle positive, il faut prendre en compte le point de 
                        'segment libre comme morceau du branchement
                        If dep Then
                            'Si l'angle positif, 

                            'Ajout du point du segment libre
                            retour.point.Add(pBranch)

                            If Math.Sqrt((pBranch.X - pc.X) ^ 2 + (pBranch.Y - pc.Y) ^ 2) > 0.001 Then
                                'Ajout de la racine du branchement 
                                retour.point.Add(pc)
                            Else

                            End If
                        Else
                            'Sinon,
                            'Ajout de la racine du branchement 
                            retour.point.Add(pc)

                            If Math.Sqrt((pBranch.X - pc.X) ^ 2 + (pBranch.Y - pc.Y) ^ 2) > 0.001 Then
                                'Comme dans les autres cas 
                                retour.point.Add(pBranch)
                            Else

                            End If
                        End If
                    Else
                        'Ajout du point du segment libre
                        retour.point.Add(pBranch)
                    End If

                    retour.valid = True
                End If
                compt_seg_av = comptSegAv
                compt_seg_ap = comptSegAp
            End If
ligneSuivi:
            If retour.valid And u = 1 Then
                intersection(pa, pb, pc_1, pd_1, dis_rel, ful_dis_rel, att_ful_dis_rel, pBranch)

                If ((ful_dis_rel <= 1 And ful_dis_rel >= 0) Or (dep And ful_dis_rel > 1) Or (Not dep And ful_dis_rel < 0)) _
                   And att_ful_dis_rel Then

                Else
                    Exit For
                End If
            End If
            If retour.valid Then
                Exit For
            End If
        Next

        'Erreur
        If retour.point.Count = 0 Then
            Throw New Exception("Branchement n'a pas été trouvé !")
        End If

        'Résultat
        Return retour
    End Function

    'Description : Calcul de la distance entre deux points 
    'Entrée : pA,pB
    'Sortie : /
    Private Function distancePoint(ByVal pA As STR_Point, _
                                   ByVal pB As STR_Point _
                                   ) As Double
        Return Math.Sqrt(((pA.X - pB.X) ^ 2) + ((pA.Y - pB.Y) ^ 2))
    End Function

    'Description : Test si la lignes moyenne forme une section fermée
    'Entrée : sectionTemp
    'Sortie : /
    Private Function testSectFermee(ByVal sectionTemp As STR_SSection) As Boolean
        ' The section counts as closed when the last mid-line's point_B lies within 1/10000 of the
        ' larger bounding-box side from the first point_A. Only point_A values shape the box. For
        ' example, a box 200 by 50 gives tolerance 200, so the gap must be under 0.02. At least
        ' one segment is needed, and a single segment gives a zero box and always False.
        Dim tolerance As Single
        Dim distFinA_DebA As Double
        Dim nbSeg As Integer = sectionTemp.ensemble_seg.Count - 1

        Dim xMin As Single = 1.0E+9F
        Dim xMax As Single = -1.0E+9F

        Dim yMin As Single = 1.0E+9F
        Dim yMax As Single = -1.0E+9F

        For i As Integer = 0 To nbSeg
            If sectionTemp.ensemble_seg(i).ligneMoy.point_A.X < xMin Then
                xMin = sectionTemp.ensemble_seg(i).ligneMoy.point_A.X
            End If
            If sectionTemp.ensemble_seg(i).ligneMoy.point_A.Y < yMin Then
                yMin = sectionTemp.ensemble_seg(i).ligneMoy.point_A.Y
            End If
            If sectionTemp.ensemble_seg(i).ligneMoy.point_A.X > xMax Then
                xMax = sectionTemp.ensemble_seg(i).ligneMoy.point_A.X
            End If
            If sectionTemp.ensemble_seg(i).ligneMoy.point_A.Y > yMax Then
                yMax = sectionTemp.ensemble_seg(i).ligneMoy.point_A.Y
            End If
        Next

        tolerance = Math.Max((xMax - xMin), (yMax - yMin))

        distFinA_DebA = distancePoint(sectionTemp.ensemble_seg(nbSeg).ligneMoy.point_B, _
                                      sectionTemp.ensemble_seg(0).ligneMoy.point_A)

        If distFinA_DebA < tolerance / 10000 Then
            Return True
        Else
            Return False
        End If

    End Function

    'Description : Test si deux lignes moyennes sont parallèles
    'Entrée : dir1, dir2
    'Sortie : /
    Private Function isParallel(ByVal dir1 As Double, ByVal dir2 As Double, ByVal tolerance1 As Double, ByVal tolerance2 As Integer) As Boolean
        ' Each direction in degrees is folded into 0 to 180: values below 180 are kept, 180 to
        ' under 360 lose 180, and exactly 360 becomes 0. Any other value above 360 stays 0. The
        ' lines are parallel when the difference, or the difference less 180, divided by
        ' tolerance1 rounds to 0 at tolerance2 decimals. For example, 10 and 190.3 differ by -0.3,
        ' which rounds to 0 with tolerance1 = 1 and tolerance2 = 0, so the result is True.
        Dim dif As Double
        Dim dire1 As Double = 0
        Dim dire2 As Double = 0

        If dir1 < 180 Then
            dire1 = dir1 - 0
        ElseIf dir1 < 360 Then
            dire1 = dir1 - 180
        ElseIf dir1 = 360 Then
            dire1 = dir1 - 360
        End If
        If dir2 < 180 Then
            dire2 = dir2 - 0
        ElseIf dir2 < 360 Then
            dire2 = dir2 - 180
        ElseIf dir2 = 360 Then
            dire2 = dir2 - 360
        End If

        dif = dire1 - dire2

        If Math.Round(Math.Abs(dif / tolerance1), tolerance2) = 0 Or _
           Math.Round(Math.Abs((dif - 180) / tolerance1), tolerance2) = 0 Or _
           Math.Round(Math.Abs((dif - 360) / tolerance1), tolerance2) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region
End Class
End Namespace
