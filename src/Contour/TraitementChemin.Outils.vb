' Geometry helpers for path processing. inverser reverses a contour's node order and rebuilds its
' free-border segments in the new numbering, asking isBordLibre about each pair of consecutive
' source nodes. dimenGlob measures the diagonal of the bounding box of every mean-line segment.
' discrArc turns a radius, relative to such a size, into a number of segments for a full circle.
' validChemin checks a path's action codes and reports a problem only by throwing.
Imports System.Math
Imports PropSection.FCT_STR.GEO1
Imports PropSection.FCT_STR.GEO2

Namespace Contour
Partial Public Class TraitementChemin

#Region " Methodes "
#Region " Function inverser "
    ''' <summary>
    ''' Inverse une sous-section
    ''' </summary>
    Private Function inverser(ByVal aInverser As SectionProperties.STR_CONTOUR, _
                              ByVal sect_ferm As Boolean) As SectionProperties.STR_CONTOUR
        Dim ensemblePts As New List(Of STR_Point)
        Dim contPrinc As New SectionProperties.STR_CONTOUR
        With contPrinc
            ReDim .nodes.x(aInverser.nodes.nbnodes - 1)
            ReDim .nodes.y(aInverser.nodes.nbnodes - 1)
            ReDim .nodes.onborder(aInverser.nodes.nbnodes - 1)

            ' Segment arrays get one slot per node. Only the first ensembleBord.Count slots are
            ' filled below; the rest keep False and 0.
            ReDim .segments.startnode(aInverser.nodes.nbnodes - 1)
            ReDim .segments.endnode(aInverser.nodes.nbnodes - 1)
            ReDim .segments.onborder(aInverser.nodes.nbnodes - 1)
            .nodes.nbnodes = aInverser.nodes.nbnodes
            .segments.nbsegments = aInverser.segments.nbsegments
        End With

        Dim ensembleBord As New List(Of STR_Bord)
        Dim nouveauBord As New STR_Bord
        Dim i As Integer = 0
        'Creation du nouvel ensemble de ponts
        For i = aInverser.nodes.nbnodes - 1 To 0 Step -1
            ' Walking the source nodes from last to first leaves ensemblePts in reversed order,
            ' with source node 0 added last.
            Dim newPt As STR_Point
            newPt.X = aInverser.nodes.x(i)
            newPt.Y = aInverser.nodes.y(i)
            ensemblePts.Add(newPt)
            'Si le segment suivant est libre
            If isBordLibre(aInverser, _
                           numSegReel(True, i, aInverser.nodes.nbnodes), _
                           numSegReel(True, i - 1, aInverser.nodes.nbnodes)) Then
                ' numPA and numPB point at the point just added and the next one, in the new
                ' node order: ensemblePts' index, moved one on for a closed section (its node 0
                ' stays first) and wrapped past the last node.
                nouveauBord.numPA = (ensemblePts.Count - 1 + If(sect_ferm, 1, 0)) Mod aInverser.nodes.nbnodes
                ' With 4 nodes in a closed section, a free edge found on the first pass gets 1→2,
                ' and one found on the last pass gets 0→1. In an open section the last pass gives
                ' 3→0.
                nouveauBord.numPB = (ensemblePts.Count + If(sect_ferm, 1, 0)) Mod aInverser.nodes.nbnodes
                ensembleBord.Add(nouveauBord)
            End If
        Next i

        ' After the For loop, i equals nbnodes, so ensemblePts(i - 1) is the last point added,
        ' source node 0, which keeps index 0. With 4 nodes the source order 0,1,2,3 becomes
        ' 0,3,2,1.
        If sect_ferm Then
            For i = 1 To aInverser.nodes.nbnodes - 1
                contPrinc.nodes.x(i) = ensemblePts(i - 1).X
                contPrinc.nodes.y(i) = ensemblePts(i - 1).Y
            Next i
            contPrinc.nodes.x(0) = ensemblePts(i - 1).X
            contPrinc.nodes.y(0) = ensemblePts(i - 1).Y
        Else
            ' In an open contour this is a plain reversal: new node k is source node nbnodes-1-k.
            For i = 0 To aInverser.nodes.nbnodes - 1
                contPrinc.nodes.x(i) = ensemblePts(i).X
                contPrinc.nodes.y(i) = ensemblePts(i).Y
            Next i
        End If

        ' Free borders are written at the front of the segment arrays, each flagged onborder.
        ' isBordLibre's scan depends on this layout, since it stops at the first segment not on
        ' the border.
        For i = 0 To ensembleBord.Count - 1
            contPrinc.segments.onborder(i) = True
            contPrinc.segments.startnode(i) = ensembleBord(i).numPA
            contPrinc.segments.endnode(i) = ensembleBord(i).numPB
        Next i
        inverser = contPrinc
    End Function
#End Region

#Region " function dimenGlob "
    ''' <summary>
    ''' calcul la diagonale de la géometrie
    ''' </summary>
    Private Function dimenGlob(ByVal sectionTemp As List(Of STR_SSection)) As Double
        ' These sentinels give an exact box only while every coordinate stays within ±1e8.
        Dim xmin As Double = 100000000
        Dim xmax As Double = -100000000
        Dim ymin As Double = 100000000
        Dim ymax As Double = -100000000
        Dim segPourCalcul As Boolean = False
        Dim i, j As Integer
        For i = 0 To sectionTemp.Count - 1
            For j = 0 To sectionTemp(i).ensemble_seg.Count - 1
                If sectionTemp(i).ensemble_seg(j).ligneMoy.point_A.X > xmax Then xmax = sectionTemp(i).ensemble_seg(j).ligneMoy.point_A.X
                If sectionTemp(i).ensemble_seg(j).ligneMoy.point_A.X < xmin Then xmin = sectionTemp(i).ensemble_seg(j).ligneMoy.point_A.X
                If sectionTemp(i).ensemble_seg(j).ligneMoy.point_A.Y > ymax Then ymax = sectionTemp(i).ensemble_seg(j).ligneMoy.point_A.Y
                If sectionTemp(i).ensemble_seg(j).ligneMoy.point_A.Y < ymin Then ymin = sectionTemp(i).ensemble_seg(j).ligneMoy.point_A.Y
                If sectionTemp(i).ensemble_seg(j).ligneMoy.point_B.X > xmax Then xmax = sectionTemp(i).ensemble_seg(j).ligneMoy.point_B.X
                If sectionTemp(i).ensemble_seg(j).ligneMoy.point_B.X < xmin Then xmin = sectionTemp(i).ensemble_seg(j).ligneMoy.point_B.X
                If sectionTemp(i).ensemble_seg(j).ligneMoy.point_B.Y > ymax Then ymax = sectionTemp(i).ensemble_seg(j).ligneMoy.point_B.Y
                If sectionTemp(i).ensemble_seg(j).ligneMoy.point_B.Y < ymin Then ymin = sectionTemp(i).ensemble_seg(j).ligneMoy.point_B.Y
                segPourCalcul = True
            Next j
        Next i
        ' With no segment at all the function returns its default 0. For example, endpoints (0,0)
        ' and (3,4) give Sqrt(9 + 16) = 5.
        If segPourCalcul Then
            dimenGlob = Sqrt((xmax - xmin) ^ 2 + (ymax - ymin) ^ 2)
        End If
    End Function
