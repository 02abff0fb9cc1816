' Builds the contour of one sub-section from its mean-line segments. It walks one offset side of
' each segment: the inner lines when inter is True, the outer lines otherwise. Consecutive offset
' lines are joined by their intersection, by a bridge between their ends, or by a step where the
' wall thickness changes. Points collect in liste_noeuds, and bords records the node-index pairs
' of the bridging edges. Both are then copied into an STR_CONTOUR whose segments link consecutive
' nodes. With sect_ferm the last segment is joined back to the first and the list is rotated;
' otherwise the last offset end point ends an open chain.
Imports System.Data.OleDb
Imports System.Math
Imports SectionProperties
Imports SectionProperties.Div_Maths

Namespace Contour
Partial Public Class TraitementChemin

#Region "Méthodes"

	''' <summary>
	''' Créer les points de contour d'une section à partir de la ligne moyenne
	''' </summary>
	''' <param name="segments">Liste des segments de la ligne moyenne</param>
	Private Function creerPointsContourSSect(ByVal segments As List(Of STR_SegDr), ByVal inter As Boolean, ByVal sect_ferm As Boolean) As STR_CONTOUR
		' Initialisation des paramètres
		Dim contourSect As New STR_CONTOUR
		' Contour points in output order; bords refers to indices in this list, so every removal
		' or front insertion below shifts what those indices point at.
		Dim liste_noeuds As New List(Of STR_Point)
		' Set only when the last segment is joined back to the first; it triggers the rotation of
		' the list after the walk.
		Dim boucle_fermee As Boolean = False
		' Raised when a junction needs a step between offset lines of different thickness instead
		' of a plain intersection; cleared again once that step is added.
		Dim voile_coude As Boolean = False

		' Variable contenant les informations concernant les bords
		Dim bords As New List(Of STR_Bord)
		' Bord being assembled: numPA and numPB are node indices of a bridging edge, added to
		' bords once both ends are known.
		Dim bord As New STR_Bord

		' Compteurs et résultats de l'intersection
		Dim cpt_S As Integer
		' cpt_S_2 + 1 indexes the next segment and cpt_S_3 the current one, which can move back
		' when the intersection falls behind it.
		Dim cpt_S_2 As Integer
		Dim cpt_S_3 As Integer
		' Results of intersection for the current and next line, read against 0 and 1; the
		' sentinels -10^7 (ends already meet), 10^8 (same direction) and NaN (zero-length next
		' segment) bypass that reading.
		Dim t1 As Double
		Dim t2 As Double
		Dim inter_ok As Boolean
		Dim Pt_int As STR_Point

		' Décalage du premier point
		If inter Then
			liste_noeuds.Add(segments(0).ligneInt.point_A)
		Else
			liste_noeuds.Add(segments(0).ligneExt.point_A)
		End If
		' Count of nodes added, kept in step with liste_noeuds; used only to trim the front of the
		' list when the walk overshoots.
		Dim nbr_X As Integer = 1

		' Recherche de l'intersection entre le segment précedent et le segment suivant
		For cpt_S = 0 To segments.Count - 1
			' At the last segment a closed section wraps to segment 0, since cpt_S_2 = -1 makes
			' cpt_S_2 + 1 = 0; an open one stops here and its end point is added after the loop.
			If cpt_S = segments.Count - 1 Then
				If sect_ferm Then
					cpt_S_2 = -1
					boucle_fermee = True
				Else
					Exit For
				End If
			Else
				cpt_S_2 = cpt_S
			End If

			cpt_S_3 = cpt_S
			Dim repeat As Boolean = False

			Do
				' A zero-length next segment gives NaN, which fails every comparison below, so no
				' point is added for this junction.
				If segments(cpt_S_2 + 1).longueur = 0 Then t1 = Double.NaN : t2 = Double.NaN : Exit Do
				' Définition des paramètres
				Dim dist_S_C_int_pre As Double = 0
				Dim dist_S_C_int_suiv As Double = 0
				Dim dist_S_C_ext_pre As Double = 0
				Dim dist_S_C_min As Double = 0

				' Calcul des distances entre les centres des segments
				If inter Then
					dist_S_C_int_pre = Sqrt((segments(cpt_S_3).ligneInt.point_B.X - segments(cpt_S_2 + 1).ligneInt.point_A.X) ^ 2 + (segments(cpt_S_3).ligneInt.point_B.Y - segments(cpt_S_2 + 1).ligneInt.point_A.Y) ^ 2)
					dist_S_C_int_suiv = Sqrt((segments(cpt_S_3).ligneInt.point_B.X - segments(cpt_S_3).ligneInt.point_A.X) ^ 2 + (segments(cpt_S_3).ligneInt.point_B.Y - segments(cpt_S_3).ligneInt.point_A.Y) ^ 2)
					dist_S_C_ext_pre = Sqrt((segments(cpt_S_2 + 1).ligneInt.point_B.X - segments(cpt_S_2 + 1).ligneInt.point_A.X) ^ 2 + (segments(cpt_S_2 + 1).ligneInt.point_B.Y - segments(cpt_S_2 + 1).ligneInt.point_A.Y) ^ 2)
				Else
					dist_S_C_int_pre = Sqrt((segments(cpt_S_3).ligneExt.point_B.X - segments(cpt_S_2 + 1).ligneExt.point_A.X) ^ 2 + (segments(cpt_S_3).ligneExt.point_B.Y - segments(cpt_S_2 + 1).ligneExt.point_A.Y) ^ 2)
					dist_S_C_int_suiv = Sqrt((segments(cpt_S_3).ligneExt.point_B.X - segments(cpt_S_3).ligneExt.point_A.X) ^ 2 + (segments(cpt_S_3).ligneExt.point_B.Y - segments(cpt_S_3).ligneExt.point_A.Y) ^ 2)
					dist_S_C_ext_pre = Sqrt((segments(cpt_S_2 + 1).ligneExt.point_B.X - segments(cpt_S_2 + 1).ligneExt.point_A.X) ^ 2 + (segments(cpt_S_2 + 1).ligneExt.point_B.Y - segments(cpt_S_2 + 1).ligneExt.point_A.Y) ^ 2)
				End If
				dist_S_C_min = Min(dist_S_C_int_suiv, dist_S_C_ext_pre)

				' Detection si la ligne moyenne est 2 fois dans un segment
				If dist_S_C_int_pre < (dist_S_C_min / 1000) Then
					t1 = -10 ^ 7
					t2 = -10 ^ 7
					voile_coude = False
					Exit Do
				End If

				' Calcul de l'intersection
				If Round(segments(cpt_S_2 + 1).direction, 0) = Round(segments(cpt_S_3).direction, 0) Then
					t1 = 10 ^ 8
					t2 = 10 ^ 8
					Exit Do
				Else
					If inter Then
						intersection(segments(cpt_S_3).ligneInt.point_A, segments(cpt_S_3).ligneInt.point_B, segments(cpt_S_2 + 1).ligneInt.point_A, segments(cpt_S_2 + 1).ligneInt.point_B, t1, t2, inter_ok, Pt_int)
					Else
						intersection(segments(cpt_S_3).ligneExt.point_A, segments(cpt_S_3).ligneExt.point_B, segments(cpt_S_2 + 1).ligneExt.point_A, segments(cpt_S_2 + 1).ligneExt.point_B, t1, t2, inter_ok, Pt_int)
					End If
				End If

				' Voie la verification si on ajoute l'intersection
				If segments(cpt_S_3).nbr_seg_cercle = 0 And segments(cpt_S_2 + 1).nbr_seg_cercle = 0 Then
					If t1 < 0 Or t2 > 1 Then

					End If
				ElseIf segments(cpt_S_3).nbr_seg_cercle = 0 And Not (segments(cpt_S_2 + 1).nbr_seg_cercle = 0) Then
					If Round(segments(cpt_S_2 + 1).direction / 25, 0) = Round(segments(cpt_S_3).direction / 25, 0) Then
						voile_coude = True
						Exit Do
					ElseIf t1 < 0.5 Or t1 > 2 Then
						voile_coude = True
						Exit Do
					End If
				ElseIf Not (segments(cpt_S_3).nbr_seg_cercle = 0) And segments(cpt_S_2 + 1).nbr_seg_cercle = 0 Then
					If Round(segments(cpt_S_2 + 1).direction / 25, 0) = Round(segments(cpt_S_3).direction / 25, 0) Then
						voile_coude = True
						Exit Do
					ElseIf t2 > 0.5 Or t1 < -1 Then

					End If
				ElseIf Not (segments(cpt_S_3).nbr_seg_cercle = 0) And Not (segments(cpt_S_2 + 1).nbr_seg_cercle = 0) Then
					' Between two segments that both have nbr_seg_cercle, the step is used only
					' when their thicknesses differ.
					If Not (segments(cpt_S_3).epaisseur = segments(cpt_S_2 + 1).epaisseur) Then
						If Round(segments(cpt_S_2 + 1).direction / 40, 0) = Round(segments(cpt_S_3).direction / 40, 0) Then
							voile_coude = True
							Exit Do
						End If
					End If
				End If

				' Vérification si le segment est bien en dessous de la ligne pour ne pas créer d'intersections fantômes
				If t1 < 0 And t2 < 0 Then
					If cpt_S_3 > 0 Then
						cpt_S_3 += -1
						liste_noeuds.Remove(liste_noeuds(liste_noeuds.Count - 1))
						nbr_X += -1
					Else
						cpt_S_2 += 1
						cpt_S += 1
					End If
					repeat = True
				ElseIf t1 < 0 And t2 >= 0 And t2 < 1 Then
					If cpt_S_3 > 0 Then
						cpt_S_3 += -1
						liste_noeuds.Remove(liste_noeuds(liste_noeuds.Count - 1))
						nbr_X += -1
					Else
						cpt_S_2 += 1
						cpt_S += 1
					End If
					repeat = True
				ElseIf t1 < 0 And t2 >= 1 Then
					If cpt_S_3 > 0 Then
						cpt_S_3 += -1
						liste_noeuds.Remove(liste_noeuds(liste_noeuds.Count - 1))
						nbr_X += -1
						cpt_S_2 += 1
						cpt_S += 1
					Else
						cpt_S_2 += 1
						cpt_S += 1
					End If
					repeat = True
				ElseIf t1 >= 0 And t1 < 1 And t2 >= 1 Then
					cpt_S_2 += 1
					cpt_S += 1
					repeat = True
				ElseIf t1 >= 1 And t2 >= 1 Then
					cpt_S_2 += 1
					cpt_S += 1
					repeat = True
				Else
					repeat = False
				End If
			Loop While repeat

			' Ajout du ou des points
			If voile_coude Then
				Dim Pt_voile As New STR_Point
				Dim dist_A As Double
				Dim denominateur_A As Double
				Dim denominateur_B As Double
				Dim dist_min As Double
				Dim alle2 As Double
				Dim dist_min_1 As Double
				Dim dist_min_2 As Double
				Dim dist_min_3 As Double
				' Thicker current segment: its offset end is kept, and the jog runs to where its
				' end cap meets the next offset line. The jog is kept only if longer than 1/25 of
				' the shorter line; for example, lengths 100 and 50 need more than 2.
				If segments(cpt_S_3).epaisseur > segments(cpt_S_2 + 1).epaisseur Then
					If inter Then
						intersection(segments(cpt_S_3).ligneMoy.point_B, segments(cpt_S_3).ligneInt.point_B, segments(cpt_S_2 + 1).ligneInt.point_A, segments(cpt_S_2 + 1).ligneInt.point_B, t1, t2, inter_ok, Pt_int)
						liste_noeuds.Add(segments(cpt_S_3).ligneInt.point_B)
						dist_A = Sqrt((segments(cpt_S_3).ligneInt.point_B.X - Pt_int.X) ^ 2 + (segments(cpt_S_3).ligneInt.point_B.Y - Pt_int.Y) ^ 2)
						denominateur_A = Sqrt((segments(cpt_S_3).ligneInt.point_B.X - segments(cpt_S_3).ligneInt.point_A.X) ^ 2 + (segments(cpt_S_3).ligneInt.point_B.Y - segments(cpt_S_3).ligneInt.point_A.Y) ^ 2)
						denominateur_B = Sqrt((segments(cpt_S_2 + 1).ligneInt.point_B.X - segments(cpt_S_2 + 1).ligneInt.point_A.X) ^ 2 + (segments(cpt_S_2 + 1).ligneInt.point_B.Y - segments(cpt_S_2 + 1).ligneInt.point_A.Y) ^ 2)
					Else
						intersection(segments(cpt_S_3).ligneMoy.point_B, segments(cpt_S_3).ligneExt.point_B, segments(cpt_S_2 + 1).ligneExt.point_A, segments(cpt_S_2 + 1).ligneExt.point_B, t1, t2, inter_ok, Pt_int)
						liste_noeuds.Add(segments(cpt_S_3).ligneExt.point_B)
						dist_A = Sqrt((segments(cpt_S_3).ligneExt.point_B.X - Pt_int.X) ^ 2 + (segments(cpt_S_3).ligneExt.point_B.Y - Pt_int.Y) ^ 2)
						denominateur_A = Sqrt((segments(cpt_S_3).ligneExt.point_B.X - segments(cpt_S_3).ligneExt.point_A.X) ^ 2 + (segments(cpt_S_3).ligneExt.point_B.Y - segments(cpt_S_3).ligneExt.point_A.Y) ^ 2)
						denominateur_B = Sqrt((segments(cpt_S_2 + 1).ligneExt.point_B.X - segments(cpt_S_2 + 1).ligneExt.point_A.X) ^ 2 + (segments(cpt_S_2 + 1).ligneExt.point_B.Y - segments(cpt_S_2 + 1).ligneExt.point_A.Y) ^ 2)
					End If
					dist_min = Min(denominateur_A, denominateur_B)
					nbr_X += 1
					If dist_A > dist_min / 25 Then
						bord.numPA = liste_noeuds.Count - 1
						liste_noeuds.Add(Pt_int)
						nbr_X += 1
						bord.numPB = liste_noeuds.Count - 1
						bords.Add(bord)
						bord = New STR_Bord
					End If
				Else
					' Thinner or equal current segment: the next start cap cuts the current offset
					' line. The cut point is added only beyond 1/25 of the shorter length, and the
					' bord only beyond 1/100; for example, 80 and 120 give 3.2 and 0.8, so a
					' distance of 2 adds no cut point but still bridges.
					If inter Then
						intersection(segments(cpt_S_3).ligneInt.point_A, segments(cpt_S_3).ligneInt.point_B, segments(cpt_S_2 + 1).ligneMoy.point_A, segments(cpt_S_2 + 1).ligneInt.point_A, t1, t2, inter_ok, Pt_int)
						dist_min_2 = Sqrt((segments(cpt_S_3).ligneInt.point_B.X - segments(cpt_S_3).ligneInt.point_A.X) ^ 2 + (segments(cpt_S_3).ligneInt.point_B.Y - segments(cpt_S_3).ligneInt.point_A.Y) ^ 2)
						dist_min_3 = Sqrt((segments(cpt_S_2 + 1).ligneInt.point_B.X - segments(cpt_S_2 + 1).ligneInt.point_A.X) ^ 2 + (segments(cpt_S_2 + 1).ligneInt.point_B.Y - segments(cpt_S_2 + 1).ligneInt.point_A.Y) ^ 2)
						dist_min_1 = Sqrt((segments(cpt_S_2 + 1).ligneInt.point_A.X - Pt_int.X) ^ 2 + (segments(cpt_S_2 + 1).ligneInt.point_A.Y - Pt_int.Y) ^ 2)
					Else
						intersection(segments(cpt_S_3).ligneExt.point_A, segments(cpt_S_3).ligneExt.point_B, segments(cpt_S_2 + 1).ligneMoy.point_A, segments(cpt_S_2 + 1).ligneExt.point_A, t1, t2, inter_ok, Pt_int)
						dist_min_1 = Sqrt((segments(cpt_S_2 + 1).ligneExt.point_A.X - Pt_int.X) ^ 2 + (segments(cpt_S_2 + 1).ligneExt.point_A.Y - Pt_int.Y) ^ 2)
						dist_min_2 = Sqrt((segments(cpt_S_3).ligneExt.point_B.X - segments(cpt_S_3).ligneExt.point_A.X) ^ 2 + (segments(cpt_S_3).ligneExt.point_B.Y - segments(cpt_S_3).ligneExt.point_A.Y) ^ 2)
						dist_min_3 = Sqrt((segments(cpt_S_2 + 1).ligneExt.point_B.X - segments(cpt_S_2 + 1).ligneExt.point_A.X) ^ 2 + (segments(cpt_S_2 + 1).ligneExt.point_B.Y - segments(cpt_S_2 + 1).ligneExt.point_A.Y) ^ 2)
					End If
					alle2 = Min(dist_min_2, dist_min_3)
					' The bord starts by default at the last node already in the list, which is
					' used when the cut point is too close to be added.
					bord.numPA = liste_noeuds.Count - 1
					If dist_min_1 > alle2 / 25 Then
						liste_noeuds.Add(Pt_int)
						bord.numPA = liste_noeuds.Count - 1
						nbr_X += 1
					End If

					If inter Then
						liste_noeuds.Add(segments(cpt_S_2 + 1).ligneInt.point_A)
					Else
						liste_noeuds.Add(segments(cpt_S_2 + 1).ligneExt.point_A)
					End If
					nbr_X += 1

					If dist_min_1 > alle2 / 100 Then
						bord.numPB = liste_noeuds.Count - 1
						bords.Add(bord)
					End If
					bord = New STR_Bord
				End If
				voile_coude = False
			ElseIf t1 >= 10 ^ 7 And t2 >= 10 ^ 7 Then
				If inter Then
					liste_noeuds.Add(segments(cpt_S_3).ligneInt.point_B)
				Else
					liste_noeuds.Add(segments(cpt_S_3).ligneExt.point_B)
				End If
				nbr_X += 1
				bord.numPA = liste_noeuds.Count - 1
				If cpt_S = segments.Count - 1 Then
					If inter Then
						liste_noeuds.Insert(0, segments(0).ligneInt.point_A)
					Else
						liste_noeuds.Insert(0, segments(0).ligneExt.point_A)
					End If
				Else
					If inter Then
						liste_noeuds.Add(segments(cpt_S_3 + 1).ligneInt.point_A)
					Else
						liste_noeuds.Add(segments(cpt_S_3 + 1).ligneExt.point_A)
					End If

				End If
				bord.numPB = liste_noeuds.Count - 1
				bords.Add(bord)
				nbr_X += 1
			ElseIf t1 = -10 ^ 7 And t2 = -10 ^ 7 Then
				If cpt_S = segments.Count - 1 Then
					If inter Then
						liste_noeuds.Insert(0, segments(0).ligneInt.point_A)
					Else
						liste_noeuds.Insert(0, segments(0).ligneExt.point_A)
					End If
				Else
					If inter Then
						liste_noeuds.Add(segments(cpt_S_3 + 1).ligneInt.point_A)
					Else
						liste_noeuds.Add(segments(cpt_S_3 + 1).ligneExt.point_A)
					End If
				End If
				nbr_X += 1
			ElseIf t1 >= 0 And t1 < 1 And t2 < 0 Then
				liste_noeuds.Add(Pt_int)
				nbr_X += 1
			ElseIf t1 >= 1 And t2 < 0 Then
				liste_noeuds.Add(Pt_int)
				nbr_X += 1
			ElseIf t1 >= 0 And t1 < 1 And t2 >= 0 And t2 < 1 Then
				liste_noeuds.Add(Pt_int)
				nbr_X += 1
			ElseIf t1 >= 1 And t2 >= 0 And t2 <= 1 Then
				liste_noeuds.Add(Pt_int)
				nbr_X += 1
			ElseIf t1 >= 1 And t2 >= 1 Then
				If inter Then
					liste_noeuds.Add(segments(cpt_S_3).ligneInt.point_B)
					liste_noeuds.Add(segments(cpt_S_3 + 1).ligneInt.point_A)
				Else
					liste_noeuds.Add(segments(cpt_S_3).ligneExt.point_B)
					liste_noeuds.Add(segments(cpt_S_3 + 1).ligneExt.point_A)
				End If
				nbr_X += 2
			ElseIf t1 < 0 And t2 < 0 Then
				If inter Then
					liste_noeuds.Add(segments(cpt_S_3).ligneInt.point_B)
					liste_noeuds.Add(segments(cpt_S_3 + 1).ligneInt.point_A)
				Else
					liste_noeuds.Add(segments(cpt_S_3).ligneExt.point_B)
					liste_noeuds.Add(segments(cpt_S_3 + 1).ligneExt.point_A)
				End If
				nbr_X += 2
			End If
		Next

		' Brings the counter back to the last segment handled: after a normal run it equals
		' segments.Count - 1, and each skip at the wrap adds one.
		cpt_S += -1

		' Verifie si il y a un trop plein de points
		If cpt_S > segments.Count Then
			nbr_X += -(cpt_S - (segments.Count - 1))
			For cpt_S_3 = 0 To nbr_X
				liste_noeuds.Remove(liste_noeuds(0))
			Next
			For cpt_S = bords.Count - 1 To 0 Step -1
				bord.numPA = bords(cpt_S).numPA - nbr_X - 1
				bord.numPB = bords(cpt_S).numPB - nbr_X - 1
				If bord.numPA < 0 Then
					bords.Remove(bords(cpt_S))
				Else
					bords(cpt_S) = bord
				End If
			Next
		End If

		' An open chain ends on the last segment's offset end point, which no junction adds.
		If sect_ferm = False Then
			If inter Then
				liste_noeuds.Add(segments(segments.Count - 1).ligneInt.point_B)
			Else
				liste_noeuds.Add(segments(segments.Count - 1).ligneExt.point_B)
			End If
		End If

		' Closed loop: the first and last nodes are dropped and the last node is put first. Bord
		' indices then move up by one and wrap; for example, with 6 nodes, index 5 becomes 0 and
		' index 2 becomes 3.
		If boucle_fermee Then
			Dim NewListe As New List(Of STR_Point)
			For cpt_S = 1 To liste_noeuds.Count - 2
				NewListe.Add(liste_noeuds(cpt_S))
			Next
			NewListe.Insert(0, liste_noeuds(liste_noeuds.Count - 1))
			liste_noeuds = NewListe
			For cpt_S = 0 To bords.Count - 1
				If bords(cpt_S).numPA + 1 > NewListe.Count - 1 Then
					bord.numPA = bords(cpt_S).numPA + 1 - NewListe.Count
				Else
					bord.numPA = bords(cpt_S).numPA + 1
				End If

				If bords(cpt_S).numPB + 1 > NewListe.Count - 1 Then
					bord.numPB = bords(cpt_S).numPB + 1 - NewListe.Count
				Else
					bord.numPB = bords(cpt_S).numPB + 1
				End If

				bords(cpt_S) = bord
			Next
		End If
		ReDim contourSect.nodes.x(liste_noeuds.Count - 1)
		ReDim contourSect.nodes.y(liste_noeuds.Count - 1)
		ReDim contourSect.nodes.onborder(liste_noeuds.Count - 1)
		Dim cpt As Integer = 0
		For cpt = 0 To liste_noeuds.Count - 1
			contourSect.nodes.x(cpt) = liste_noeuds(cpt).X
			contourSect.nodes.y(cpt) = liste_noeuds(cpt).Y
			contourSect.nodes.onborder(cpt) = False
		Next
		contourSect.nodes.nbnodes = liste_noeuds.Count

		' A closed contour has one segment per node, the extra one closing back to node 0; an open
		' contour has one fewer.
		If sect_ferm Then
			ReDim contourSect.segments.startnode(liste_noeuds.Count - 1)
			ReDim contourSect.segments.endnode(liste_noeuds.Count - 1)
			ReDim contourSect.segments.onborder(liste_noeuds.Count - 1)
			contourSect.segments.nbsegments = liste_noeuds.Count
		Else
			ReDim contourSect.segments.startnode(liste_noeuds.Count - 2)
			ReDim contourSect.segments.endnode(liste_noeuds.Count - 2)
			ReDim contourSect.segments.onborder(liste_noeuds.Count - 2)
			contourSect.segments.nbsegments = liste_noeuds.Count - 1
		End If
		' Segment cpt links node cpt to cpt + 1. It is flagged onborder when some bord has exactly
		' these start and end indices in that order; with no bords, the flag keeps the default
		' False from ReDim.
		For cpt = 0 To liste_noeuds.Count - 2
			contourSect.segments.startnode(cpt) = cpt
			contourSect.segments.endnode(cpt) = cpt + 1
			For cpt_S = 0 To bords.Count - 1
				If contourSect.segments.startnode(cpt) = bords(cpt_S).numPA And contourSect.segments.endnode(cpt) = bords(cpt_S).numPB Then
					contourSect.segments.onborder(cpt) = True
					Exit For
				Else
					contourSect.segments.onborder(cpt) = False
				End If
			Next
			contourSect.nodes.onborder(cpt) = False
		Next
		' After the loop cpt equals liste_noeuds.Count - 1, so this fills the last slot with the
		' closing segment from the last node back to node 0.
		If sect_ferm Then
			contourSect.segments.startnode(cpt) = cpt
			contourSect.segments.endnode(cpt) = 0
			For cpt_S = 0 To bords.Count - 1
				If contourSect.segments.startnode(cpt) = bords(cpt_S).numPA And contourSect.segments.endnode(cpt) = bords(cpt_S).numPB Then
					contourSect.segments.onborder(cpt) = True
					Exit For
				Else
					contourSect.segments.onborder(cpt) = False
				End If
			Next
			contourSect.nodes.onborder(cpt) = False
		End If

		Return contourSect
	End Function

#End Region

End Class

End Namespace
