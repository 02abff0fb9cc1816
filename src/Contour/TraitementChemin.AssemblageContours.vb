' Builds closed contours for an assembled section by chaining points in a fixed order. The order
' is the start branch points, then the interior nodes of the assembled piece, then the arrival
' branch points, then a walk over the base section's nodes back toward the start branch; the
' result is returned as an STR_CONTOUR. The ...Modif builders also collect STR_Bord index pairs
' for edges that isBordLibre reports, and write them into the first segment slots.
' createContourInter fills only node coordinates. AireChemin integrates a finished contour to get
' its signed area, and the two rechercheContExt functions pick the section or contour holding the
' node farthest along x. The shown functions take all input from their arguments and return new
' values rather than altering them.
Imports SectionProperties
Imports PropSection.Modele


Namespace Contour
Partial Public Class TraitementChemin

#Region "Fonctions principales"

    ''' <summary>
    ''' Returns a contour whose nodes are the chained points and whose first tableBord.Count
    ''' segments are the recorded edges. ext chooses a forward walk over the base nodes (numSegReel
    ''' with False) or a backward walk (numSegReel with True). cont_ferm adds the last node of the
    ''' assembled piece, which the interior loop leaves out.
    ''' </summary>
    Private Function contourAssembleModif(ByVal branchDep As STR_Branchement, ByVal branchArr As STR_Branchement, ByVal sectionBase As STR_CONTOUR, ByVal sectionAssembl As STR_CONTOUR, ByVal cont_ferm As Boolean, ByVal cont_ferma As Boolean, ByVal ext As Boolean) As STR_CONTOUR
        'Cette fonction permet de construire les contours de la section assemblée suivant un chemin. 
        ' Si le contour à construire est un contour extérieur (boucle extérieure), le principe est de : 
        '- Créer le contour correspondant au contour créer par le premier branchement. 
        '- Rechercher s’il existe une intention entre les branchements.
        '- Créer un contour par type d’intersection rencontrée.
        Dim prem As Boolean = False
        ' Holds the latest isBordLibre answer, which decides whether an STR_Bord is recorded.
        Dim Trouve As Boolean
        Dim i As Integer
        ' Each entry holds two indexes into tableau_Points_Contour, the start and end point of an
        ' edge that ends up in the segments arrays.
        Dim tableBord As List(Of STR_Bord)
        Dim tableau_Points_Contour As New List(Of STR_Point)

        Dim pointTempo As New STR_Point
        Dim pointWork As New STR_Point
        Dim pointTempo3 As New STR_Point
        Dim section As New STR_CONTOUR
        tableBord = New List(Of STR_Bord)

        Trouve = False
        prem = premBranch(branchDep, branchArr)
        Dim numSegArret_Base As Integer
        Dim num_SegRel As Integer
        If ext = True Then
            Dim num_SegDep As Integer
            'Le contour de la section assemblée correspond au décalage de point obtenu à partir des points de l'assemblage
            Dim Num_SegArret_Base As Integer
            ' Start branch points go first, so index 0 is the first start point; the closing edge
            ' built after the base walk points back to it.
            For i = 0 To branchDep.point.Count - 1
                tableau_Points_Contour.Add(branchDep.point(i))

            Next
            ' With exactly two start points, the edge between indexes 0 and 1 is recorded without
            ' asking isBordLibre.
            If branchDep.point.Count = 2 Then
                Dim bord As New STR_Bord
                bord.numPA = 0
                bord.numPB = 1
                tableBord.Add(bord)
            End If
            ' Only nodes 1 to nbnodes-2 are taken here; the first node is never added, and the
            ' last node comes in only through cont_ferm.
            For i = 1 To sectionAssembl.nodes.nbnodes - 2
                pointTempo.X = sectionAssembl.nodes.x(i)
                pointTempo.Y = sectionAssembl.nodes.y(i)
                ' Nodes within 0.001 of the last added point are dropped together with their edge
                ' test; e.g. last point (10, 0) and node (10, 0.0005) give distance 0.0005, so the
                ' node is skipped.
                If distancePoint(pointTempo, tableau_Points_Contour(tableau_Points_Contour.Count - 1)) > 0.001 Then
                    tableau_Points_Contour.Add(pointTempo)
                    Trouve = isBordLibre(sectionAssembl, i, i + 1)
                    If Trouve = True Then
                        Dim bord As New STR_Bord
                        ' The edge runs from the point just added (Count-1) to index Count, the
                        ' slot the next Add will fill.
                        bord.numPA = tableau_Points_Contour.Count - 1
                        bord.numPB = tableau_Points_Contour.Count
                        tableBord.Add(bord)
                    End If
                End If
            Next
            If cont_ferm = True Then
                ' After the For loop, i is one past its upper bound, i.e. nbnodes-1 whenever
                ' nbnodes is at least 2; with 5 nodes the loop covers 1 to 3 and this reads node
                ' 4. No distance check is made here.
                pointTempo.X = sectionAssembl.nodes.x(i)
                pointTempo.Y = sectionAssembl.nodes.y(i)
                tableau_Points_Contour.Add(pointTempo)
            End If
            For i = 0 To branchArr.point.Count - 1
                tableau_Points_Contour.Add(branchArr.point(i))

            Next
            If branchArr.point.Count = 2 Then
                Dim bord As New STR_Bord
                ' With exactly two arrival points, the edge between those two points is recorded
                ' unconditionally.
                bord.numPA = tableau_Points_Contour.Count - 2
                bord.numPB = tableau_Points_Contour.Count - 1
                tableBord.Add(bord)
            End If
            numSegArret_Base = branchArr.num_seg
            ' Checks the base segment from the arrival branch's num_seg to the following node,
            ' wrapped by numSegReel; if isBordLibre accepts it, an edge from the last arrival
            ' point to the next added point is kept.
            Num_SegArret_Base = numSegReel(False, numSegArret_Base + 1, sectionBase.nodes.nbnodes)

            Trouve = isBordLibre(sectionBase, numSegArret_Base, Num_SegArret_Base)
            If Trouve = True Then
                Dim bord As New STR_Bord
                bord.numPA = tableau_Points_Contour.Count - 1
                bord.numPB = tableau_Points_Contour.Count
                tableBord.Add(bord)
            End If
            ' Start node of the forward base walk. Example with num_seg 4: dist_relBase -0.2
            ' starts at 4, while 0.5 or 1.3 start at 5.
            numSegArret_Base = branchArr.num_seg + 1
            If branchArr.dist_relBase < 0 Then
                numSegArret_Base = branchArr.num_seg
            Else
                If branchArr.dist_relBase >= 0 And branchArr.dist_relBase <= 1 Then
                    numSegArret_Base = branchArr.num_seg + 1
                End If
            End If
            num_SegDep = 0
            ' Stop node of the walk: num_seg itself when dist_relBase is at least 1, otherwise
            ' numSegReel(False, num_seg, ...).
            If branchDep.dist_relBase >= 1 Then
                num_SegDep = branchDep.num_seg
            Else
                num_SegDep = numSegReel(False, branchDep.num_seg, sectionBase.nodes.nbnodes)

            End If
            num_SegRel = 0
            Num_SegArret_Base = 0
            Dim trouve_section As Boolean = True
            ' The base walk is skipped only when the branches sit on neighbouring segments
            ' (num_seg differing by exactly 1) and both relative distances lie outside 0..1, e.g.
            ' num_seg 3 and 4 with 1.2 and -0.1.
            If Math.Abs(branchArr.num_seg - branchDep.num_seg) = 1 And (branchArr.dist_relBase < 0 Or branchArr.dist_relBase > 1) And (branchDep.dist_relBase < 0 Or branchDep.dist_relBase > 1) Then
                trouve_section = False
            End If
            If trouve_section = True Then
                ' Loop Until tests after the body, so at least one base node is examined and the
                ' stop node itself is handled. The loop ends only when numSegReel returns exactly
                ' num_SegDep.
                Do
                    num_SegRel = numSegReel(False, numSegArret_Base, sectionBase.nodes.nbnodes)
                    pointTempo.X = sectionBase.nodes.x(num_SegRel)
                    pointTempo.Y = sectionBase.nodes.y(num_SegRel)
                    ' A base node is added only when it is more than 0.001 from both the last
                    ' point and the first point, so the walk never repeats the contour's starting
                    ' point.
                    If distancePoint(pointTempo, tableau_Points_Contour(tableau_Points_Contour.Count - 1)) > 0.001 Then
                        If num_SegRel = num_SegDep - 1 Then
                            If distancePoint(pointTempo, tableau_Points_Contour(0)) > 0.001 Then
                                tableau_Points_Contour.Add(pointTempo)
                            End If

                        Else
                            If distancePoint(pointTempo, tableau_Points_Contour(0)) > 0.001 Then
                                tableau_Points_Contour.Add(pointTempo)
                            End If
                        End If
                        ' The edge test runs whenever the node differs from the last point, even
                        ' if it was dropped for matching the first point; the edge goes from the
                        ' current node to the next one in walk order.
                        Trouve = isBordLibre(sectionBase, num_SegRel, numSegReel(False, num_SegRel + 1, sectionBase.nodes.nbnodes))
                        If Trouve = True Then
                            Dim bord As New STR_Bord
                            bord.numPA = tableau_Points_Contour.Count - 1
                            bord.numPB = tableau_Points_Contour.Count
                            tableBord.Add(bord)
                        End If
                    End If
                    ' The raw index just grows; numSegReel maps it back into the base node range
                    ' on the next pass.
                    numSegArret_Base = numSegArret_Base + 1
                Loop Until num_SegRel = num_SegDep

            End If
            numSegArret_Base = branchDep.num_seg
            Num_SegArret_Base = numSegReel(False, numSegArret_Base + 1, sectionBase.nodes.nbnodes)

            ' Closing edge: if the base segment at the start branch's num_seg is accepted, the
            ' last point is joined back to index 0.
            Trouve = isBordLibre(sectionBase, numSegArret_Base, Num_SegArret_Base)
            If Trouve = True Then
                Dim bord As New STR_Bord
                bord.numPA = tableau_Points_Contour.Count - 1
                bord.numPB = 0
                tableBord.Add(bord)
            End If

            'Définition des coordonnées de la section assemblée
            section.nodes.nbnodes = tableau_Points_Contour.Count
            'Définition des segments de la section assemblée 
            section.segments.nbsegments = tableau_Points_Contour.Count
            ' All arrays are sized to the point count and nbsegments equals it, but only the first
            ' tableBord.Count segment slots are written; the rest keep their default 0 and False,
            ' as do all node onborder flags.
            ReDim section.nodes.onborder(tableau_Points_Contour.Count - 1)
            ReDim section.nodes.x(tableau_Points_Contour.Count - 1)
            ReDim section.nodes.y(tableau_Points_Contour.Count - 1)
            ReDim section.segments.onborder(tableau_Points_Contour.Count - 1)
            ReDim section.segments.endnode(tableau_Points_Contour.Count - 1)
            ReDim section.segments.startnode(tableau_Points_Contour.Count - 1)
            For i = 0 To tableau_Points_Contour.Count - 1
                section.nodes.x(i) = tableau_Points_Contour(i).X
                section.nodes.y(i) = tableau_Points_Contour(i).Y
            Next
            ' Needs tableBord.Count to be no larger than the point count, or the segment arrays
            ' are indexed out of range.
            For i = 0 To tableBord.Count - 1

                section.segments.onborder(i) = True
                section.segments.endnode(i) = tableBord(i).numPB
                section.segments.startnode(i) = tableBord(i).numPA
            Next
        Else
            Dim Num_SegArret_Base As Integer
            Dim num_SegDep As Integer
            Dim num_SegArret_Assembl As Integer
            'Le contour de la section assemblée correspond au décalage de point obtenu à partir des points de l'assemblage
            For i = 0 To branchDep.point.Count - 1
                tableau_Points_Contour.Add(branchDep.point(i))
            Next
            If branchDep.point.Count = 2 Then
                Dim bord As New STR_Bord
                bord.numPA = 0
                bord.numPB = 1
                tableBord.Add(bord)
            End If

            ' In this branch each kept edge runs from the previous point (Count-2) to the one just
            ' added (Count-1), one step earlier than in the ext branch.
            For i = 1 To sectionAssembl.nodes.nbnodes - 2
                pointTempo.X = sectionAssembl.nodes.x(i)
                pointTempo.Y = sectionAssembl.nodes.y(i)
                If distancePoint(pointTempo, tableau_Points_Contour(tableau_Points_Contour.Count - 1)) > 0.001 Then
                    tableau_Points_Contour.Add(pointTempo)
                    Trouve = isBordLibre(sectionAssembl, i, i + 1)
                    If Trouve = True Then
                        Dim bord As New STR_Bord
                        bord.numPA = tableau_Points_Contour.Count - 2
                        bord.numPB = tableau_Points_Contour.Count - 1
                        tableBord.Add(bord)
                    End If
                End If
            Next
            ' As in the ext branch, i here is nbnodes-1 after the loop, so the assembled piece's
            ' last node is appended unchecked.
            If cont_ferm = True Then
                pointTempo.X = sectionAssembl.nodes.x(i)
                pointTempo.Y = sectionAssembl.nodes.y(i)
                tableau_Points_Contour.Add(pointTempo)
            End If
            For i = 0 To branchArr.point.Count - 1
                tableau_Points_Contour.Add(branchArr.point(i))
            Next
            If branchArr.point.Count = 2 Then
                Dim bord As New STR_Bord
                ' The arrival edge goes from the last arrival point to the next point that will be
                ' added.
                bord.numPA = tableau_Points_Contour.Count - 1
                bord.numPB = tableau_Points_Contour.Count
                tableBord.Add(bord)
            End If

            'le cote de base est modifié s'il contient les deux bordsd`int
            Num_SegArret_Base = 0
            ' A negative dist_relBase starts on the node before num_seg. Example: with num_seg 4 the start is
            ' numSegReel(False, 5, ...) for 1.2, 4 for 0.5 and numSegReel(True, 3, ...) for -0.3.
            If branchArr.dist_relBase >= 1 Then
                Num_SegArret_Base = numSegReel(False, branchArr.num_seg + 1, sectionBase.nodes.nbnodes)
            ElseIf branchArr.dist_relBase >= 0 And branchArr.dist_relBase < 1 Then
                Num_SegArret_Base = branchArr.num_seg
            Else
                Num_SegArret_Base = numSegReel(True, branchArr.num_seg - 1, sectionBase.nodes.nbnodes)
            End If

            num_SegArret_Assembl = 0
            num_SegDep = 0
            ' Stop node of the backward walk. Example with num_seg 2: dist_relBase -0.1 or 0 stops
            ' at 2, while 0.4 stops at numSegReel(False, 3, ...).
            If branchDep.dist_relBase <= 0 Then
                num_SegDep = branchDep.num_seg
            Else
                num_SegDep = numSegReel(False, branchDep.num_seg + 1, sectionBase.nodes.nbnodes)
            End If
            Dim trouver_section As Boolean = True
            ' Unlike the ext branch, one relative distance outside 0..1 is enough: num_seg 3 and 4
            ' with 0.5 and 1.2 skips the walk here but not in the ext branch.
            If Math.Abs(branchArr.num_seg - branchDep.num_seg) = 1 And (branchArr.dist_relBase < 0 Or branchArr.dist_relBase > 1 Or branchDep.dist_relBase < 0 Or branchDep.dist_relBase > 1) Then
                trouver_section = False
            End If
            If trouver_section = True Then
                Do
                    ' numSegReel(True, ...) maps the decreasing raw index into the node range; the
                    ' raw index drops by one each pass.
                    num_SegArret_Assembl = numSegReel(True, Num_SegArret_Base, sectionBase.nodes.nbnodes)

                    pointTempo.X = sectionBase.nodes.x(num_SegArret_Assembl)
                    pointTempo.Y = sectionBase.nodes.y(num_SegArret_Assembl)
                    If distancePoint(pointTempo, tableau_Points_Contour(tableau_Points_Contour.Count - 1)) > 0.001 Then
                        If num_SegArret_Assembl = num_SegDep Then
                            If distancePoint(pointTempo, tableau_Points_Contour(0)) > 0.001 Then
                                tableau_Points_Contour.Add(pointTempo)
                            End If
                        Else
                            If distancePoint(pointTempo, tableau_Points_Contour(0)) > 0.001 Then
                                tableau_Points_Contour.Add(pointTempo)
                            End If
                        End If
                        ' The edge tested joins the current node and the one before it, the next
                        ' node in this descending walk.
                        Trouve = isBordLibre(sectionBase, num_SegArret_Assembl, numSegReel(True, num_SegArret_Assembl - 1, sectionBase.nodes.nbnodes))
                        If Trouve = True Then
                            Dim bord As New STR_Bord
                            bord.numPA = tableau_Points_Contour.Count - 1
                            bord.numPB = tableau_Points_Contour.Count
                            tableBord.Add(bord)
                        End If
                    End If
                    Num_SegArret_Base = Num_SegArret_Base - 1
                Loop Until num_SegArret_Assembl = num_SegDep

            End If

            'Définition des coordonnées de la section assemblée
            section.nodes.nbnodes = tableau_Points_Contour.Count
            'Définition des segments de la section assemblée 
            section.segments.nbsegments = tableau_Points_Contour.Count
            ReDim section.nodes.onborder(tableau_Points_Contour.Count - 1)
            ReDim section.nodes.x(tableau_Points_Contour.Count - 1)
            ReDim section.nodes.y(tableau_Points_Contour.Count - 1)
            ReDim section.segments.onborder(tableau_Points_Contour.Count - 1)
            ReDim section.segments.endnode(tableau_Points_Contour.Count - 1)
            ReDim section.segments.startnode(tableau_Points_Contour.Count - 1)
            For i = 0 To tableau_Points_Contour.Count - 1
                section.nodes.x(i) = tableau_Points_Contour(i).X
                section.nodes.y(i) = tableau_Points_Contour(i).Y
            Next
            For i = 0 To tableBord.Count - 1
                section.segments.onborder(i) = True
                section.segments.endnode(i) = tableBord(i).numPB
                section.segments.startnode(i) = tableBord(i).numPA
            Next
        End If
        Return section
    End Function


    ''' <summary>
    ''' Builds a contour with node coordinates only: segment arrays are sized but never filled,
    ''' near-duplicate points are kept, and base indexes are used without numSegReel, so they must
    ''' already lie within 0..nbnodes-1. premBranch decides which branch's points open the chain.
    ''' </summary>
    Private Function createContourInter(ByVal branchDep As STR_Branchement, ByVal branchArr As STR_Branchement, ByVal sectionBase As STR_CONTOUR, ByVal sectionAssembl As STR_CONTOUR, ByVal cont_ext As Boolean) As STR_CONTOUR
        'Cette Fonction crée le contour des sections interoculaires. 
        'Le principe est de prendre les points allant du premier branchement au deuxième branchement comme découpage de référence du second branchement 
        'et de prendre les points de l'assemblage entre les deux branchements.
        'Le principe est de créer un contour par intercolonnement. On prend comme découpage de référence le premièr branchement 
        'et on créer le contour jusqu'au deuxieme branchement.
        Dim prem As Boolean = False
        Dim i As Integer
        Dim tableauPoints As New List(Of STR_Point)
        Dim pointTempo As New STR_Point
        Dim pointWork As New STR_Point
        Dim pointWork2 As New STR_Point
        Dim num_Branch As Integer = 0
        Dim section As New STR_CONTOUR

        prem = premBranch(branchDep, branchArr)
        ' When premBranch is true the chain runs start points, assembled interior nodes, arrival
        ' points, then base nodes back down; otherwise it runs arrival points, base nodes up,
        ' start points, then assembled interior nodes.
        If prem = True Then

            For i = 0 To branchDep.point.Count - 1
                tableauPoints.Add(branchDep.point(i))

            Next
            For i = 1 To sectionAssembl.nodes.nbnodes - 2
                pointTempo.X = sectionAssembl.nodes.x(i)
                pointTempo.Y = sectionAssembl.nodes.y(i)
                tableauPoints.Add(pointTempo)
            Next

            For i = 0 To branchArr.point.Count - 1
                tableauPoints.Add(branchArr.point(i))
            Next
            ' Descends from the arrival segment to just after the start segment. With start
            ' num_seg 2 and arrival num_seg 5 it adds base nodes 5, 4 and 3; nothing is added if
            ' the arrival num_seg is not above the start num_seg.
            For i = branchArr.num_seg To branchDep.num_seg + 1 Step -1
                pointTempo.X = sectionBase.nodes.x(i)
                pointTempo.Y = sectionBase.nodes.y(i)
                tableauPoints.Add(pointTempo)
            Next
        Else

            For i = 0 To branchArr.point.Count - 1
                tableauPoints.Add(branchArr.point(i))

            Next
            ' Ascends from just after the arrival segment to the start segment. With arrival
            ' num_seg 1 and start num_seg 4 it adds nodes 2, 3 and 4.
            For i = branchArr.num_seg + 1 To branchDep.num_seg
                pointTempo.X = sectionBase.nodes.x(i)
                pointTempo.Y = sectionBase.nodes.y(i)
                tableauPoints.Add(pointTempo)
            Next
            For i = 0 To branchDep.point.Count - 1
                tableauPoints.Add(branchDep.point(i))
            Next

            For i = 1 To sectionAssembl.nodes.nbnodes - 2
                pointTempo.X = sectionAssembl.nodes.x(i)
                pointTempo.Y = sectionAssembl.nodes.y(i)
                tableauPoints.Add(pointTempo)
            Next
        End If
        'Définition des coordonnées de la section des boucles externes
        section.nodes.nbnodes = tableauPoints.Count
        'Définition des segments de la section des boucles externes 
        section.segments.nbsegments = tableauPoints.Count
        ' Segment arrays end up with default values; only nodes.x and nodes.y carry data.
        ReDim section.nodes.onborder(tableauPoints.Count - 1)
        ReDim section.nodes.x(tableauPoints.Count - 1)
        ReDim section.nodes.y(tableauPoints.Count - 1)
        ReDim section.segments.onborder(tableauPoints.Count - 1)
        ReDim section.segments.endnode(tableauPoints.Count - 1)
        ReDim section.segments.startnode(tableauPoints.Count - 1)
        For i = 0 To tableauPoints.Count - 1
            section.nodes.x(i) = tableauPoints(i).X
            section.nodes.y(i) = tableauPoints(i).Y
        Next
        Return section

    End Function

    ''' <summary>
    ''' Works like contourAssembleModif but adds every point without the 0.001 distance filter. It
    ''' also skips the base walk when both branches share the same num_seg. Segment arrays are sized
    ''' inside each branch and node arrays are filled afterwards for both.
    ''' </summary>
    Private Function createContourInterModif(ByVal branchDep As STR_Branchement, ByVal branchArr As STR_Branchement, ByVal sectionBase As STR_CONTOUR, ByVal sectionAssembl As STR_CONTOUR, ByVal cont_ext As Boolean, ByVal ext As Boolean) As STR_CONTOUR
        'Cette Fonction crée le contour des sections interoculaires. 
        'Le principe est de prendre les points allant du premier branchement au deuxième branchement comme découpage de référence du second branchement 
        'et de prendre les points de l'assemblage entre les deux branchements.
        'Le principe est de créer un contour par intercolonnement. On prend comme découpage de référence le premièr branchement 
        'et on créer le contour jusqu'au deuxieme branchement.
        Dim prem As Boolean = False
        Dim Trouve As Boolean
        Dim i As Integer
        Dim tableBord As List(Of STR_Bord)
        Dim tableau_Points_Contour As New List(Of STR_Point)

        Dim pointTempo As New STR_Point
        Dim pointWork As New STR_Point
        Dim pointTempo3 As New STR_Point
        i = 0
        Dim section As New STR_CONTOUR
        tableBord = New List(Of STR_Bord)

        Trouve = False
        prem = premBranch(branchDep, branchArr)
        Dim numSegArret_Base As Integer
        Dim num_SegRel As Integer
        If ext = True Then
            'Le contour de la section assemblée correspond au décalage de point obtenu à partir des points de l'assemblage
            For i = 0 To branchDep.point.Count - 1
                tableau_Points_Contour.Add(branchDep.point(i))

            Next
            ' Every interior node of the assembled piece is added, even one that coincides with
            ' the previous point.
            For i = 1 To sectionAssembl.nodes.nbnodes - 2
                pointTempo.X = sectionAssembl.nodes.x(i)
                pointTempo.Y = sectionAssembl.nodes.y(i)
                tableau_Points_Contour.Add(pointTempo)

                Trouve = isBordLibre(sectionAssembl, i, i + 1)
                If Trouve = True Then
                    Dim bord As New STR_Bord
                    bord.numPA = tableau_Points_Contour.Count - 1
                    bord.numPB = tableau_Points_Contour.Count
                    tableBord.Add(bord)
                End If
            Next

            For i = 0 To branchArr.point.Count - 1
                tableau_Points_Contour.Add(branchArr.point(i))

            Next
            If branchArr.point.Count = 2 Then
                Dim bord As New STR_Bord
                bord.numPA = tableau_Points_Contour.Count - 2
                bord.numPB = tableau_Points_Contour.Count - 1
                tableBord.Add(bord)
            End If
            ' The ext walk starts at the node after the arrival segment and moves forward. It
            ' stops on the raw branchDep.num_seg, so that value must be one numSegReel can return,
            ' or the loop never ends.
            numSegArret_Base = numSegReel(False, branchArr.num_seg + 1, sectionBase.nodes.nbnodes)

            num_SegRel = 0
            Dim trouve_section As Boolean = True
            ' Besides the neighbouring-segment rule, equal num_seg values (e.g. 3 and 3) also
            ' leave out the base walk.
            If Math.Abs(branchArr.num_seg - branchDep.num_seg) = 1 And (branchArr.dist_relBase < 0 Or branchArr.dist_relBase > 1) And (branchDep.dist_relBase < 0 Or branchDep.dist_relBase > 1) Then
                trouve_section = False
            Else
                If branchArr.num_seg - branchDep.num_seg = 0 Then
                    trouve_section = False
                End If
            End If
            If trouve_section = True Then
                Do
                    num_SegRel = numSegReel(False, numSegArret_Base, sectionBase.nodes.nbnodes)
                    pointTempo.X = sectionBase.nodes.x(num_SegRel)
                    pointTempo.Y = sectionBase.nodes.y(num_SegRel)
                    tableau_Points_Contour.Add(pointTempo)

                    Trouve = isBordLibre(sectionBase, num_SegRel, numSegReel(False, num_SegRel + 1, sectionBase.nodes.nbnodes))
                    If Trouve = True Then
                        Dim bord As New STR_Bord
                        bord.numPA = tableau_Points_Contour.Count - 1
                        bord.numPB = tableau_Points_Contour.Count
                        tableBord.Add(bord)
                    End If
                    numSegArret_Base = numSegArret_Base + 1
                Loop Until num_SegRel = branchDep.num_seg

            End If
            ' Sized to the point count; slots beyond tableBord.Count keep their defaults.
            ReDim section.segments.onborder(tableau_Points_Contour.Count - 1)
            ReDim section.segments.endnode(tableau_Points_Contour.Count - 1)
            ReDim section.segments.startnode(tableau_Points_Contour.Count - 1)
            For i = 0 To tableBord.Count - 1

                section.segments.onborder(i) = True
                section.segments.endnode(i) = tableBord(i).numPB
                section.segments.startnode(i) = tableBord(i).numPA
            Next
        Else
            Dim num_SegRel_Assembl As Integer
            Dim numSegRel_GlobAssembl As Integer
            Dim numSegArret_Assembl As Integer
            Dim numSegArret As Integer
            'Le contour de la section assemblée correspond au décalage de point obtenu à partir des points de l'assemblage

            For i = 0 To branchDep.point.Count - 1
                tableau_Points_Contour.Add(branchDep.point(i))
            Next
            If branchDep.point.Count = 2 Then
                Dim bord As New STR_Bord
                bord.numPA = 0
                bord.numPB = 1
                tableBord.Add(bord)
            End If

            For i = 1 To sectionAssembl.nodes.nbnodes - 2
                pointTempo.X = sectionAssembl.nodes.x(i)
                pointTempo.Y = sectionAssembl.nodes.y(i)

                tableau_Points_Contour.Add(pointTempo)
                Trouve = isBordLibre(sectionAssembl, i, i + 1)
                If Trouve = True Then
                    Dim bord As New STR_Bord
                    ' Here an edge joins the previous point and the node just added.
                    bord.numPA = tableau_Points_Contour.Count - 2
                    bord.numPB = tableau_Points_Contour.Count - 1
                    tableBord.Add(bord)
                End If
            Next

            For i = 0 To branchArr.point.Count - 1
                tableau_Points_Contour.Add(branchArr.point(i))
            Next
            If branchArr.point.Count = 2 Then
                Dim bord As New STR_Bord
                bord.numPA = tableau_Points_Contour.Count - 1
                bord.numPB = tableau_Points_Contour.Count
                tableBord.Add(bord)
            End If

            'le cote de base est modifié s'il contient les deux bordsd`int
            numSegArret = branchArr.num_seg
            num_SegRel_Assembl = 0
            ' The backward walk stops after handling the node that follows the start segment. With
            ' arrival num_seg 6 and start num_seg 2 it visits 6, 5, 4 and 3, provided numSegReel
            ' returns in-range indexes unchanged.
            numSegRel_GlobAssembl = numSegReel(False, branchDep.num_seg + 1, sectionBase.nodes.nbnodes)
            numSegArret_Assembl = numSegReel(False, branchDep.num_seg + 1, sectionBase.nodes.nbnodes)
            Dim trouver_section As Boolean = True
            If Math.Abs(branchArr.num_seg - branchDep.num_seg) = 1 And (branchArr.dist_relBase < 0 Or branchArr.dist_relBase > 1 Or branchDep.dist_relBase < 0 Or branchDep.dist_relBase > 1) Then
                trouver_section = False
            Else
                If branchArr.num_seg - branchDep.num_seg = 0 Then
                    trouver_section = False
                End If
            End If
            If trouver_section = True Then
                Do
                    ' Starts at the arrival segment's node and steps down one raw index per pass,
                    ' wrapped by numSegReel(True, ...).
                    num_SegRel_Assembl = numSegReel(True, numSegArret, sectionBase.nodes.nbnodes)

                    pointTempo.X = sectionBase.nodes.x(num_SegRel_Assembl)
                    pointTempo.Y = sectionBase.nodes.y(num_SegRel_Assembl)
                    tableau_Points_Contour.Add(pointTempo)

                    ' The edge tested joins the current node to the node below it, which comes
                    ' next in this descending walk.
                    Trouve = isBordLibre(sectionBase, num_SegRel_Assembl, numSegReel(True, num_SegRel_Assembl - 1, sectionBase.nodes.nbnodes))
                    If Trouve = True Then
                        Dim bord As New STR_Bord
                        bord.numPA = tableau_Points_Contour.Count - 1
                        bord.numPB = tableau_Points_Contour.Count
                        tableBord.Add(bord)

                    End If
                    numSegArret = numSegArret - 1
                Loop Until num_SegRel_Assembl = numSegRel_GlobAssembl

            End If
            ReDim section.segments.onborder(tableau_Points_Contour.Count - 1)
            ReDim section.segments.endnode(tableau_Points_Contour.Count - 1)
            ReDim section.segments.startnode(tableau_Points_Contour.Count - 1)

            For i = 0 To tableBord.Count - 1

                section.segments.onborder(i) = True
                section.segments.endnode(i) = tableBord(i).numPB
                section.segments.startnode(i) = tableBord(i).numPA
            Next

        End If

        'Définition des coordonnées de la section des boucles externes
        section.nodes.nbnodes = tableau_Points_Contour.Count
        'Définition des segments de la section des boucles externes 
        section.segments.nbsegments = tableau_Points_Contour.Count
        ' Node arrays are built here for both branches, after the segments were sized inside each
        ' branch.
        ReDim section.nodes.onborder(tableau_Points_Contour.Count - 1)
        ReDim section.nodes.x(tableau_Points_Contour.Count - 1)
        ReDim section.nodes.y(tableau_Points_Contour.Count - 1)
        For i = 0 To tableau_Points_Contour.Count - 1
            section.nodes.x(i) = tableau_Points_Contour(i).X
            section.nodes.y(i) = tableau_Points_Contour(i).Y
        Next

        Return section

    End Function
    ''' <summary>
    ''' Returns the signed area as the closed line integral of x dy, summed edge by edge with
    ''' 2-point Gauss quadrature. This is exact for straight edges, so the result is the polygon
    ''' area: positive for counter-clockwise node order, negative for clockwise.
    ''' </summary>
    Private Function AireChemin(ByRef contour As STR_CONTOUR) As Double
        Dim AireSection As Double
        Dim A1dx, A1dy, pgy1, pgy2, aireB As Double
        Dim p1, p2, p3, p4 As Double
        Dim i As Integer
        Dim intgra As Short
        Dim Xi(4), Sxi(4), Sxip(4), Syi(4), Syip(4) As Double
        ' CShort throws an OverflowException for more than 32767 nodes; zero nodes skip the loop
        ' and return 0.
        intgra = CShort(contour.nodes.nbnodes)
        'intégration de Gauss à 2 points
        Xi(1) = -0.57735027
        Xi(2) = 0.57735027
        'Fonction de forme lineaire
        '1-Calcul Shi1 et Shi2

        p1 = (1 - Xi(1)) / 2
        ' Values of the linear shape functions (1-ξ)/2 and (1+ξ)/2 at both Gauss points, used to
        ' interpolate x along an edge.
        p2 = (1 + Xi(1)) / 2
        p3 = (1 - Xi(2)) / 2
        p4 = (1 + Xi(2)) / 2

        ' Shape function derivatives; with them Syip(1) becomes (y2-y1)/2, the dy/dξ of the edge.
        Sxi(1) = -0.5
        Sxi(2) = 0.5
        Syi(1) = 1
        Syi(2) = 1
        AireSection = 0
        For i = 1 To intgra
            ' The last pass closes the polygon with the edge from the final node back to node 0; a
            ' single node gives a zero-length edge and adds 0.
            If i = intgra Then
                A1dx = contour.nodes.x(i - 1)
                pgy1 = contour.nodes.y(i - 1)
                A1dy = contour.nodes.x(0)

                pgy2 = contour.nodes.y(0)
            Else
                A1dx = contour.nodes.x(i - 1)
                pgy1 = contour.nodes.y(i - 1)
                A1dy = contour.nodes.x(i)

                pgy2 = contour.nodes.y(i)
            End If

            ' A1dx and A1dy hold the x of the edge's first and second node, so Sxip gives x at
            ' each Gauss point.
            Sxip(1) = p1 * A1dx + p2 * A1dy
            Sxip(2) = p3 * A1dx + p4 * A1dy
            Syip(1) = Sxi(1) * pgy1 + Sxi(2) * pgy2
            Syip(2) = Sxip(1) * Syip(1)
            Syip(3) = Sxip(2) * Syip(1)

            'Calcul de l'aire du béton
            aireB = Syip(2) * Syi(1) + Syip(3) * Syi(2)
            ' For an edge from (1,0) to (1,1): x is 1 at both points and dy/dξ is 0.5, so aireB =
            ' 0.5 + 0.5 = 1. The other edges of the unit square (0,0),(1,0),(1,1),(0,1) add 0,
            ' giving an area of 1.
            AireSection = AireSection + aireB

        Next i
        Return AireSection
    End Function

#End Region


    ''' <summary>
    ''' Scans node x values to find the one with the largest absolute value, and returns the index
    ''' of its sub-section when numSect is true, or of its contour within that sub-section when
    ''' false.
    ''' </summary>
    Private Function rechercheContExt(ByVal section As List(Of STR_SSection), ByVal limSect As Integer, ByVal numSect As Boolean) As Integer
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim Xmax As Double = 0.0
        Dim ContExt As Integer = 0
        Dim SectExt As Integer = 0
        Dim Xtempo As Double
        Dim S_section As STR_SSection
        Dim s_contour As STR_CONTOUR

        Dim I_Inf, I_Sup As Integer
        ' limSect -1 scans every sub-section; any other value restricts the scan to that single
        ' index, which must exist in the list.
        If limSect = -1 Then
            I_Inf = 0
            I_Sup = section.Count - 1
        Else
            I_Inf = limSect
            I_Sup = limSect
        End If
        For i = I_Inf To I_Sup

            For j = 0 To section(i).cont.Count - 1

                For k = 0 To section(i).cont(j).nodes.nbnodes - 1
                    S_section = section(i)
                    s_contour = S_section.cont(j)
                    Xtempo = Math.Abs(s_contour.nodes.x(k))


                    ' A strict comparison keeps the first node met on ties. If every |x| is 0,
                    ' nothing is recorded and both results stay 0, even when limSect points
                    ' elsewhere.
                    If Xtempo > Xmax Then
                        Xmax = Xtempo
                        SectExt = i

                        ContExt = j
                    End If

                Next

            Next

        Next
        If numSect = True Then
            Return SectExt
        Else
            Return ContExt
        End If


    End Function

    ''' <summary>
    ''' Returns the index of the contour holding the largest signed x, comparing raw x rather than
    ''' its absolute value.
    ''' </summary>
    Private Function rechercheContExt_SectMince(ByVal sectionTemp As STR_SSection) As Integer
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim numSecteur As Integer
        Dim Xmax As Double = 0.0
        Dim ContExt As Integer = 0
        Dim SectExt As Integer = 0
        Dim Xtempo As Double
        numSecteur = sectionTemp.cont.Count - 1
        For i = 0 To numSecteur


            ' Reads the whole x array by its Length rather than nodes.nbnodes, so any extra array
            ' entries are compared too.
            For j = 0 To sectionTemp.cont(i).nodes.x.Length - 1
                Xtempo = sectionTemp.cont(i).nodes.x(j)


                ' Xmax starts at 0, so a section whose x values are all zero or negative returns
                ' contour 0.
                If Xtempo > Xmax Then
                    Xmax = Xtempo
                    ContExt = i
                End If

            Next

        Next
        Return ContExt
    End Function


End Class
End Namespace