#End Region

#Region " Function discrArc "
    ''' <summary>
    ''' retourne le nombre de segements pour approximer un arc de 2PI
    ''' </summary>
    Private Function discrArc(ByVal dimax As Double, _
                              ByVal radius As Double) As Integer
        ' Rounds 100·radius/dimax to the nearest integer and clamps it to 6..50. Radius 10 with
        ' dimax 100 gives Int(10.5) = 10.
        Dim discr As Integer = max(6, min(50, Int(100 * radius / dimax + 0.5)))
        ' An arc whose radius is at most 2% of the size bypasses the clamp and gets Int(3.5) = 3.
        If radius / dimax <= 0.02 Then discr = Int(3.5)
        ' The count is scaled by Variables.LEVEL/2, rounded, and kept at least 3. The 10 above
        ' stays 10 at LEVEL 2 and becomes Int(20.5) = 20 at LEVEL 4.
        discr = max(3, Int(discr * Variables.LEVEL / 2 + 0.5))
        discrArc = discr
    End Function
#End Region

#Region " Function validChemin "
    ''' <summary>
    ''' valide le chemin
    ''' </summary>
    Private Function validChemin(ByVal cheminTest As STR_CHEMIN) As Boolean
        ' Actions are read from index 1, so on the first pass codeaction(i - 1) looks at index 0.
        Dim i As Integer = 0, nbact As Integer
        Dim nbOccur As Integer = 0, j As Integer = 0
        For i = 1 To cheminTest.nbactions
            'Vérifie que les segments on une longueur non nulle:
            If cheminTest.codeaction(i) = "SEGDR" Then
                ' Only a negative param1 is rejected here.
                If cheminTest.param1(i) < 0 Then Throw New Exception("La longueur du segment " & i & " est inférieur à 0")
            End If
            'Vérifie l'épaisseur des segements, et l'absence des branchements
            'pour les seciton fermées polylignes
            If cheminTest.sectionmince Then
                If cheminTest.param3(i) < 0 Then Throw New Exception("L'épaisseur du segment " & i & " est inférieur à 0")
                ' In a thin section, PTDEP is accepted only as the very first action.
                If cheminTest.codeaction(i) = "PTDEP" And i > 1 Then
                    Throw New Exception("L'action point de départ n'est pas disponible pour les sections minces")
                End If
            Else
                If cheminTest.codeaction(i) = "BRDEP" Or cheminTest.codeaction(i) = "BRARV" Then
                    Throw New Exception("L'action branchement n'est pas disponible pour les sections pleines")
                End If
            End If
            ' After a BRDEP, the next action, or the one after a single ROTAT, may not close the
            ' path, may not be a straight segment that is closed at once, and may not be an arc.
            If cheminTest.codeaction(i - 1) = "BRDEP" Then
                ' Look-ahead at i + 1 and i + 2 can run past the arrays. Only
                ' IndexOutOfRangeException is swallowed, so the validation exceptions thrown
                ' inside still reach the caller.
                Try
                    If cheminTest.codeaction(i) = "FRMCHM" Then Throw New Exception("L'action branchement de départ ne peut pas être suivie directement par l'action fermer chemin (action " & i - 1 & ")")
                    If cheminTest.codeaction(i) = "ROTAT" Then
                        If cheminTest.codeaction(i + 1) = "FRMCHM" Then Throw New Exception("L'action branchement de départ ne peut pas être suivie directement par l'action fermer chemin (action " & i - 1 & ")")
                    End If
                    ' InStr matches a substring, so any code containing SEGDR, and below any code
                    ' containing ARCL, counts. Its non-zero position converts to True.
                    If InStr(cheminTest.codeaction(i), "SEGDR") Then
                        If cheminTest.codeaction(i + 1) = "FRMCHM" Then Throw New Exception("Deux segments se superposent (actions " & i & " et " & i + 1 & ")")
                    ElseIf cheminTest.codeaction(i) = "ROTAT" Then
                        If InStr(cheminTest.codeaction(i + 1), "SEGDR") Then
                            If cheminTest.codeaction(i + 2) = "FRMCHM" Then Throw New Exception("Deux segments se superposent (actions " & (i + 1) & " et " & i + 2 & ")")
                        End If
                    End If
                    If InStr(cheminTest.codeaction(i), "ARCL") Then Throw New Exception("L'action arc de cerlce n'est pas autorisée après un branchement (action " & i & ")")
                    If cheminTest.codeaction(i) = "ROTAT" Then
                        If InStr(cheminTest.codeaction(i + 1), "ARCL") Then Throw New Exception("L'action arc de cerlce n'est pas autorisée après un branchement (action " & i + 1 & ")")
                    End If
                Catch ex As IndexOutOfRangeException
                    'Rien à faire
                End Try
            End If
        Next
        ' False is the only value returned; a path is accepted simply by not throwing.
        Return False
    End Function
