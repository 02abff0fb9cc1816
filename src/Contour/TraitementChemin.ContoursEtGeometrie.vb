Imports SectionProperties

Namespace Contour
Partial Public Class TraitementChemin

    ''' <summary>
    ''' S'il existe un contour interne et/ou un contour externe, le polygone est créé par la jointure des deux contours.
    ''' </summary>
    ''' <returns>Contour polygonal final.</returns>
    Private Function creerContourFinal(ByVal ssection_func As STR_SSection) As STR_CONTOUR
        Dim contourFinal As New STR_CONTOUR
        Dim contourTemp As New STR_CONTOUR
        Dim distance, aire As Double
        Dim nbrseg As Integer
        Dim listeCoord As List(Of STR_Point)
        Dim pointDep As STR_Point
        Dim pointAr As STR_Point
        Dim nodeTotal As Integer
        Dim i, j As Integer

        For i = 0 To ssection_func.cont.Count - 1
            listeCoord = New List(Of STR_Point)
            distance = 0
            With ssection_func.cont(i)
                '------------création des coordonnées
                For j = 0 To .nodes.x.Length - 2
                    distance = 0
                    pointDep.X = .nodes.x(j)
                    pointDep.Y = .nodes.y(j)
                    pointAr.X = .nodes.x(j + 1)
                    pointAr.Y = .nodes.y(j + 1)
                    distance = distancePoint(pointDep, pointAr)
                    ' A node is kept only when the edge it starts is longer than dimGlob/10000,
                    ' which drops coincident and near-coincident nodes. Example: dimGlob = 500
                    ' gives a tolerance of 0.05. A zero-length edge is always dropped, even when
                    ' dimGlob is 0.
                    If distance > dimGlob / 10000 Then
                        listeCoord.Add(pointDep)
                    End If
                Next
                '-----------------------------------
                pointDep.X = .nodes.x(j)
                ' After the loop j equals the last node index, so this tests the closing edge from
                ' the last node back to node 0.
                pointDep.Y = .nodes.y(j)
                pointAr.X = .nodes.x(0)
                pointAr.Y = .nodes.y(0)
                distance = distancePoint(pointDep, pointAr)
                If distance > dimGlob / 10000 Then
                    listeCoord.Add(pointDep)
                End If

                ' Redimensionne le tableau en fonction du nombre de noeud
                ReDim contourTemp.nodes.x(listeCoord.Count - 1)
                ReDim contourTemp.nodes.y(listeCoord.Count - 1)
                ReDim contourTemp.nodes.onborder(listeCoord.Count - 1)
                'Coordonnées des nouveaux noeuds
                ReDim contourTemp.segments.endnode(listeCoord.Count - 1)
                ReDim contourTemp.segments.startnode(listeCoord.Count - 1)
                ReDim contourTemp.segments.onborder(listeCoord.Count - 1)

                For j = 0 To listeCoord.Count - 1
                    contourTemp.nodes.x(j) = listeCoord(j).X
                    contourTemp.nodes.y(j) = listeCoord(j).Y
                    contourTemp.nodes.onborder(j) = True
                Next
                contourTemp.nodes.nbnodes = listeCoord.Count
                ssection_func.cont(i) = contourTemp

                contourTemp = New STR_CONTOUR
            End With
        Next

        'traitement pour la jointure des deux contours
        For j = 1 To ssection_func.cont.Count
            ' Every contour is closed, so the joined polygon has as many segments as nodes.
            nodeTotal += ssection_func.cont(j - 1).nodes.nbnodes
        Next
        contourFinal.nodes.nbnodes = nodeTotal
        contourFinal.segments.nbsegments = nodeTotal
        ReDim contourFinal.segments.endnode(nodeTotal - 1)
        ReDim contourFinal.segments.startnode(nodeTotal - 1)
        ReDim contourFinal.nodes.x(nodeTotal - 1)
        ReDim contourFinal.nodes.y(nodeTotal - 1)
        For j = 0 To ssection_func.cont(0).nodes.nbnodes - 1
            contourFinal.nodes.x(j) = ssection_func.cont(0).nodes.x(j)
            contourFinal.nodes.y(j) = ssection_func.cont(0).nodes.y(j)
        Next
        aire = AireChemin(ssection_func.cont(0))
        aire = AireChemin(ssection_func.cont(ssection_func.cont.Count - 1))
        nodeTotal = 0
        For i = 2 To ssection_func.cont.Count
            For j = 1 To ssection_func.cont(i - 1).nodes.nbnodes
                ' Contour 0 fills indices 0 to n0-1, and the other contours are appended after it
                ' in list order. nodeTotal is the offset past contour 0.
                contourFinal.nodes.x(nodeTotal + ssection_func.cont(0).nodes.nbnodes) = ssection_func.cont(i - 1).nodes.x(j - 1)
                contourFinal.nodes.y(nodeTotal + ssection_func.cont(0).nodes.nbnodes) = ssection_func.cont(i - 1).nodes.y(j - 1)
                nodeTotal = nodeTotal + 1
            Next
        Next

        'Relier les deux chemins par un segment
        For j = 1 To ssection_func.cont(0).nodes.nbnodes - 1
            ' Contour 0 becomes the loop (1,2), (2,3) and so on. After the loop j equals n0, so
            ' the next slot closes it with (n0,1). Example: 4 nodes give (1,2), (2,3), (3,4),
            ' (4,1).
            contourFinal.segments.startnode(j - 1) = j
            contourFinal.segments.endnode(j - 1) = j + 1
        Next

        contourFinal.segments.startnode(j - 1) = j
        contourFinal.segments.endnode(j - 1) = 1

        nbrseg = 0
        nodeTotal = 0
        For i = 2 To ssection_func.cont.Count
            For j = 1 To ssection_func.cont(i - 1).nodes.nbnodes - 1
                ' Each further contour takes the segment slots after contour 0 and stays its own
                ' closed loop. No segment links it to another contour. Node numbers are 1-based.
                ' Example: contour 0 with 4 nodes and a second contour with 3 nodes give slots 4
                ' and 5 as (5,6) and (6,7).
                contourFinal.segments.startnode(j + ssection_func.cont(0).nodes.nbnodes - 1 + nbrseg) =
                    j + ssection_func.cont(0).nodes.nbnodes + nbrseg
                contourFinal.segments.endnode(j + ssection_func.cont(0).nodes.nbnodes - 1 + nbrseg) =
                    j + ssection_func.cont(0).nodes.nbnodes + nbrseg + 1
                nodeTotal += 1
            Next
            contourFinal.segments.startnode(j + ssection_func.cont(0).nodes.nbnodes - 1 + nbrseg) =
                j + ssection_func.cont(0).nodes.nbnodes + nbrseg
            ' After the inner loop j equals that contour's node count, so this slot closes the
            ' loop back to the contour's first node. In the example, slot 6 is (7,5).
            contourFinal.segments.endnode(j + ssection_func.cont(0).nodes.nbnodes - 1 + nbrseg) = 1 + ssection_func.cont(0).nodes.nbnodes + nbrseg
            nodeTotal += 1
            ' nbrseg counts the segments already written for the contours after contour 0. Every
            ' contour is closed, so there is one segment per node.
            nbrseg = nodeTotal
        Next

        Return contourFinal
    End Function

    ''' <summary>
    ''' Crée le contour polygonal de l'ensemble des sections planes.
    ''' </summary>
    ''' <param name="ssection_func">Liste des sous-sections planes.</param>
    ''' <returns>Contour polygonal des sections planes.</returns>
    Private Function creerContourPl(ByVal ssection_func As List(Of STR_SSection)) As STR_CONTOUR

        Dim nodeTotal As Integer = 0
        Dim nbrseg As Integer = 0
        Dim contourPl As New STR_CONTOUR

        For i As Integer = 1 To ssection_func.Count
            nodeTotal += ssection_func(i - 1).cont(0).nodes.nbnodes
            If ssection_func(i - 1).section_fermee Then
                ' A closed subsection has as many segments as nodes, and an open one has one
                ' fewer.
                nbrseg += ssection_func(i - 1).cont(0).nodes.nbnodes
            Else
                nbrseg += ssection_func(i - 1).cont(0).nodes.nbnodes - 1
            End If

        Next
        contourPl.nodes.nbnodes = nodeTotal
        contourPl.segments.nbsegments = nbrseg
        ReDim contourPl.segments.endnode(nbrseg - 1)
        ReDim contourPl.segments.startnode(nbrseg - 1)
        ReDim contourPl.nodes.x(nodeTotal - 1)
        ReDim contourPl.nodes.y(nodeTotal - 1)

        nodeTotal = 0
        Dim segIndex As Integer = 0
        For i As Integer = 1 To ssection_func.Count
            With ssection_func(i - 1)
                nbrseg = 0
                For j As Integer = 0 To .cont(0).nodes.nbnodes - 1
                    contourPl.nodes.x(nodeTotal) = .cont(0).nodes.x(j)
                    contourPl.nodes.y(nodeTotal) = .cont(0).nodes.y(j)


                    If j > .cont(0).nodes.nbnodes - 2 Then
                        If ssection_func(i - 1).section_fermee = True Then
                            contourPl.segments.startnode(segIndex) = nodeTotal + 1
                            ' Only the last node of a subsection reaches here. For a closed
                            ' subsection it links back to that subsection's first node in 1-based
                            ' numbering. Example: 4 nodes starting at index 0 make node 4 link to
                            ' node 1.
                            contourPl.segments.endnode(segIndex) = nodeTotal - (.cont(0).nodes.nbnodes - 2)
                            segIndex += 1
                        End If
                    Else
                        ' A segment is stored at the next free segment index, with 1-based node
                        ' numbers in startnode and endnode.
                        contourPl.segments.startnode(segIndex) = nodeTotal + 1
                        contourPl.segments.endnode(segIndex) = nodeTotal + 2
                        segIndex += 1
                    End If
                    nodeTotal = nodeTotal + 1
                Next
            End With
        Next

        Return contourPl
    End Function

    ''' <summary>
    ''' Créer un contour composé d'un ensemble de point en fonction des segments d'un SSection.
    ''' </summary>
    ''' <param name="segments">Segments d'une SSECTION.</param>
    ''' <returns>Contour à l'axe des segments.</returns>
    Private Function creerPointsContouSectPl(ByVal segments As List(Of STR_SegDr),
                                        ByVal sect_ferm As Boolean) As STR_CONTOUR
        Dim creerPointsContour As New STR_CONTOUR
        Dim listCoordSegm As New List(Of STR_Point)

        For i As Integer = 0 To segments.Count - 1
            listCoordSegm.Add(segments(i).ligneMoy.point_A)
        Next i
        Try
            ' n segments give n+1 nodes for an open section and n nodes for a closed one.
            If sect_ferm = False Then
                listCoordSegm.Add(segments(segments.Count - 1).ligneMoy.point_B) 'Rajout du dernier point du dernier seg de la SSection.
            End If
            ReDim creerPointsContour.nodes.x(listCoordSegm.Count - 1)
            ReDim creerPointsContour.nodes.y(listCoordSegm.Count - 1)

            For i As Integer = 0 To listCoordSegm.Count - 1
                creerPointsContour.nodes.x(i) = listCoordSegm.Item(i).X
                creerPointsContour.nodes.y(i) = listCoordSegm.Item(i).Y
            Next

            creerPointsContour.nodes.nbnodes = listCoordSegm.Count
        Catch ex As Exception
            Exit Function
        End Try

        Return creerPointsContour
    End Function

    ''' <summary>
    '''Calcule si deux droites ce coupent ou pas
    ''' </summary>
    ''' <param name="PA">Premier point de mesure 1</param>
    ''' <param name="PB">Second point de mesure 1</param>
    ''' <param name="PC">Premier point de mesure 2</param>
    ''' <param name="PD">Second point de mesure 2</param>
    ''' <param name="eta_1">Valeur du pourcentage  de la droite d'intersection</param>
    ''' <param name="eta_2">Valeur du pourcentage  de la droite d'intersection</param>
    ''' <param name="intersec">Vrai si il y a une intersection sinon faux</param>
    ''' <param name="PI">Point d'intersection</param>
    Private Sub intersection(ByRef PA As STR_Point,
                          ByRef PB As STR_Point,
                          ByRef PC As STR_Point,
                          ByRef PD As STR_Point,
                          ByRef eta_1 As Double,
                          ByRef eta_2 As Double,
                          ByRef intersec As Boolean,
                          ByRef PI As STR_Point)
        ' Cross product of the two line directions. Zero means parallel lines or a zero-length
        ' line. The test is exact, so nearly parallel lines give very large eta values.
        Dim denom As Double = (PD.Y - PC.Y) * (PB.X - PA.X) - (PD.X - PC.X) * (PB.Y - PA.Y)
        Dim temp As Double
        If denom = 0 Then
            intersec = False
        Else
            ' True means the infinite lines meet. eta_1 and eta_2 may fall outside 0 to 1, so they
            ' must be checked to know whether the segments themselves cross. Example: A(0,0),
            ' B(2,0), C(1,-1), D(1,1) give denom 4, eta_2 = 0.5, eta_1 = 0.5 and PI = (1,0).
            intersec = True
            eta_2 = (-PA.X * (PB.Y - PA.Y) + PA.Y * (PB.X - PA.X) + PC.X * (PB.Y - PA.Y) -
                     PC.Y * (PB.X - PA.X)) / denom
            temp = PB.X - PA.X
            'ATTENTION, POUR LA PRECISION DES VALEURS, ON VERIFIE QUE L'IRRELEVANT SOIT NEGLIGé AU DEPART ETANT DONNé
            'QUE FINALLEMENT ON SE RETROUVE AVEC EPS_1 = EPS_2.
            If Math.Round(temp, 5) = 0 Then
                eta_1 = (PC.Y + eta_2 * (PD.Y - PC.Y) - PA.Y) / (PB.Y - PA.Y)
            Else
                eta_1 = (PC.X + eta_2 * (PD.X - PC.X) - PA.X) / (PB.X - PA.X)
            End If
        End If
        If intersec Then
            ' PI is built from the unrounded eta_1, so the later rounding does not move the point.
            PI.X = PA.X + eta_1 * (PB.X - PA.X)
            PI.Y = PA.Y + eta_1 * (PB.Y - PA.Y)
            'Les points d'intersections sont arrodis à 10^-5 près.
            eta_1 = Math.Round(eta_1, 5)
            eta_2 = Math.Round(eta_2, 5)
        Else
            ' eta_1 and eta_2 keep the values passed in.
            PI = Nothing 'Pas d'intersection, donc pas de point d'intersection.
        End If
    End Sub

    ''' <summary>
    ''' Crée les fibres des segments de la SSection afin de faire la jonction avec le contour.
    ''' </summary>
    ''' <param name="pa">Point de départ du segment.</param>
    ''' <param name="pb">Pont de fin du segment.</param>
    ''' <param name="epaisseur">Epaisseur du segment.</param>
    ''' <param name="pia">Coordonnée du point intérieur associé à pa.</param>
    ''' <param name="pib">Coordonnée du point intérieur associé à pb.</param>
    ''' <param name="pea">Coordonnée du point extérieur associé à pa.</param>
    ''' <param name="peb">Coordonnée du point extérieur associé à pb.</param>
    ''' <param name="arcCercl">Si le segment est un arc de cercle en 2D.</param>
    Private Sub fibres(ByRef pa As STR_Point, ByRef pb As STR_Point, ByRef epaisseur As Double, ByRef pia As STR_Point, ByRef pib As STR_Point, ByRef pea As STR_Point, ByRef peb As STR_Point, ByRef arcCercl As Boolean, Optional signAngl As Integer = 1)
        Dim axeNorm(1) As Double
        Dim norme As Double
        Dim vectNorm(1) As Double

        axeNorm(0) = pb.X - pa.X
        axeNorm(1) = pb.Y - pa.Y
        ' pa and pb must differ, otherwise the division yields NaN coordinates.
        norme = Math.Sqrt(Math.Pow(axeNorm(0), 2) + Math.Pow(axeNorm(1), 2))
        axeNorm(0) = axeNorm(0) / norme
        axeNorm(1) = axeNorm(1) / norme

        If arcCercl = False Then
            ' For a straight segment the normal is the direction turned +90°. pia and pib lie half
            ' the thickness to the left of pa→pb, and pea and peb to the right. Example: pa(0,0),
            ' pb(10,0) and thickness 2 give pia(0,1), pib(10,1), pea(0,-1), peb(10,-1).
            vectNorm(0) = -axeNorm(1)
            vectNorm(1) = axeNorm(0)
        Else
            ' For an arc the offset runs along the unit direction pa→pb itself, and the sign of
            ' signAngl chooses which side gets pia and pib.
            vectNorm(0) = axeNorm(0) * signAngl
            vectNorm(1) = axeNorm(1) * signAngl
        End If

        pia.X = pa.X + vectNorm(0) * epaisseur / 2
        pia.Y = pa.Y + vectNorm(1) * epaisseur / 2

        pib.X = pb.X + vectNorm(0) * epaisseur / 2
        pib.Y = pb.Y + vectNorm(1) * epaisseur / 2

        pea.X = pa.X - vectNorm(0) * epaisseur / 2
        pea.Y = pa.Y - vectNorm(1) * epaisseur / 2

        peb.X = pb.X - vectNorm(0) * epaisseur / 2
        peb.Y = pb.Y - vectNorm(1) * epaisseur / 2
    End Sub

    ''' <summary>
    ''' Calcul de l'angle de la direction par rapport à l'axe des X positif
    ''' </summary>
    ''' <param name="DeltaY">distance entre le point d'origine et le point d'arrivé en Y</param>
    ''' <param name="DeltaX">distance entre le point d'origine et le point d'arrivé en X</param>
    ''' <param name="Longueur">Longueur du segment</param>
    ''' <returns>angle en degré</returns>
    Private Function angleDirection(ByVal DeltaY As Double, ByVal DeltaX As Double, ByVal Longueur As Double) As Double
        ' A zero-length segment has no direction and gets 0.
        If Longueur = 0 Then
            Return 0
        Else
            ' Rounding can make |DeltaX| exceed Longueur. Clamping keeps the Acos argument within
            ' [-1,1].
            If Math.Abs(Longueur) < Math.Abs(DeltaX) Then
                Longueur = Math.Abs(DeltaX)
            End If
            ' Acos only gives 0 to 180 degrees, so the sign of DeltaY picks the half-plane and
            ' results lie in (-180,180]. Example: DeltaX = -1, DeltaY = -1 and Longueur = √2 give
            ' -135.
            If DeltaY >= 0 Then
                Return Math.Round(Math.Acos(DeltaX / Longueur) * 180 / Math.PI, 5)

            Else
                Return Math.Round(-Math.Acos(DeltaX / Longueur) * 180 / Math.PI, 5)

            End If
        End If
    End Function

    ''' <summary>
    ''' Calcul de l'angle de la direction par rapport à l'axe X+, mais qui tient compte que si le segment courant est un arc de cercle.
    ''' </summary>
    ''' <param name="angle">Angle initial du segment.</param>
    ''' <param name="nbr_seg_func">Nombre de segments pris en compte.</param>
    ''' <param name="nbr_sect_func">Nombre de sous-sections traitées jusqu'à présent.</param>
    ''' <param name="section_func">Liste des sous-sections.</param>
    ''' <returns>Angle direction du segment</returns>
    Private Function segmentDirection(ByVal angle As Double, ByVal nbr_seg_func As Integer,
                                      ByVal nbr_sect_func As Integer, ByVal section_func As List(Of STR_SSection)) As Double
        segmentDirection = angle
        ' nbr_seg_func and nbr_sect_func are 1-based, so index nbr_seg_func-2 is the previous
        ' segment. The first segment keeps angle unchanged.
        If nbr_seg_func > 1 Then
            segmentDirection += section_func(nbr_sect_func - 1).ensemble_seg(nbr_seg_func - 2).direction
            If section_func(nbr_sect_func - 1).ensemble_seg(nbr_seg_func - 2).nbr_seg_cercle > 0 Then
                ' A previous arc split into nbr_seg_cercle pieces adds half of one piece's angle.
                ' Example: angl_cerc = 90 over 3 pieces adds 15.
                segmentDirection += section_func(nbr_sect_func - 1).ensemble_seg(nbr_seg_func - 2).ligneMoy.angl_cerc _
                / (section_func(nbr_sect_func - 1).ensemble_seg(nbr_seg_func - 2).nbr_seg_cercle * 2)
            End If
        End If
    End Function

    ''' <summary>
    ''' Calcule du point de départ du segment.
    ''' </summary>
    ''' <param name="pDep_func">Point de départ.</param>
    ''' <param name="nbr_seg_func">Numéro du segment.</param>
    ''' <param name="nbr_sect_func">Nombre de sous-sections traitées jusqu'à présent.</param>
    ''' <param name="section_func">Liste des sous-sections.</param>
    Private Function pointDepSegment(ByVal pDep_func As STR_Point, ByVal nbr_seg_func As Integer,
                                     ByVal nbr_sect_func As Integer, ByVal section_func As List(Of STR_SSection)) As STR_Point
        pointDepSegment = Nothing
        ' A start point of exactly (0,0) is read as unset and replaced by the previous segment's
        ' point_B. After the first segment, a start at the origin cannot be given explicitly.
        If pDep_func.X = 0 And pDep_func.Y = 0 Then
            If nbr_seg_func > 1 Then
                pointDepSegment = section_func(nbr_sect_func - 1).ensemble_seg(nbr_seg_func - 2).ligneMoy.point_B
            Else
                pointDepSegment.X = 0
                pointDepSegment.Y = 0
            End If
        Else
            pointDepSegment.X = pDep_func.X
            pointDepSegment.Y = pDep_func.Y
        End If
    End Function

    ''' <summary>
    ''' Fonction qui calcule l'angle entre la direction de la normale à l'axe du segment courant et la normale à la direction du segment courant. Ça ne prend en compte si la direction du seg est horaire ou anti-horaire donc l'angle dans le 3ème quadrant sera donner pareil que pour celui du 1er quadrant.
    ''' </summary>
    ''' <param name="pa">Point de départ du segment courant.</param>
    ''' <param name="pb">Point de fin du segment courant.</param>
    ''' <param name="pc">Point de départ du segment précédent.</param>
    ''' <param name="pd">Point de fin du segment précédent.</param>
    ''' <returns>L'angle entre la direction de la normale à l'axe du segment courant et la normale à la direction du segment courant. </returns>
    Private Function angleIntersecNorm(ByVal pa As STR_Point, ByVal pb As STR_Point, ByVal pc As STR_Point, ByVal pd As STR_Point) As Double
        Dim distAxeCour As Double
        Dim distAxePrec As Double
        distAxeCour = Math.Sqrt(Math.Pow(pa.X - pb.X, 2) + Math.Pow(pa.Y - pb.Y, 2))
        distAxePrec = Math.Sqrt(Math.Pow(pc.X - pd.X, 2) + Math.Pow(pc.Y - pd.Y, 2))

        Dim axeX_courant As Double
        Dim axeY_courant As Double
        Dim axeX_prec As Double
        Dim axeY_prec As Double
        Dim norX_courant As Double
        Dim norY_courant As Double

        axeX_courant = pb.X - pa.X
        axeY_courant = pb.Y - pa.Y
        axeX_prec = pd.X - pc.X
        axeY_prec = pd.Y - pc.Y
        norX_courant = -axeY_courant
        norY_courant = axeX_courant

        ' Unsigned angle between the direction vectors of the two segments, from their dot
        ' product, in 0 to 180 degrees. Reversing either segment turns θ into 180-θ. Both segments
        ' must have nonzero length. Example: directions (1,0) and (0,1) give 90.
        angleIntersecNorm = (Math.Acos(Math.Max(-1.0, Math.Min(1.0, (axeX_courant * axeX_prec + axeY_courant * axeY_prec) /
                           (distAxeCour * distAxePrec))))) / Math.PI * 180
    End Function


End Class
End Namespace
