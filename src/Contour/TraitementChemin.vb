Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop.Excel
Imports SectionProperties
Imports System.Windows.Forms
Namespace Contour
Partial Public Class TraitementChemin
    Private _chemin As STR_CHEMIN
    Private _ligneMoyenne As STR_CONTOUR
    Private _pointeur() As STR_Pointeur
    Private dimGlob As Double

    Public Property Chemin() As STR_CHEMIN
        Get
            Return _chemin
        End Get
        Set(ByVal value As STR_CHEMIN)
            _chemin = value
        End Set
    End Property

    Public Property LigneMoyenne() As STR_CONTOUR
        Get
            Return _ligneMoyenne
        End Get
        Set(ByVal value As STR_CONTOUR)
            _ligneMoyenne = value
        End Set
    End Property

    Public Property Pointeurs() As STR_Pointeur()
        Get
            Return _pointeur
        End Get
        Set(ByVal value As STR_Pointeur())
            _pointeur = value
        End Set
    End Property

#Region "CREATION DU CONTOUR"

#Region "TRAITEMENT FINAL"
    ''' <summary>
    ''' Returns the closed contour, 1-based with slot 0 as filler. On failure it returns an empty
    ''' contour and sets Chemin.erreur.
    ''' </summary>
    Public Function creerContour() As STR_CONTOUR
        'Creation du contour final à partir de la source,de la ligne moyenne
        Dim cont As STR_CONTOUR = New STR_CONTOUR
        Dim Ssection As List(Of STR_SSection) = New List(Of STR_SSection)
        Dim i As Integer, k As Integer, nbseg As Integer
        Dim contourAInverser As STR_CONTOUR
        Dim listeCont As List(Of STR_CONTOUR) = New List(Of STR_CONTOUR)
        Dim sensHorNeg As Boolean = False
        Dim Aire As Double = 0
        Dim chem As STR_CHEMIN

        ' The error text is cleared before validation so a message from an earlier call does not
        ' survive a successful run.
        chem = Chemin
        chem.erreur = ""
        Chemin = chem

        Try
            validChemin(Chemin)
            Ssection = creerSection()

            'On copie ensuite les valeurs de la ligne moyenne
            Dim nbSS As Integer = Ssection.Count
            Dim LiMo As STR_CONTOUR = New STR_CONTOUR
            Dim Sed As Integer = 0
            Dim Snodes As Integer = 0
            ' Each sub-section is an open chain of n segments and n + 1 nodes. Sub-sections of 3
            ' and 2 segments give Sed = 5 and Snodes = 7.
            For i = 1 To nbSS
                Sed = Sed + Ssection(i - 1).ensemble_seg.Count
                Snodes = Snodes + Ssection(i - 1).ensemble_seg.Count + 1
            Next i

            LiMo.nodes.nbnodes = Snodes
            LiMo.segments.nbsegments = Sed
            ' Index 0 is left unused; nodes and segments are filled from 1.
            ReDim LiMo.nodes.onborder(0 To Snodes)
            ReDim LiMo.nodes.x(0 To Snodes)
            ReDim LiMo.nodes.y(0 To Snodes)
            ReDim LiMo.segments.onborder(0 To Sed)
            ReDim LiMo.segments.endnode(0 To Sed)
            ReDim LiMo.segments.startnode(0 To Sed)

            Snodes = 0
            Sed = 0
            For i = 1 To nbSS
                For k = 1 To Ssection(i - 1).ensemble_seg.Count
                    Try
                        Snodes = Snodes + 1
                        Sed = Sed + 1
                        LiMo.nodes.x(Snodes) = Ssection(i - 1).ensemble_seg(k - 1).ligneMoy.point_A.X
                        LiMo.nodes.y(Snodes) = Ssection(i - 1).ensemble_seg(k - 1).ligneMoy.point_A.Y
                        LiMo.segments.startnode(Sed) = Snodes
                        ' The end node is the next node, filled either as the next segment's start
                        ' or as the closing point after the loop.
                        LiMo.segments.endnode(Sed) = Snodes + 1
                    Catch ex As Exception
                        Exit For
                    End Try
                Next 'k
                Try
                    Snodes = Snodes + 1
                    ' After a full pass k is Count + 1, so k - 2 is the last segment, whose
                    ' point_B closes this sub-section's chain.
                    LiMo.nodes.x(Snodes) = Ssection(i - 1).ensemble_seg(k - 2).ligneMoy.point_B.X
                    LiMo.nodes.y(Snodes) = Ssection(i - 1).ensemble_seg(k - 2).ligneMoy.point_B.Y
                Catch ex As Exception
                End Try
            Next 'i
            'J'ai besoin de copier pour faire comprendre a VB une affectation, changement sans copie
            LigneMoyenne = LiMo

            ' Thin-walled sections build two contours per sub-section from its segments; solid
            ' sections build one outline per sub-section.
            If Chemin.sectionmince = True Then
                dimGlob = dimenGlob(Ssection)
                For i = 0 To Ssection.Count - 1 'Pour les sous sections
                    Dim contDroit As STR_CONTOUR = creerPointsContourSSect(Ssection(i).ensemble_seg, False, Ssection(i).section_fermee)
                    Ssection(i).cont.Add(contDroit) 'Contour droit rentre en premier dans la liste, contour ligne moy ensuite
                    contDroit = creerPointsContourSSect(Ssection(i).ensemble_seg, True, Ssection(i).section_fermee)
                    Ssection(i).cont.Add(contDroit)

                    'On retourne la liste de points du contour extérieur pour que l'aire soit positive
                    'pour ces sous sections 
                    If Ssection(i).section_fermee = True Then
                        Dim ext As Integer = 0
                        'recherche du contour extérieur
                        ext = rechercheContExt(Ssection, i, False)
                        ' The list holds exactly the two contours just added, so reversing it puts
                        ' the exterior one first.
                        If ext <> 0 Then Ssection(i).cont.Reverse()
                    End If

                    'section @ ouverte -> creation d'un segment permettant de la fermer 
                    If Ssection(i).section_fermee = False And Ssection(i).section_fermante = False Then
                        Dim recCont As STR_SSection = Ssection(i)
                        ' An open sub-section that does not close another one merges its two
                        ' contours into one closed outline, and only that outline is kept.
                        recCont.cont.Item(0) = contourSectionOuverte(recCont.cont.Item(0), recCont.cont.Item(1))
                        recCont.cont.Remove(recCont.cont.Item(1))
                        Ssection(i) = recCont
                    End If
                Next 'i

                'Pour tout sauf sect mince multiples fermees
                If Ssection.Count = 1 Then
                    'On contrôle juste le sens de la boucle, sans se soucier 
                    'd'éventuels trous
                    For k = 0 To Ssection(0).cont.Count - 1
                        Aire = AireChemin(Ssection(0).cont(k))
                        ' By the sign convention, the exterior contour must have positive area and
                        ' holes negative, so each is inverted when its sign is wrong.
                        If k = 0 Then
                            'cont ext
                            If Aire < 0 Then Ssection(0).cont(k) = inverser(Ssection(0).cont(k), Ssection(0).section_fermee)
                        Else
                            'cont int (trous)
                            If Aire > 0 Then Ssection(0).cont(k) = inverser(Ssection(0).cont(k), Ssection(0).section_fermee)
                        End If
                    Next k
                    cont = creerContourFinal(Ssection(0))
                ElseIf Ssection.Count > 1 Then
                    Dim Extinter As Integer = 0
                    For i = 0 To Ssection.Count - 1
                        If Ssection(i).section_fermee = True Then
                            Extinter = rechercheContExt(Ssection, i, False)
                            For k = 0 To Ssection(i).cont.Count - 1
                                Aire = AireChemin(Ssection(i).cont(k))
                                ' Contours of a closed sub-section are not reordered here, so the
                                ' exterior is matched by the index found rather than assumed at 0.
                                If k = Extinter Then
                                    'cont ext 
                                    If Aire < 0 Then Ssection(i).cont(k) = inverser(Ssection(i).cont(k), Ssection(i).section_fermee)
                                Else
                                    'cont int (trous)
                                    If Aire > 0 Then Ssection(i).cont(k) = inverser(Ssection(i).cont(k), Ssection(i).section_fermee)
                                End If
                            Next k
                        End If
                    Next i

                    dimGlob = dimenGlob(Ssection)
                    'Section section mince : on assemble
                    Dim SsMince As STR_SSection = nouvAssemblerSsection(Ssection)
                    Extinter = rechercheContExt_SectMince(SsMince)
                    If Extinter <> 0 Then
                        'Le contour ext est le premier
                        SsMince.cont.Insert(0, SsMince.cont.Item(Extinter))
                        SsMince.cont.RemoveAt(Extinter + 1)
                    End If
                    'Maintenant que nous avons le contour extérieur en premier dans la liste
                    'du ss mince, parcours du tableau
                    For k = 0 To SsMince.cont.Count - 1
                        Aire = AireChemin(SsMince.cont(k))
                        If k = 0 Then
                            If Aire < 0 Then SsMince.cont(k) = inverser(SsMince.cont(k), SsMince.section_fermee)
                            'Si on le fait alors que l'on a déjà le bon sens, le tableau
                            'des points parcourt le contour dans le mauvais sens,
                            'on obtient alors un contour ext alors négatif
                            Aire = AireChemin(SsMince.cont(k))
                        Else
                            ' Holes of the assembled section are inverted as closed loops whatever
                            ' the section's own closed flag.
                            If Aire > 0 Then SsMince.cont(k) = inverser(SsMince.cont(k), True)
                            Aire = AireChemin(SsMince.cont(k))
                        End If
                    Next k
                    cont = creerContourFinal(SsMince)
                End If
            Else
                For i = 0 To Ssection.Count - 1
                    Dim recCont As STR_SSection = Ssection(i)
                    Dim PointsCont As STR_CONTOUR = creerPointsContouSectPl(Ssection(i).ensemble_seg, Ssection(i).section_fermee)
                    If PointsCont.nodes.nbnodes <> 0 Then
                        'Si ensemble_seg non Null : on rajoute le cont
                        recCont = Ssection(i)
                        recCont.cont.Add(PointsCont)
                        Ssection(i) = recCont
                    End If
                    'ON AFFECTE NOTHING CAR STRUCT & ou ENSEMBLE_SEG NON EGAUX A CAUSE DE ENSEMBLE_SEG
                    recCont.cont = Nothing
                Next i

                Dim pointExt As Integer = 0
                pointExt = rechercheContExt(Ssection, -1, True)
                If Ssection.Count > 0 Then
                    'Le contour ext est le premier
                    Ssection.Insert(0, Ssection(pointExt))
                    Ssection.RemoveAt(pointExt + 1)
                End If

                'Test du sens pour toutes les sous sections
                For i = 0 To Ssection.Count - 1
                    ' Only cont(0) of each sub-section is checked; after reordering, the first
                    ' sub-section holds the exterior.
                    Aire = AireChemin(Ssection(i).cont(0)) 'contrôle du sens de la boucle
                    If i = 0 Then
                        If Aire < 0 Then Ssection(i).cont(0) = inverser(Ssection(i).cont(0), Ssection(i).section_fermee)
                    Else
                        If Aire > 0 Then Ssection(i).cont(0) = inverser(Ssection(i).cont(0), Ssection(i).section_fermee)
                    End If
                Next i

                cont = creerContourPl(Ssection)
            End If

            'Agrandissement du tableau contour pour qu'il mesure X -1
            'On avait oublié le 0 et le 1, on agrandit donc le tableau
            ReDim Preserve cont.nodes.onborder(0 To cont.nodes.nbnodes)
            ReDim Preserve cont.nodes.x(0 To cont.nodes.nbnodes)
            ReDim Preserve cont.nodes.y(0 To cont.nodes.nbnodes)
            ReDim Preserve cont.segments.onborder(0 To cont.segments.nbsegments)
            ReDim Preserve cont.segments.startnode(0 To cont.segments.nbsegments)
            ReDim Preserve cont.segments.endnode(0 To cont.segments.nbsegments)

            'Decalage de 1 de toutes les valeurs
            For i = cont.nodes.nbnodes - 1 To 0 Step -1
                cont.nodes.x(i + 1) = cont.nodes.x(i)
                cont.nodes.y(i + 1) = cont.nodes.y(i)
                cont.nodes.onborder(i + 1) = True
            Next i
            For i = cont.segments.nbsegments - 1 To 0 Step -1
                cont.segments.endnode(i + 1) = cont.segments.endnode(i)
                cont.segments.startnode(i + 1) = cont.segments.startnode(i)
                cont.segments.onborder(i + 1) = True
            Next i
            cont.nodes.x(0) = 0
            cont.nodes.y(0) = 0
            cont.nodes.onborder(0) = True
            cont.segments.endnode(0) = 0
            cont.segments.startnode(0) = 0
            cont.segments.onborder(0) = True

        Catch ex As Exception
            chem = Chemin
            chem.erreur = ex.Message
            Chemin = chem
            cont = New STR_CONTOUR
            Return cont 'en cas d'erreur : chemin non refermé par exemple ...
        End Try

        ' When there is no error but no nodes, the result is a single node at index 1: at the
        ' start point when the first action is PTDEP, otherwise at the origin. Segments stay
        ' empty.
        If cont.nodes.nbnodes = 0 Then
            'cas geometrie & pas sol ponctuels
            cont.nodes.nbnodes = 1
            ReDim cont.nodes.onborder(0 To 1)
            ReDim cont.nodes.x(0 To 1)
            ReDim cont.nodes.y(0 To 1)
            cont.nodes.onborder(1) = True
            If Chemin.codeaction(1) = "PTDEP" Then
                cont.nodes.x(1) = Chemin.param1(1)
                cont.nodes.y(1) = Chemin.param2(1)
            Else
                cont.nodes.x(1) = 0
                cont.nodes.y(1) = 0
            End If
        End If
        Return cont
    End Function

#End Region

#End Region


End Class
End Namespace