#End Region

#Region " Function isBordLibre "
    ''' <summary>
    ''' indique si le bord est libre avec un retour vrai ou faux
    ''' </summary>
    Private Function isBordLibre(ByVal contFunct As SectionProperties.STR_CONTOUR, _
                                 ByVal numPa As Integer, _
                                 ByVal numPb As Integer) As Boolean
        ' libre starts False, which is the result when no matching segment is found.
        Dim i As Integer = -1, libre As Boolean

        ' Running past the end of the segment arrays, or meeting arrays that were never allocated,
        ' lands in the Catch and yields False.
        Try
            Do
                i = i + 1

                ' And binds tighter than Or, so the pair matches in either direction.
                If contFunct.segments.endnode(i) = numPa And contFunct.segments.startnode(i) = numPb Or _
                   contFunct.segments.endnode(i) = numPb And contFunct.segments.startnode(i) = numPa Then
                    ' Only segment 0 can match while not on the border, because later segments are
                    ' reached only after an onborder one. This test therefore decides the result
                    ' for that first segment.
                    If contFunct.segments.onborder(i) Then libre = True
                    Exit Do
                End If
            Loop While contFunct.segments.onborder(i)
        Catch e As Exception
            libre = False
        End Try

        Return libre
    End Function
#End Region
#End Region
End Class
End Namespace
