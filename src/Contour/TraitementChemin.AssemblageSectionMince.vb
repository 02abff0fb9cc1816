' Merges a list of thin-wall sections into one section. The first section is the accumulator, and
' each later one is joined to it according to its kind: closed (section_fermee), closing
' (section_fermante, two paths) or open (one path). For each joining path, branchementModif
' locates where its end segments meet a contour of the accumulated section. contourAssembleModif
' then splices the path into that contour, and createContourInterModif builds any extra contour.
' After every merge the contour list is reordered so the contour chosen by
' rechercheContExt_SectMince comes first, and the signed area of each contour is used to normalise
' its orientation.
Imports SectionProperties

Namespace Contour
    Partial Public Class TraitementChemin
#Region "IntersectionSectionMincePosStrSSect"
#End Region
        ''' <summary>
        ''' Assemblage entre différents sections minces, 
        ''' 1 path = 1 STR_SSection
        ''' </summary>
        ''' <param name="listSectionAssemb"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function nouvAssemblerSsection(ByVal listSectionAssemb As List(Of STR_SSection)) As STR_SSection
            ' branch1 and branch2 hold where the start and end segments of an open or closed path
            ' meet the accumulated section; num_cont, num_seg, point(0) and valid are read from
            ' them.
            Dim branch1, branch2 As STR_Branchement
            Dim longConNum21, longConNum22 As Double

            Dim tailleEpTol, aireSeg As Double
            tailleEpTol = 0
            aireSeg = 0
            Dim realDis As Boolean = False

            Dim i As Integer = 0
            Dim j As Integer = 0
            Dim k As Integer = 0
            ' The first element is mutated and returned as the result, so the list must not be
            ' empty (List.Item(0) throws otherwise). With a single element the loop does not run
            ' and that element is returned as is.
            Dim section As STR_SSection = listSectionAssemb.Item(0)
            Dim sectionFinale As STR_SSection = section

            Dim nodeConSeg1, prevNodeConSeg1, nextNodeConSeg2 As STR_Point

            nodeConSeg1 = New STR_Point
            prevNodeConSeg1 = New STR_Point
            nextNodeConSeg2 = New STR_Point

            branch1 = New STR_Branchement
            branch1.point = New List(Of STR_Point)
            branch2 = New STR_Branchement
            branch2.point = New List(Of STR_Point)

            ' variable utilisee pour connexion
            Dim MontListe(1) As List(Of Double)
            MontListe(0) = New List(Of Double)
            MontListe(1) = New List(Of Double)

            Dim contouBranch As New STR_CONTOUR
            Dim l As Integer
            ' Starts at 1 because element 0 is the accumulator; the merges are sequential, so each
            ' later section is joined to the result of all previous merges.
            For j = 1 To listSectionAssemb.Count - 1

                Dim sectionFermanteconnecte As Boolean
                Dim sectionFermanteconnecte2 As Boolean
                Dim fermeConnecte As Boolean
                Dim fermeConnecte2 As Boolean
                Dim branchemFermConnect As Boolean


                ' A closed section is tested first, so a section flagged both closed and closing
                ' is handled here. It must have cont(0) with at least two nodes and a cont(1).
                If listSectionAssemb.Item(j).section_fermee = True Then

                    ' The start connection uses the first segment of cont(0), node 0 to node 1.
                    Dim nodeFermeconnect1 As New STR_Point
                    Dim nodeFermeconnect2 As New STR_Point
                    ' premier cas , les deux contours sont fermés
                    ' contour fermé 2 noeuds de connexion sur le path le plus long
                    nodeFermeconnect1.X = listSectionAssemb.Item(j).cont(0).nodes.x(0)
                    nodeFermeconnect1.Y = listSectionAssemb.Item(j).cont(0).nodes.y(0)
                    nodeFermeconnect2.X = listSectionAssemb.Item(j).cont(0).nodes.x(1)
                    nodeFermeconnect2.Y = listSectionAssemb.Item(j).cont(0).nodes.y(1)

                    ' In every call here the first flag is True for a segment taken at the start
                    ' of the path and False at its end. The second flag is True for cont(0) and
                    ' False for cont(1).
                    branch1 = branchementModif(section, nodeFermeconnect1, nodeFermeconnect2, _
                                               listSectionAssemb.Item(j), True, True)
                    ' The end connection uses the closing segment of the closed path, from its
                    ' last node back to node 0. For example, with nbnodes = 5 this is node 4 to
                    ' node 0.
                    nodeFermeconnect1.X = listSectionAssemb.Item(j).cont(0).nodes.x(listSectionAssemb.Item(j).cont(0).nodes.nbnodes - 1)
                    nodeFermeconnect1.Y = listSectionAssemb.Item(j).cont(0).nodes.y(listSectionAssemb.Item(j).cont(0).nodes.nbnodes - 1)
                    nodeFermeconnect2.X = listSectionAssemb.Item(j).cont(0).nodes.x(0)
                    nodeFermeconnect2.Y = listSectionAssemb.Item(j).cont(0).nodes.y(0)
                    branch2 = branchementModif(section, nodeFermeconnect1, nodeFermeconnect2, _
                                               listSectionAssemb.Item(j), False, True)

                    ' cas particulier , normalement il n'y a jamais deux branchements avec le même contour ( a vérfier car 
                    ' peut arriver quand deux ouvertures sont connectés)
                    ' limitation de branchement ( branchement dans le même contour)
                    If branch2.num_cont <> branch1.num_cont Then
                        ' Both ends of the path must hit the same section contour, because
                        ' contourAssembleModif splices into a single contour. The error text
                        ' carries the value returned by recherchInvalBranch.
                        l = recherchInvalBranch(j, True)
                        Throw New Exception("Branchement n'a pas été trouvé(action " & l & ") !")
                    End If
                    ' If both connections fall on the same point, no stretch of contour lies
                    ' between them to splice into, so the merge is rejected.
                    If branch1.point(0).X = branch2.point(0).X And branch1.point(0).Y = branch2.point(0).Y Then
                        l = recherchInvalBranch(j, True)
                        Throw New Exception("Branchement n'a pas été trouvé(action " & l & ") !")
                    End If

                    ' The spliced contour is built from section.cont(branch1.num_cont) before that
                    ' slot is overwritten on the next line.
                    contouBranch = Me.contourAssembleModif(branch1, branch2, section.cont(branch1.num_cont), _
                                                           listSectionAssemb(j).cont(0), listSectionAssemb.Item(j).section_fermee, listSectionAssemb(j).section_fermante, True)
                    section.cont(branch1.num_cont) = contouBranch
                    ' The closed section's second contour is appended unchanged as an additional
                    ' contour of the result.
                    section.cont.Add(listSectionAssemb(j).cont(1))
                ElseIf listSectionAssemb.Item(j).section_fermante = True Then
                    ' cas ou la deuxieme section est fermante
                    Dim nodeBranchcontSup1 As New STR_Point
                    Dim nodeBranchcontSup2 As New STR_Point
                    Dim branch1contSup As New STR_Branchement
                    branch1contSup.point = New List(Of STR_Point)
                    Dim branch2contSup As New STR_Branchement
                    branch2contSup.point = New List(Of STR_Point)
                    Dim branch1contInf As New STR_Branchement
                    branch1contInf.point = New List(Of STR_Point)
                    Dim branch2contInf As New STR_Branchement
                    branch2contInf.point = New List(Of STR_Point)
                    Dim sectionFerminteVertical As Boolean
                    Dim sectionFerminteHorizntal As Boolean
                    Dim nodeDerConSupCont As New STR_Point
                    Dim nodePremConInfCont As New STR_Point
                    Dim longPremChemsupCont, longPremcheminInfCont As Double
                    sectionFerminteVertical = False
                    sectionFerminteHorizntal = False

                    ' The end-to-end distance of cont(0), from node 0 to its last node, is used
                    ' below to classify the closing section.
                    nodeBranchcontSup1.X = listSectionAssemb.Item(j).cont(0).nodes.x(0)
                    nodeBranchcontSup1.Y = listSectionAssemb.Item(j).cont(0).nodes.y(0)
                    nodeBranchcontSup2.X = listSectionAssemb.Item(j).cont(0).nodes.x(listSectionAssemb.Item(j).cont(0).nodes.nbnodes - 1)
                    nodeBranchcontSup2.Y = listSectionAssemb.Item(j).cont(0).nodes.y(listSectionAssemb.Item(j).cont(0).nodes.nbnodes - 1)
                    ' cheminSup = la première section ce chemin a trois noeuds de connexion 
                    ' les noeuds de connexion << contSup1 , contInf1, contSup2 >>
                    longPremChemsupCont = distancePoint(nodeBranchcontSup1, nodeBranchcontSup2)
                    ' Same measurement on cont(1). Its first node is labelled as the last
                    ' connection of the upper path and its last node as the first of the lower
                    ' path.
                    nodeDerConSupCont.X = listSectionAssemb.Item(j).cont(1).nodes.x(0)
                    nodeDerConSupCont.Y = listSectionAssemb.Item(j).cont(1).nodes.y(0)
                    nodePremConInfCont.X = listSectionAssemb.Item(j).cont(1).nodes.x(listSectionAssemb.Item(j).cont(1).nodes.nbnodes - 1)
                    nodePremConInfCont.Y = listSectionAssemb.Item(j).cont(1).nodes.y(listSectionAssemb.Item(j).cont(1).nodes.nbnodes - 1)
                    longPremcheminInfCont = distancePoint(nodeDerConSupCont, nodePremConInfCont)

                    ' A strictly shorter chord on cont(0) marks the section horizontal, otherwise
                    ' vertical; equal lengths give vertical.
                    If longPremChemsupCont < longPremcheminInfCont Then
                        sectionFerminteVertical = False
                        sectionFerminteHorizntal = True
                    Else
                        sectionFerminteVertical = True
                        sectionFerminteHorizntal = False
                    End If
                    '                   branchement cheminsup
                    nodeBranchcontSup1.X = listSectionAssemb.Item(j).cont(0).nodes.x(0)
                    nodeBranchcontSup1.Y = listSectionAssemb.Item(j).cont(0).nodes.y(0)
                    nodeBranchcontSup2.X = listSectionAssemb.Item(j).cont(0).nodes.x(1)
                    nodeBranchcontSup2.Y = listSectionAssemb.Item(j).cont(0).nodes.y(1)
                    ' First of four connections: the first segment of cont(0).
                    branch1contSup = branchementModif(section, nodeBranchcontSup1, nodeBranchcontSup2, _
                                                      listSectionAssemb.Item(j), True, True)
                    'premier cas ou le branch1contSup.intersection est positif true
                    ' cas ou le premier noeud de connexion( du chemin sup) est situer sur le premier segment 
                    ' de la section considerée
                    nodeBranchcontSup1.X = listSectionAssemb.Item(j).cont(0).nodes.x(listSectionAssemb.Item(j).cont(0).nodes.nbnodes - 2)
                    nodeBranchcontSup1.Y = listSectionAssemb.Item(j).cont(0).nodes.y(listSectionAssemb.Item(j).cont(0).nodes.nbnodes - 2)
                    nodeBranchcontSup2.X = listSectionAssemb.Item(j).cont(0).nodes.x(listSectionAssemb.Item(j).cont(0).nodes.nbnodes - 1)
                    nodeBranchcontSup2.Y = listSectionAssemb.Item(j).cont(0).nodes.y(listSectionAssemb.Item(j).cont(0).nodes.nbnodes - 1)

                    ' Second connection: the last segment of cont(0), nodes nbnodes-2 to
                    ' nbnodes-1, so cont(0) needs at least two nodes.
                    branch2contSup = branchementModif(section, nodeBranchcontSup1, nodeBranchcontSup2, _
                                                      listSectionAssemb.Item(j), False, True)

                    ' All four connections are compared with branch1contSup.num_cont, so both
                    ' paths of a closing section must land on one contour of the accumulated
                    ' section.
                    If branch2contSup.num_cont <> branch1contSup.num_cont Then
                        l = recherchInvalBranch(j, True)
                        Throw New Exception("Branchement n'a pas été trouvé(action " & l & ") !")
                    End If

                    '              branchment contInf 
                    ' le premier noeud de connexion du contour des catiridr
                    'branchement premier branchement pour contour2 
                    nodeBranchcontSup1.X = listSectionAssemb.Item(j).cont(1).nodes.x(0)
                    nodeBranchcontSup1.Y = listSectionAssemb.Item(j).cont(1).nodes.y(0)
                    nodeBranchcontSup2.X = listSectionAssemb.Item(j).cont(1).nodes.x(1)
                    nodeBranchcontSup2.Y = listSectionAssemb.Item(j).cont(1).nodes.y(1)
                    ' Third connection: the first segment of cont(1), passed with the cont(1) flag
                    ' False.
                    branch2contInf = branchementModif(section, nodeBranchcontSup1, nodeBranchcontSup2, _
                                                      listSectionAssemb.Item(j), True, False)
                    If branch2contInf.num_cont <> branch1contSup.num_cont Then
                        l = recherchInvalBranch(j, True)
                        Throw New Exception("Branchement n'a pas été trouvé(action " & l & ") !")
                    End If
                    ' Fourth connection: the last segment of cont(1).
                    nodeBranchcontSup1.X = listSectionAssemb.Item(j).cont(1).nodes.x(listSectionAssemb.Item(j).cont(1).nodes.nbnodes - 2)
                    nodeBranchcontSup1.Y = listSectionAssemb.Item(j).cont(1).nodes.y(listSectionAssemb.Item(j).cont(1).nodes.nbnodes - 2)
                    nodeBranchcontSup2.X = listSectionAssemb.Item(j).cont(1).nodes.x(listSectionAssemb.Item(j).cont(1).nodes.nbnodes - 1)
                    nodeBranchcontSup2.Y = listSectionAssemb.Item(j).cont(1).nodes.y(listSectionAssemb.Item(j).cont(1).nodes.nbnodes - 1)

                    branch1contInf = branchementModif(section, nodeBranchcontSup1, nodeBranchcontSup2, _
                                                      listSectionAssemb.Item(j), False, False)

                    If branch1contInf.num_cont <> branch1contSup.num_cont Then
                        l = recherchInvalBranch(j, True)
                        Throw New Exception("Branchement n'a pas été trouvé(action " & l & ") !")
                    End If
                    'cheminSup et cheminInf sont connectés aux mêmes contour 
                    ' dans ce cas , at cas trois path sont connectés on va choisir les contour de gauche ( ou de haut )
                    ' pour les connecter entre eux

                    If branch1contInf.valid = False And branch2contSup.valid = False And branch2contInf.valid = False And branch1contSup.valid = False Then
                        ' Reached only when none of the four connections is valid. If at least one
                        ' is valid, processing continues.
                        l = recherchInvalBranch(j, True)
                        Throw New Exception("Branchement n'a pas été trouvé(action " & l & ") !")

                    End If

                    ' verifier existance de branchement ( les branchement peuvent exister et ne sont  pas valides ( si 
                    ' angle d'intersection trop faible entre branchement)
                    branchemFermConnect = premBranch(branch1contSup, branch2contSup)
                    ' The ordering result from premBranch is combined pairwise: (branch1contSup,
                    ' branch2contInf) when the cont(0) pair tests True, else (branch2contSup,
                    ' branch1contInf).
                    If branchemFermConnect = True Then
                        branchemFermConnect = premBranch(branch1contSup, branch2contInf)
                    Else
                        ' le premier noeud de la section fermante est connecté avec un chemin 
                        ' le deuxième noeud de la section fermante est connecté avec l'autre chemin
                        branchemFermConnect = premBranch(branch2contSup, branch1contInf)
                    End If

                    ' recuparation longueur chemin la section fermante1 , section fermante 2
                    sectionFermanteconnecte = premBranch(branch1contSup, branch2contSup)
                    ' sectionFermanteconnecte compares the cont(0) pair and
                    ' sectionFermanteconnecte2 the cont(1) pair. Whether they differ selects the
                    ' inner branch below.
                    sectionFermanteconnecte2 = premBranch(branch2contInf, branch1contInf)
                    fermeConnecte = premBranch(branch1contSup, branch2contInf)
                    fermeConnecte2 = premBranch(branch2contSup, branch1contInf)
                    ' Straight-line distance between the two connection points of cont(0). For
                    ' example, points (0,0) and (3,4) give 5.
                    longConNum21 = Math.Sqrt(Math.Pow((branch1contSup.point(0).X - branch2contSup.point(0).X), 2) + Math.Pow((branch1contSup.point(0).Y - branch2contSup.point(0).Y), 2))
                    ' Same distance for the two connection points of cont(1); the larger of the
                    ' two decides which path is spliced and which forms the new contour.
                    longConNum22 = Math.Sqrt(Math.Pow((branch2contInf.point(0).X - branch1contInf.point(0).X), 2) + Math.Pow((branch2contInf.point(0).Y - branch1contInf.point(0).Y), 2))
                    ' Coincident connection points on either path leave nothing between them, so
                    ' the merge is rejected. These two checks pass False to recherchInvalBranch,
                    ' unlike the others.
                    If branch2contInf.point(0).X = branch1contInf.point(0).X And _
                                   branch2contInf.point(0).Y = branch1contInf.point(0).Y Then
                        l = recherchInvalBranch(j, False)
                        Throw New Exception("Branchement n'a pas été trouvé(action " & l & ") !")
                    End If
                    If branch1contSup.point(0).X = branch2contSup.point(0).X And _
                        branch1contSup.point(0).Y = branch2contSup.point(0).Y Then
                        l = recherchInvalBranch(j, False)
                        Throw New Exception("Branchement n'a pas été trouvé(action " & l & ") !")
                    End If
                    ' comparaison entre les deux longueur de deux chemin 
                    'comparaison soit on crée un contour sur le chemin Inferieure ou superieur 
                    If longConNum21 > longConNum22 Then
                        ' creation d'un contour 
                        Dim contIntermin As New STR_CONTOUR
                        ' section fermante connectée aux mêmes chemin 
                        If sectionFermanteconnecte <> sectionFermanteconnecte2 Then
                            ' Here the cont(0) connections are farther apart than the cont(1) ones
                            ' (strictly), so cont(0) is spliced into the existing contour and
                            ' cont(1) yields a new intermediate contour.
                            contouBranch = Me.contourAssembleModif(branch1contSup, branch2contSup, _
                                        section.cont(branch1contSup.num_cont), listSectionAssemb.Item(j).cont(0), listSectionAssemb.Item(j).section_fermee, listSectionAssemb.Item(j).section_fermante, True)
                            ' Both calls read section.cont at the shared contour index before it
                            ' is replaced below, so the intermediate contour is cut from the
                            ' contour as it stood before this merge.
                            If branch2contInf.num_seg > branch1contInf.num_seg Then
                                contIntermin = Me.createContourInterModif(branch2contInf, branch1contInf, section.cont(branch2contInf.num_cont), _
                                                                         listSectionAssemb.Item(j).cont(1), False, False)
                            Else
                                contIntermin = Me.createContourInterModif(branch2contInf, branch1contInf, section.cont(branch2contInf.num_cont), _
                                                                         listSectionAssemb.Item(j).cont(1), False, False)
                            End If
                        Else
                            contouBranch = Me.contourAssembleModif(branch1contSup, branch2contSup, _
                                        section.cont(branch1contSup.num_cont), listSectionAssemb.Item(j).cont(0), listSectionAssemb.Item(j).section_fermee, listSectionAssemb.Item(j).section_fermante, True)

                            contIntermin = Me.createContourInterModif(branch2contInf, branch1contInf, section.cont(branch2contInf.num_cont), _
                                                                         listSectionAssemb.Item(j).cont(1), False, False)

                        End If
                        ' l is reused here as a contour index; all four connections were checked
                        ' to share this num_cont.
                        l = branch1contSup.num_cont
                        section.cont(l) = contouBranch
                        ' The intermediate contour is appended after the existing ones; the
                        ' reordering at the end of the loop then puts the chosen contour first.
                        section.cont.Add(contIntermin)
                    Else
                        ' creation d'un contou si chemin chemin 2 est le plus petit
                        ' création de CONTOIR 
                        Dim contIntermin As New STR_CONTOUR
                        ' section fermante connectée aux mêmes chemin 
                        If sectionFermanteconnecte <> sectionFermanteconnecte2 Then
                            ' section fermante connectée aux mêmes chemin 
                            contouBranch = Me.contourAssembleModif(branch2contInf, branch1contInf, _
                                        section.cont(branch2contInf.num_cont), listSectionAssemb.Item(j).cont(1), False, listSectionAssemb.Item(j).section_fermante, False)
                            ' Reached on a tie or when cont(1) spans farther. Roles are swapped:
                            ' cont(1) is spliced into the contour and the intermediate contour is
                            ' made from cont(0).
                            If branch1contSup.num_seg > branch2contSup.num_seg Then
                                contIntermin = Me.createContourInterModif(branch1contSup, branch2contSup, section.cont(branch1contSup.num_cont), _
                                                                         listSectionAssemb.Item(j).cont(0), True, True)
                            Else
                                contIntermin = Me.createContourInterModif(branch1contSup, branch2contSup, section.cont(branch1contSup.num_cont), _
                                                                         listSectionAssemb.Item(j).cont(0), True, True)
                            End If
                        Else
                            contouBranch = Me.contourAssembleModif(branch2contInf, branch1contInf, _
                                        section.cont(branch2contInf.num_cont), listSectionAssemb.Item(j).cont(1), False, listSectionAssemb.Item(j).section_fermante, False)
                            contIntermin = Me.createContourInterModif(branch1contSup, branch2contSup, section.cont(branch1contSup.num_cont), _
                                                                         listSectionAssemb.Item(j).cont(0), True, True)
                        End If
                        ' The slot is written only after both contours are built, for the same
                        ' reason as in the other branch.
                        l = branch2contInf.num_cont
                        section.cont(l) = contouBranch
                        section.cont.Add(contIntermin)

                    End If
                    'creation d'un contour avec contInf et contSup 

                    branch1contSup = New STR_Branchement
                    ' The four connections are reset to fresh objects with empty point lists so
                    ' nothing carries over to the next section.
                    branch1contSup.point = New List(Of STR_Point)
                    branch2contInf = New STR_Branchement
                    branch2contInf.point = New List(Of STR_Point)
                    branch2contSup = New STR_Branchement
                    branch2contSup.point = New List(Of STR_Point)
                    branch1contInf = New STR_Branchement
                    branch1contInf.point = New List(Of STR_Point)

                Else
                    ' Open section with a single path: only cont(0) is used, and no contour is
                    ' added to the result.
                    If listSectionAssemb.Item(j).section_fermante = False And listSectionAssemb.Item(j).section_fermee = False Then
                        Dim nodesCheminSup As New STR_Point
                        Dim nodesCheminInf As New STR_Point
                        ' cas d'un contour ouvert 
                        'branchment  sur le premier element et sur le  deuxieme element 
                        'dans les cas d'une section ouverte qui a un seul contour  
                        nodesCheminSup.X = listSectionAssemb.Item(j).cont(0).nodes.x(0)
                        nodesCheminSup.Y = listSectionAssemb.Item(j).cont(0).nodes.y(0)
                        nodesCheminInf.X = listSectionAssemb.Item(j).cont(0).nodes.x(1)
                        nodesCheminInf.Y = listSectionAssemb.Item(j).cont(0).nodes.y(1)

                        ' The start connection uses the first segment of cont(0).
                        branch1 = branchementModif(section, nodesCheminSup, nodesCheminInf, _
                                                    listSectionAssemb.Item(j), True, True)
                        nodesCheminSup.X = listSectionAssemb.Item(j).cont(0).nodes.x(listSectionAssemb.Item(j).cont(0).nodes.nbnodes - 2)
                        nodesCheminSup.Y = listSectionAssemb.Item(j).cont(0).nodes.y(listSectionAssemb.Item(j).cont(0).nodes.nbnodes - 2)
                        nodesCheminInf.X = listSectionAssemb.Item(j).cont(0).nodes.x(listSectionAssemb.Item(j).cont(0).nodes.nbnodes - 1)
                        nodesCheminInf.Y = listSectionAssemb.Item(j).cont(0).nodes.y(listSectionAssemb.Item(j).cont(0).nodes.nbnodes - 1)

                        ' The end connection uses the last segment of cont(0), so the path needs
                        ' at least two nodes.
                        branch2 = branchementModif(section, nodesCheminSup, nodesCheminInf, _
                                                    listSectionAssemb.Item(j), False, True)

                        If branch2.valid = False And branch1.valid = False Then
                            ' verifiaction d'angle de connexion 
                        End If

                        ' Connections on different contours are reported with a message about an
                        ' intersection angle that is too acute, without calling
                        ' recherchInvalBranch.
                        If branch2.num_cont <> branch1.num_cont Then
                            Throw New Exception("Branchement non valide (angle d'intersection est trop aigu)")
                        End If
                        ' Coincident connection points leave nothing to splice between them, so
                        ' the merge is rejected.
                        If branch1.point(0).X = branch2.point(0).X And _
                            branch1.point(0).Y = branch2.point(0).Y Then
                            l = recherchInvalBranch(j, True)
                            Throw New Exception("Branchement n'a pas été trouvé(action " & l & ") !")
                        End If

                        ' variable permet permet de reordonner la section
                        Dim ordreBranch As Boolean
                        ' premBranch tells whether branch1 comes before branch2. The nested tests
                        ' single out the cases where the two connections sit on the first and last
                        ' segments of the contour.
                        ordreBranch = premBranch(branch1, branch2)
                        If ordreBranch = True Then
                            ' For example, with a contour of 8 segments and ordreBranch True,
                            ' num_seg 0 and 7 match this test; every arm passes the same arguments
                            ' to contourAssembleModif.
                            If branch1.num_seg = 0 And branch2.num_seg = section.cont(branch1.num_cont).segments.nbsegments - 1 Then
                                contouBranch = Me.contourAssembleModif(branch1, branch2, _
                                                 section.cont(branch1.num_cont), listSectionAssemb.Item(j).cont(0), listSectionAssemb.Item(j).section_fermee, listSectionAssemb.Item(j).section_fermante, True)
                            Else
                                contouBranch = Me.contourAssembleModif(branch1, branch2, _
                                                 section.cont(branch1.num_cont), listSectionAssemb.Item(j).cont(0), listSectionAssemb.Item(j).section_fermee, listSectionAssemb.Item(j).section_fermante, True)
                            End If
                        Else
                            If branch1.num_seg = section.cont(branch1.num_cont).segments.nbsegments - 1 And branch2.num_seg = 0 Then

                                contouBranch = Me.contourAssembleModif(branch1, branch2, _
                                                 section.cont(branch1.num_cont), listSectionAssemb.Item(j).cont(0), listSectionAssemb.Item(j).section_fermee, listSectionAssemb.Item(j).section_fermante, True)
                            Else
                                contouBranch = Me.contourAssembleModif(branch1, branch2, _
                                               section.cont(branch1.num_cont), listSectionAssemb.Item(j).cont(0), listSectionAssemb.Item(j).section_fermee, listSectionAssemb.Item(j).section_fermante, True)

                            End If

                        End If

                        ' The spliced contour replaces the one the path was joined to; the contour
                        ' count is unchanged.
                        section.cont(branch1.num_cont) = contouBranch
                    End If
                End If

                ' Reset so the next section's connections start from empty point lists.
                branch2 = New STR_Branchement
                branch2.point = New List(Of STR_Point)
                branch1 = New STR_Branchement
                branch1.point = New List(Of STR_Point)
                ' reordonanacement de contour 
                Dim rang As Integer
                ' rechercheContExt_SectMince returns the index of the contour to move to position
                ' 0. Insert first shifts the old entry to rang+1, which is then removed. For
                ' example, with rang = 2 and [A,B,C], the list goes to [C,A,B,C] and then [C,A,B].
                rang = rechercheContExt_SectMince(section)
                If rang <> 0 Then
                    section.cont.Insert(0, section.cont.Item(rang))
                    section.cont.RemoveAt(rang + 1)
                End If
                ' Orientation rule from the signed area from AireChemin: contour 0 is inverted
                ' when its area is negative, every other contour when its area is positive. A zero
                ' area is left as is. This runs after each merge, so the next section meets a
                ' normalised section.
                For i = 0 To section.cont.Count - 1

                    aireSeg = AireChemin(section.cont(i))

                    If i = 0 Then
                        If aireSeg < 0 Then
                            ' inverser receives the accumulator's section_fermee flag, not the
                            ' flag of the section just merged.
                            section.cont(i) = inverser(section.cont(i), section.section_fermee)
                        End If
                    Else
                        If aireSeg > 0 Then
                            section.cont(i) = inverser(section.cont(i), section.section_fermee)
                        End If
                    End If
                Next
            Next

            ' The returned value is the first list element with every later section merged into
            ' it, in list order.
            Return section
        End Function

    End Class
End Namespace
