' Turns the path's ordered action list (PTDEP, SEGDR, SEGDRREL, SEGDRVPT, ARCL, ROTAT, BRDEP,
' BRARV, FRMCHM, FINCHM) into a list of sections, each holding straight segments with ligneMoy,
' ligneInt and ligneExt lines, where every arc is stored as a run of chords. Actions are read in
' order and share running state: the section and segment counters, a pending rotation, a half-step
' angle carried over from an arc, and a flag that makes the next segment open a new section. For
' every action the cursor position and heading are written into the class array _pointeur. A table
' maps each action to its section and segment so that branch actions can point back at earlier
' geometry. The whole build runs twice, the second time with arc discretisation scaled by
' dimenGlob of the first result, and only the second list is returned.
Option Strict On
Option Explicit On
Imports System.Math

Imports SectionProperties

Namespace Contour
Partial Public Class TraitementChemin

#Region "Fonctions/procédures de création des structures SECTION "

    ''' <summary>
    ''' Reads Chemin.nbactions, codeaction, param1 to param3 and sectionmince, and resizes _pointeur
    ''' as a side effect. Sections are returned in creation order; a trailing section that was
    ''' opened but never received a segment is removed before each pass ends.
    ''' </summary>
    Private Function creerSection() As List(Of STR_SSection)

        Dim nombreBcl As Integer
        Dim test As Integer

        Dim section As New List(Of STR_SSection)
        Dim SegDr, SegDr2 As STR_SegDr
        Dim segRef As STR_SegDr
        ' fibres writes four points into these variables; the first pair becomes ligneInt and the
        ' second pair becomes ligneExt of the segment being built.
        Dim pointN1, pointN0 As STR_Point
        ' Scale handed to discrArc. It is 1 on the first pass and dimenGlob of the first pass's
        ' sections on the second. A value of 0 bypasses discrArc and forces 50 chords per 90° of
        ' arc.
        Dim discS As Double = 1
        Dim pointDep As STR_Point
        Dim pointFinSeg As STR_Point
        Dim pointEx, pointIn As STR_Point

        Dim l_tmp, l_tmp2 As Double         ' variables temporaires pour stocker une longueur
        Dim angle_tmp1, angle_tmp2 As Double
        Dim nbreSeg As Integer
        Dim nbreSect As Integer
        ' When sectfermee is True, the next segment-producing action increments nbreSect and so
        ' starts filling the empty section already appended at index nbreSect. PTDEP, BRDEP and
        ' the pass start set it; every segment action clears it again.
        Dim cerc, sectfermee As Boolean
        ' Half-step angle left by the last ARCL (0 if that arc closed its section). Only a
        ' directly following ARCL uses it; every other action resets it to 0.
        Dim anglOrigin As Double
        Dim Section_tmp As New STR_SSection
        ' Column 0 holds the 1-based section number and column 1 the segment count for each
        ' action. For ARCL the count is taken before the chords are added, so that value used as a
        ' 0-based index points at the arc's first chord.
        Dim tableau_Correspondance(,) As Integer
        Dim numSegArc, numSectRech, numSegRech As Integer
        Dim i As Integer

        Dim discret As Integer  ' discretisation (dépend de 0 à 40°)

        nombreBcl = 0
        ' Pass 0 builds the sections with discS = 1 only to measure them; pass 1 rebuilds
        ' everything from scratch with the measured scale.
        For cpt_passage = 0 To 1
            Dim pointDepSeg As New STR_Point
            Dim rayon_tmp, angle_tmp, a_n, x_rot, y_rot As Double
            Dim cumulDecalRotat As Double

            discret = Chemin.discretarc90
            nbreSeg = 0
            nbreSect = 0
            sectfermee = False
            cerc = False
            cumulDecalRotat = 0
            anglOrigin = 0
            ' Both arrays get nbactions + 1 rows so they can be indexed directly by the 1-based
            ' action number; row 0 of _pointeur is the origin with heading 0.
            ReDim tableau_Correspondance(Chemin.nbactions, 1)
            ReDim _pointeur(Chemin.nbactions)
            _pointeur(0).angle = 0 : _pointeur(0).X = 0 : _pointeur(0).Y = 0
            i = 0
            ' The pass starts with one empty section in the list and nbreSect = 0, so the first
            ' segment raises nbreSect to 1 and lands in section(0). While sectfermee is True the
            ' list holds one more entry than nbreSect.
            sectfermee = True
            section = New List(Of STR_SSection)
            Section_tmp = New STR_SSection
            Section_tmp.ensemble_seg = New List(Of STR_SegDr)
            Section_tmp.cont = New List(Of STR_CONTOUR)
            Section_tmp.section_fermee = False
            section.Add(Section_tmp)
            For i = 1 To Chemin.nbactions

                ' traitement mot clé "PTDEP" par rapport à l'origine
                If Chemin.codeaction(i) = "PTDEP" Then
                    ' PTDEP keeps an absolute start point in pointDepSeg for the next segment and
                    ' opens a new section. At i = 1 the section created at pass start is reused
                    ' rather than adding a second empty one.
                    pointDepSeg.X = CDbl(Chemin.param1(i))
                    pointDepSeg.Y = CDbl(Chemin.param2(i))
                    ' Records the section number that the next segment will open.
                    tableau_Correspondance(i, 0) = nbreSect + 1
                    tableau_Correspondance(i, 1) = nbreSeg + 1
                    sectfermee = True
                    Section_tmp = New STR_SSection
                    Section_tmp.ensemble_seg = New List(Of STR_SegDr)
                    Section_tmp.cont = New List(Of STR_CONTOUR)
                    Section_tmp.section_fermee = False
                    Section_tmp.section_fermante = False
                    If i > 1 Then
                        section.Add(Section_tmp)
                    End If
                    nbreSeg = 0
                    _pointeur(i).X = pointDepSeg.X
                    _pointeur(i).Y = pointDepSeg.Y
                    _pointeur(i).angle = 0 ' direction

                    anglOrigin = 0
                ElseIf Chemin.codeaction(i) = "SEGDR" Then  ' traitement du mot clé SEGDR
                    ' A SEGDR of length 0 after the first action draws nothing and only records
                    ' the cursor at the end of the last segment. If that segment is an arc chord,
                    ' half a chord step is added to get the arc's end tangent: a 90° arc in 3
                    ' chords has a 30° step, so 15° is added. With no previous segment the
                    ' indexing throws and the catch falls back to pointDepSeg.
                    If Chemin.param1(i) = 0 And i > 1 Then
                        Try
                            _pointeur(i).X = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.point_B.X
                            _pointeur(i).Y = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.point_B.Y
                            _pointeur(i).angle = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).direction + cumulDecalRotat
                            If section(nbreSect - 1).ensemble_seg(nbreSeg - 1).nbr_seg_cercle > 0 Then
                                _pointeur(i).angle += section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.angl_cerc / 2 / (section(nbreSect - 1).ensemble_seg(nbreSeg - 1).nbr_seg_cercle)
                            End If

                        Catch ex As Exception
                            _pointeur(i).X = pointDepSeg.X
                            _pointeur(i).Y = pointDepSeg.Y
                            _pointeur(i).angle = 0 + cumulDecalRotat
                        End Try
                        Continue For
                    End If
                    ' Opens the pending empty section if the previous action asked for a new one.
                    If sectfermee Then nbreSect += 1

                    nbreSeg += 1
                    SegDr.nbr_seg_cercle = 0
                    ' param1 is the length and param3 the thickness. The heading comes from
                    ' segmentDirection, which also receives the rotation accumulated by ROTAT
                    ' since the last segment.
                    SegDr.longueur = CDbl(Chemin.param1(i))
                    SegDr.epaisseur = CDbl(Chemin.param3(i))
                    SegDr.direction = segmentDirection(cumulDecalRotat, nbreSeg, nbreSect, section)
                    SegDr.ligneMoy.angl_cerc = 0
                    SegDr.ligneMoy.rayon = 0
                    ' pointDepSeg is cleared once it has been handed to pointDepSegment, so only
                    ' the first segment after PTDEP or BRDEP receives that explicit start; later
                    ' segments are passed (0, 0).
                    SegDr.ligneMoy.point_A = pointDepSegment(pointDepSeg, nbreSeg, nbreSect, section)
                    pointDepSeg.X = 0
                    pointDepSeg.Y = 0
                    _pointeur(i).X = SegDr.ligneMoy.point_A.X
                    _pointeur(i).Y = SegDr.ligneMoy.point_A.Y
                    Try
                        _pointeur(i).angle = SegDr.direction
                    Catch ex As Exception
                        _pointeur(i).angle = 0
                    End Try
                    ' Cosine and sine are rounded to five decimals so right-angle headings give
                    ' exact zeros; for example, cos 90° becomes 0 instead of about 6E-17. A length
                    ' of 10 at 90° therefore gives B = A + (0, 10) exactly.
                    SegDr.ligneMoy.point_B.X = SegDr.ligneMoy.point_A.X + SegDr.longueur * Round(Cos(SegDr.direction * PI / 180), 5)
                    SegDr.ligneMoy.point_B.Y = SegDr.ligneMoy.point_A.Y + SegDr.longueur * Round(Sin(SegDr.direction * PI / 180), 5)

                    ' For thin sections fibres builds the offset lines from the mid-line ends and
                    ' the thickness.
                    If Chemin.sectionmince Then
                        Call fibres(SegDr.ligneMoy.point_A, SegDr.ligneMoy.point_B, SegDr.epaisseur, pointN0, pointN1, pointEx, pointIn, False, 1)
                        SegDr.ligneInt.point_A = pointN0
                        SegDr.ligneInt.point_B = pointN1
                        SegDr.ligneExt.point_A = pointEx
                        SegDr.ligneExt.point_B = pointIn
                    Else
                        ' -1 marks a segment without offset lines; because it is non-zero, the
                        ' segment still passes the filter below.
                        SegDr.epaisseur = -1
                    End If

                    ' Zero-length or zero-thickness segments are dropped and the counter is rolled
                    ' back. If the segment was the one meant to open a new section, that empty
                    ' section is removed as well.
                    If SegDr.longueur <> 0 And SegDr.epaisseur <> 0 Then
                        section(nbreSect - 1).ensemble_seg.Add(SegDr)
                    Else
                        If sectfermee Then
                            section.Remove(section(nbreSect - 1))
                            nbreSect = nbreSect - 1
                        End If
                        nbreSeg = nbreSeg - 1
                    End If
                    ' nbreSect can be 0 here after such a removal, which makes section(-1) throw;
                    ' the catch treats that case as not closed.
                    Try
                        sectfermee = testSectFermee(section(nbreSect - 1))
                    Catch
                        sectfermee = False
                    End Try
                    ' The closed flag is set on a copy of the section and written back into the
                    ' list.
                    If sectfermee Then
                        Section_tmp = section(nbreSect - 1)
                        Section_tmp.section_fermee = True
                        Section_tmp.section_fermante = False
                        section(nbreSect - 1) = Section_tmp
                    End If
                    ' Records the counts after any roll-back, so a dropped segment maps to the
                    ' last kept one.
                    tableau_Correspondance(i, 0) = nbreSect
                    tableau_Correspondance(i, 1) = nbreSeg
                    sectfermee = False
                    ' The pending rotation has been used up by this segment's heading.
                    cumulDecalRotat = 0
                    anglOrigin = 0
                ElseIf Chemin.codeaction(i) = "SEGDRREL" Then  ' traitement du mot clé SEGDR relatif à lui même
                    ' SEGDRREL with both offsets zero would have no length, so it only records the
                    ' cursor, exactly as the zero-length SEGDR case does.
                    If Chemin.param1(i) = 0 And Chemin.param2(i) = 0 And i > 1 Then
                        Try
                            _pointeur(i).X = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.point_B.X
                            _pointeur(i).Y = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.point_B.Y
                            _pointeur(i).angle = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).direction + cumulDecalRotat
                            If section(nbreSect - 1).ensemble_seg(nbreSeg - 1).nbr_seg_cercle > 0 Then
                                _pointeur(i).angle += section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.angl_cerc / 2 / (section(nbreSect - 1).ensemble_seg(nbreSeg - 1).nbr_seg_cercle)
                            End If

                        Catch ex As Exception
                            _pointeur(i).X = pointDepSeg.X
                            _pointeur(i).Y = pointDepSeg.Y
                            _pointeur(i).angle = 0 + cumulDecalRotat
                        End Try
                        Continue For
                    End If

                    If sectfermee Then nbreSect = nbreSect + 1

                    nbreSeg = nbreSeg + 1
                    SegDr = New STR_SegDr
                    SegDr.nbr_seg_cercle = 0
                    SegDr.ligneMoy.angl_cerc = 0
                    SegDr.ligneMoy.rayon = 0
                    SegDr.epaisseur = CDbl(Chemin.param3(i))
                    SegDr.ligneMoy.point_A = pointDepSegment(pointDepSeg, nbreSeg, nbreSect, section)
                    pointDepSeg.X = 0
                    pointDepSeg.Y = 0
                    ' param1 and param2 are X and Y offsets from the start point, and the length
                    ' follows from them: offsets (3, 4) give a length of 5.
                    SegDr.ligneMoy.point_B.X = SegDr.ligneMoy.point_A.X + CDbl(Chemin.param1(i))
                    SegDr.ligneMoy.point_B.Y = SegDr.ligneMoy.point_A.Y + CDbl(Chemin.param2(i))
                    SegDr.longueur = Sqrt((SegDr.ligneMoy.point_B.X - SegDr.ligneMoy.point_A.X) ^ 2 + (SegDr.ligneMoy.point_B.Y - SegDr.ligneMoy.point_A.Y) ^ 2)
                    If Chemin.sectionmince Then
                        Call fibres(SegDr.ligneMoy.point_A, SegDr.ligneMoy.point_B, SegDr.epaisseur, pointN0, pointN1, pointEx, pointIn, False, 1)
                        SegDr.ligneInt.point_A = pointN0
                        SegDr.ligneInt.point_B = pointN1
                        SegDr.ligneExt.point_A = pointEx
                        SegDr.ligneExt.point_B = pointIn
                    Else
                        SegDr.epaisseur = -1
                    End If

                    l_tmp = SegDr.ligneMoy.point_B.Y - SegDr.ligneMoy.point_A.Y
                    l_tmp2 = SegDr.ligneMoy.point_B.X - SegDr.ligneMoy.point_A.X
                    ' The heading is derived from the rise, run and length by angleDirection, not
                    ' taken from any parameter.
                    SegDr.direction = angleDirection(l_tmp, l_tmp2, SegDr.longueur)
                    _pointeur(i).X = SegDr.ligneMoy.point_A.X
                    _pointeur(i).Y = SegDr.ligneMoy.point_A.Y
                    Try
                        _pointeur(i).angle = SegDr.direction
                    Catch ex As Exception
                        _pointeur(i).angle = 0
                    End Try
                    tableau_Correspondance(i, 0) = nbreSect
                    tableau_Correspondance(i, 1) = nbreSeg

                    If SegDr.longueur <> 0 And SegDr.epaisseur <> 0 Then
                        section(nbreSect - 1).ensemble_seg.Add(SegDr)
                    Else
                        If sectfermee Then
                            section.Remove(section(nbreSect - 1))
                            nbreSect = nbreSect - 1
                        End If
                        nbreSeg = nbreSeg - 1
                    End If
                    Try
                        sectfermee = testSectFermee(section(nbreSect - 1))
                    Catch
                        sectfermee = False
                    End Try
                    If sectfermee Then
                        Section_tmp = section(nbreSect - 1)
                        Section_tmp.section_fermee = True
                        Section_tmp.section_fermante = False
                        section(nbreSect - 1) = Section_tmp
                    End If
                    sectfermee = False
                    cumulDecalRotat = 0
                    anglOrigin = 0
                ElseIf Chemin.codeaction(i) = "SEGDRVPT" Then  ' traitement du mot clé SEGDR
                    ' Works out where the next segment would start (count + 1) before anything is
                    ' committed. A target equal to that point would give zero length, so such an
                    ' action only updates the cursor.
                    pointFinSeg = pointDepSegment(pointDepSeg, nbreSeg + 1, nbreSect, section)
                    pointDep.X = CDbl(Chemin.param1(i))
                    pointDep.Y = CDbl(Chemin.param2(i))
                    If distancePoint(pointFinSeg, pointDep) = 0 And i > 1 Then
                        Try
                            _pointeur(i).X = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.point_B.X
                            _pointeur(i).Y = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.point_B.Y
                            _pointeur(i).angle = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).direction + cumulDecalRotat
                            If section(nbreSect - 1).ensemble_seg(nbreSeg - 1).nbr_seg_cercle > 0 Then
                                _pointeur(i).angle += section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.angl_cerc / 2 / (section(nbreSect - 1).ensemble_seg(nbreSeg - 1).nbr_seg_cercle)
                            End If

                        Catch ex As Exception
                            _pointeur(i).X = pointDepSeg.X
                            _pointeur(i).Y = pointDepSeg.Y
                            _pointeur(i).angle = 0 + cumulDecalRotat
                        End Try
                        Continue For
                    End If
                    If sectfermee Then nbreSect = nbreSect + 1

                    nbreSeg = nbreSeg + 1

                    SegDr = New STR_SegDr
                    SegDr.nbr_seg_cercle = 0
                    SegDr.ligneMoy.angl_cerc = 0
                    SegDr.ligneMoy.rayon = 0
                    SegDr.epaisseur = CDbl(Chemin.param3(i))
                    SegDr.ligneMoy.point_A = pointDepSegment(pointDepSeg, nbreSeg, nbreSect, section)
                    pointDepSeg.X = 0
                    pointDepSeg.Y = 0
                    ' param1 and param2 are the absolute end point.
                    SegDr.ligneMoy.point_B.X = CDbl(Chemin.param1(i))
                    SegDr.ligneMoy.point_B.Y = CDbl(Chemin.param2(i))
                    SegDr.longueur = Sqrt((SegDr.ligneMoy.point_B.X - SegDr.ligneMoy.point_A.X) ^ 2 + (SegDr.ligneMoy.point_B.Y - SegDr.ligneMoy.point_A.Y) ^ 2)
                    If Chemin.sectionmince Then
                        Call fibres(SegDr.ligneMoy.point_A, SegDr.ligneMoy.point_B, SegDr.epaisseur, pointN0, pointN1, pointEx, pointIn, False, 1)
                        SegDr.ligneInt.point_A = pointN0
                        SegDr.ligneInt.point_B = pointN1
                        SegDr.ligneExt.point_A = pointEx
                        SegDr.ligneExt.point_B = pointIn
                    Else
                        SegDr.epaisseur = -1
                    End If

                    l_tmp = SegDr.ligneMoy.point_B.Y - SegDr.ligneMoy.point_A.Y
                    l_tmp2 = SegDr.ligneMoy.point_B.X - SegDr.ligneMoy.point_A.X
                    SegDr.direction = angleDirection(l_tmp, l_tmp2, SegDr.longueur)
                    _pointeur(i).X = SegDr.ligneMoy.point_A.X
                    _pointeur(i).Y = SegDr.ligneMoy.point_A.Y
                    Try
                        _pointeur(i).angle = SegDr.direction
                    Catch ex As Exception
                        _pointeur(i).angle = 0
                    End Try
                    tableau_Correspondance(i, 0) = nbreSect
                    tableau_Correspondance(i, 1) = nbreSeg

                    If SegDr.longueur <> 0 And SegDr.epaisseur <> 0 Then
                        section(nbreSect - 1).ensemble_seg.Add(SegDr)
                    Else
                        If sectfermee Then
                            section.Remove(section(nbreSect - 1))
                            nbreSect = nbreSect - 1
                        End If
                        nbreSeg = nbreSeg - 1
                    End If
                    Try
                        sectfermee = testSectFermee(section(nbreSect - 1))
                    Catch
                        sectfermee = False
                    End Try
                    If sectfermee Then
                        Section_tmp = section(nbreSect - 1)
                        Section_tmp.section_fermee = True
                        Section_tmp.section_fermante = False
                        section(nbreSect - 1) = Section_tmp
                    End If
                    cumulDecalRotat = 0
                    sectfermee = False
                    anglOrigin = 0
                ElseIf Chemin.codeaction(i) = "ARCL" Then ' traitement du mot clé "ARCL"
                    ' An arc with radius 0 or angle 0 produces no chords; the cursor is recorded
                    ' as in the zero-length cases.
                    If (Chemin.param1(i) = 0 Or Chemin.param2(i) = 0) And i > 1 Then
                        Try
                            _pointeur(i).X = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.point_B.X
                            _pointeur(i).Y = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.point_B.Y
                            _pointeur(i).angle = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).direction + cumulDecalRotat
                            If section(nbreSect - 1).ensemble_seg(nbreSeg - 1).nbr_seg_cercle > 0 Then
                                _pointeur(i).angle += section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.angl_cerc / 2 / (section(nbreSect - 1).ensemble_seg(nbreSeg - 1).nbr_seg_cercle)
                            End If

                        Catch ex As Exception
                            _pointeur(i).X = pointDepSeg.X
                            _pointeur(i).Y = pointDepSeg.Y
                            _pointeur(i).angle = 0 + cumulDecalRotat
                        End Try
                        Continue For
                    End If
                    If sectfermee Then nbreSect = nbreSect + 1
                    ' The chords-per-90° figure comes from discrArc using the pass scale and the
                    ' radius.
                    If discS = 0 Then discret = 50 Else discret = discrArc(discS, Chemin.param1(i))
                    ' Chord count is discret scaled by the arc angle, with a minimum of 3. With
                    ' discret 12, a 45° arc gives 6 chords, while a 10° arc gives Int(1.33) = 1,
                    ' which is raised to 3. Abs keeps negative angles positive.
                    test = CInt(Max(Abs(Int(discret * Chemin.param2(i) / 90)), 3))

                    ' The cursor is placed at the end of the previous segment. Its heading
                    ' includes the pending rotation and any half step left by a preceding arc.
                    Try ' récupération d'un pouvoir de rotation
                        _pointeur(i).X = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.point_B.X
                        _pointeur(i).Y = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.point_B.Y
                        _pointeur(i).angle = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).direction + cumulDecalRotat + anglOrigin
                    Catch ex As Exception
                        _pointeur(i).X = pointDepSeg.X
                        _pointeur(i).Y = pointDepSeg.Y
                        _pointeur(i).angle = cumulDecalRotat
                    End Try

                    ' Recorded before the chords are added; BRDEP and BRARV rely on this to find
                    ' the first chord.
                    tableau_Correspondance(i, 0) = nbreSect
                    tableau_Correspondance(i, 1) = nbreSeg

                    For j = 1 To test
                        nbreSeg = nbreSeg + 1

                        SegDr2 = New STR_SegDr
                        ' The radius takes the sign of the arc angle, which flips the side of the
                        ' centre point and of the sideways offset below.
                        If CDbl(Chemin.param2(i)) >= 0 Then
                            SegDr2.ligneMoy.rayon = CDbl(Chemin.param1(i))
                        Else
                            SegDr2.ligneMoy.rayon = -CDbl(Chemin.param1(i))
                        End If

                        SegDr2.ligneMoy.angl_cerc = CDbl(Chemin.param2(i))
                        ' Every chord stores the total chord count and the full arc angle, so the
                        ' step angle angl_cerc / nbr_seg_cercle can be recovered from any chord.
                        SegDr2.nbr_seg_cercle = test
                        SegDr2.epaisseur = CDbl(Chemin.param3(i))

                        ' Only the first chord takes its start from pointDepSegment and its
                        ' heading from segmentDirection. Later chords continue from the previous
                        ' chord, at index nbreSeg - 2 because nbreSeg has already been
                        ' incremented.
                        If j = 1 Then
                            SegDr2.ligneMoy.point_A = pointDepSegment(pointDepSeg, nbreSeg, nbreSect, section)
                            pointDepSeg.X = 0
                            pointDepSeg.Y = 0
                            SegDr2.direction = segmentDirection(cumulDecalRotat, nbreSeg, nbreSect, section)
                            ' The centre M lies one radius away from A, perpendicular to the
                            ' heading: +90° for a positive radius, and the opposite side for a
                            ' negative one.
                            SegDr2.ligneMoy.point_M.X = SegDr2.ligneMoy.point_A.X + SegDr2.ligneMoy.rayon * Round(Cos((SegDr2.direction + cumulDecalRotat * 0 + 90) / 180 * PI), 5)
                            SegDr2.ligneMoy.point_M.Y = SegDr2.ligneMoy.point_A.Y + SegDr2.ligneMoy.rayon * Round(Sin((SegDr2.direction + cumulDecalRotat * 0 + 90) / 180 * PI), 5)
                        Else
                            ' Every chord of the arc shares the first chord's centre point M.
                            SegDr2.ligneMoy.point_A = section(nbreSect - 1).ensemble_seg(nbreSeg - 2).ligneMoy.point_B
                            SegDr2.ligneMoy.point_M = section(nbreSect - 1).ensemble_seg(nbreSeg - 2).ligneMoy.point_M
                        End If
                        ' Step angle of one chord: a 90° arc in 3 chords gives 30°.
                        angle_tmp = SegDr2.ligneMoy.angl_cerc / SegDr2.nbr_seg_cercle

                        ' Chord displacement in a frame whose x axis is the tangent at A: forward
                        ' sin(step)·r and sideways (1 - cos step)·r. For r = 10 and a 30° step
                        ' this is 5 forward and about 1.34 sideways.
                        a_n = (1 - Cos(angle_tmp / 180 * PI)) * SegDr2.ligneMoy.rayon
                        rayon_tmp = Sin(angle_tmp / 180 * PI) * SegDr2.ligneMoy.rayon
                        Try
                            ' The chord is rotated to the tangent at A, which is the previous
                            ' segment's heading plus cumulDecalRotat. A half step carried over
                            ' from a preceding arc is folded in here once and then cleared.
                            Dim segPrec As STR_SegDr = section(nbreSect - 1).ensemble_seg(nbreSeg - 2)
                            If Not anglOrigin = 0 Then
                                cumulDecalRotat = cumulDecalRotat + anglOrigin
                                anglOrigin = 0
                            End If
                            ' A standard 2D rotation of the (forward, sideways) vector. With a
                            ' heading of 0 the example gives B = A + (5, 1.34).
                            x_rot = rayon_tmp * Cos((segPrec.direction + cumulDecalRotat) / 180 * PI) - a_n * Sin((segPrec.direction + cumulDecalRotat) / 180 * PI)
                            y_rot = rayon_tmp * Sin((segPrec.direction + cumulDecalRotat) / 180 * PI) + a_n * Cos((segPrec.direction + cumulDecalRotat) / 180 * PI)
                        Catch ex As Exception
                            x_rot = rayon_tmp * Cos((cumulDecalRotat) / 180 * PI) - a_n * Sin((cumulDecalRotat) / 180 * PI)
                            y_rot = rayon_tmp * Sin((cumulDecalRotat) / 180 * PI) + a_n * Cos((cumulDecalRotat) / 180 * PI)
                        End Try
                        a_n = y_rot
                        rayon_tmp = x_rot
                        SegDr2.ligneMoy.point_B.X = SegDr2.ligneMoy.point_A.X + rayon_tmp
                        SegDr2.ligneMoy.point_B.Y = SegDr2.ligneMoy.point_A.Y + a_n

                        ' For the example above the chord length is about 5.18.
                        SegDr2.longueur = Sqrt((SegDr2.ligneMoy.point_B.X - SegDr2.ligneMoy.point_A.X) ^ 2 + (SegDr2.ligneMoy.point_B.Y - SegDr2.ligneMoy.point_A.Y) ^ 2)

                        If Chemin.sectionmince Then
                            ' For arc chords fibres receives the centre M instead of the other
                            ' chord end, together with the arc flag and the turning sign. It is
                            ' called once at A and once at B.
                            Call fibres(SegDr2.ligneMoy.point_A, SegDr2.ligneMoy.point_M, SegDr2.epaisseur, pointN0, pointN1, pointEx, pointIn, True, CInt(Math.Sign(SegDr2.ligneMoy.angl_cerc)))
                            SegDr2.ligneInt.point_A = pointN0
                            SegDr2.ligneExt.point_A = pointEx

                            Call fibres(SegDr2.ligneMoy.point_B, SegDr2.ligneMoy.point_M, SegDr2.epaisseur, pointN0, pointN1, pointEx, pointIn, True, CInt(Math.Sign(SegDr2.ligneMoy.angl_cerc)))
                            SegDr2.ligneInt.point_B = pointN0
                            SegDr2.ligneExt.point_B = pointEx
                        Else
                            SegDr2.epaisseur = -1
                        End If

                        ' The chord's stored heading is derived from its own displacement, which
                        ' points midway between the tangents at its two ends.
                        SegDr2.direction = angleDirection(a_n, rayon_tmp, SegDr2.longueur)

                        ' If the first chord of a new section is degenerate, the empty section is
                        ' removed and the remaining chords are abandoned.
                        If SegDr2.longueur <> 0 And SegDr2.epaisseur <> 0 Then
                            section(nbreSect - 1).ensemble_seg.Add(SegDr2)
                        Else
                            If sectfermee Then
                                section.Remove(section(nbreSect - 1))
                                nbreSect = nbreSect - 1
                                Exit For
                            End If
                            nbreSeg = nbreSeg - 1
                        End If
                        ' From the second chord on, segPrec is the previous chord, whose heading
                        ' is the mid-angle of its step. Adding half a step (15° in the 30°
                        ' example) gives the tangent at its end, where the next chord begins.
                        cumulDecalRotat = angle_tmp / 2
                    Next
                    ' The closed test runs once for the whole arc, after all of its chords have
                    ' been added.
                    Try
                        sectfermee = testSectFermee(section(nbreSect - 1))
                    Catch
                        sectfermee = False
                    End Try

                    If sectfermee Then
                        Section_tmp = section(nbreSect - 1)
                        Section_tmp.section_fermee = True
                        Section_tmp.section_fermante = False
                        section(nbreSect - 1) = Section_tmp
                        ' A closed section leaves no half step to carry into the next arc.
                        cumulDecalRotat = 0
                    End If

                    sectfermee = False
                    ' The half step is parked in anglOrigin so that a directly following ARCL
                    ' continues tangentially; any other action resets it.
                    anglOrigin = cumulDecalRotat
                    cumulDecalRotat = 0

                ElseIf Chemin.codeaction(i) = "ROTAT" Then 'traitement du mot clé "ROTAT"
                    ' Rotations add up until a segment or arc consumes them; two ROTAT of 10 and
                    ' 20 give a 30° turn.
                    cumulDecalRotat = CDbl(Chemin.param1(i)) + cumulDecalRotat
                    tableau_Correspondance(i, 0) = nbreSect
                    ' Points at the segment that the next segment action will create.
                    tableau_Correspondance(i, 1) = nbreSeg + 1

                    ' Before any segment exists, the cursor stays at the start point and takes
                    ' only the rotation as its heading.
                    If nbreSeg - 1 < 0 Then
                        _pointeur(i).X = pointDepSeg.X
                        _pointeur(i).Y = pointDepSeg.Y
                        _pointeur(i).angle = cumulDecalRotat
                    Else
                        _pointeur(i).X = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.point_B.X
                        _pointeur(i).Y = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.point_B.Y
                        _pointeur(i).angle = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).direction + cumulDecalRotat
                    End If

                    anglOrigin = 0

                ElseIf Chemin.codeaction(i) = "BRDEP" Then 'traitement du mot clé "BRDEP" par rapport à l'origine <- déclarer plusieurs contours mono connexes
                    ' param1 = 0 ends the reading of actions altogether (Exit For below).
                    ' Otherwise a new section is opened and its start point is placed on the
                    ' geometry of an earlier action.
                    If Not Chemin.param1(i) = 0 Then
                        nbreSeg = 0
                        Section_tmp = New STR_SSection
                        Section_tmp.ensemble_seg = New List(Of STR_SegDr)
                        Section_tmp.cont = New List(Of STR_CONTOUR)
                        Section_tmp.section_fermee = False
                        Section_tmp.section_fermante = False
                        section.Add(Section_tmp)
                        sectfermee = True

                        ' param1 is the number of the referenced action and param2 a fraction
                        ' along it.
                        test = CInt(Chemin.param1(i))
                        ' A ROTAT reference has no geometry, so no start point is set.
                        If Chemin.codeaction(test) = "ROTAT" Then
                            Continue For
                        ElseIf Chemin.codeaction(test) = "ARCL" Then
                            angle_tmp1 = Chemin.param2(i)   'angle de rotation de l'arc que l'on teste pour déterminer son segment de fin
                            numSegArc = tableau_Correspondance(test, 1)    'numéro du segment de démarrage de l'arc 
                            numSectRech = tableau_Correspondance(test, 0)   'numéro section dans laquelle on doit faire la recherche
                            SegDr2 = section(numSectRech - 1).ensemble_seg(numSegArc) 'segment de démarrage de l'arc (à ne pas confondre avec la corresp. avec segment de fin d'arc)
                            angle_tmp1 = angle_tmp1 * section(numSectRech - 1).ensemble_seg(numSegArc).ligneMoy.angl_cerc
                            ' Int keeps the number of whole chords passed, and the remainder
                            ' becomes the fraction inside the next chord.
                            numSegRech = CInt(Int(SegDr2.nbr_seg_cercle / SegDr2.ligneMoy.angl_cerc * angle_tmp1) + numSegArc)
                            angle_tmp2 = SegDr2.nbr_seg_cercle / SegDr2.ligneMoy.angl_cerc * angle_tmp1 - (numSegRech - numSegArc)
                            numSegRech = numSegRech + 1
                        Else
                            ' For a straight reference, the mapping gives the segment directly and
                            ' param2 is the fraction along it.
                            numSegRech = tableau_Correspondance(test, 1)
                            numSectRech = tableau_Correspondance(test, 0)
                            angle_tmp2 = Chemin.param2(i)
                        End If

                        ' The point is placed along the segment's heading from its start: fraction
                        ' 0.5 of a 10-long segment at 0° starting at (0, 0) gives (5, 0). If the
                        ' chord number runs past the list, for example fraction 1.0 of an arc, the
                        ' end of the last existing segment is used instead.
                        If section(numSectRech - 1).ensemble_seg.Count >= numSegRech Then
                            segRef = section(numSectRech - 1).ensemble_seg(numSegRech - 1)
                            pointDepSeg.X = segRef.ligneMoy.point_A.X + segRef.longueur * angle_tmp2 * Round(Cos(segRef.direction * PI / 180), 5)
                            pointDepSeg.Y = segRef.ligneMoy.point_A.Y + segRef.longueur * angle_tmp2 * Round(Sin(segRef.direction * PI / 180), 5)
                            _pointeur(i).X = pointDepSeg.X
                            _pointeur(i).Y = pointDepSeg.Y
                            _pointeur(i).angle = 0
                        Else
                            segRef = section(numSectRech - 1).ensemble_seg(numSegRech - 2)
                            pointDepSeg.X = segRef.ligneMoy.point_B.X
                            pointDepSeg.Y = segRef.ligneMoy.point_B.Y
                            _pointeur(i).X = pointDepSeg.X
                            _pointeur(i).Y = pointDepSeg.Y
                            _pointeur(i).angle = 0
                        End If

                        anglOrigin = 0
                    Else
                        ' With param1 = 0 no later action is read; the cleanup after the loop
                        ' still runs.
                        Exit For
                    End If

                ElseIf Chemin.codeaction(i) = "BRARV" Then   ' traitement mot clé BRARV
                    ' BRARV adds one straight segment from the current start to a point on an
                    ' earlier action, found the same way as in BRDEP.
                    If Not Chemin.param1(i) = 0 Then
                        nbreSeg = nbreSeg + 1
                        If sectfermee Then
                            nbreSect = nbreSect + 1
                            sectfermee = False
                        End If
                        SegDr2 = New STR_SegDr
                        SegDr2.nbr_seg_cercle = 0
                        SegDr2.ligneMoy.angl_cerc = 0
                        SegDr2.ligneMoy.rayon = 0
                        SegDr2.epaisseur = CDbl(Chemin.param3(i))
                        SegDr2.ligneMoy.point_A = pointDepSegment(pointDepSeg, nbreSeg, nbreSect, section)
                        pointDepSeg.X = 0
                        pointDepSeg.Y = 0

                        test = CInt(Chemin.param1(i))
                        If Chemin.codeaction(test) = "ROTAT" Then
                            Continue For
                        ElseIf Chemin.codeaction(test) = "ARCL" Then
                            angle_tmp1 = Chemin.param2(i)
                            numSegArc = tableau_Correspondance(test, 1)
                            numSectRech = tableau_Correspondance(test, 0)
                            segRef = section(numSectRech - 1).ensemble_seg(numSegArc)
                            angle_tmp1 = angle_tmp1 * section(numSectRech - 1).ensemble_seg(numSegArc).ligneMoy.angl_cerc
                            ' This is the same chord arithmetic as in BRDEP, with the arc offset
                            ' added after Int: 6 chords at fraction 0.5 gives 3, so the target
                            ' chord is numSegArc + 4.
                            numSegRech = CInt(Int(segRef.nbr_seg_cercle / segRef.ligneMoy.angl_cerc * angle_tmp1))
                            angle_tmp2 = segRef.nbr_seg_cercle / segRef.ligneMoy.angl_cerc * angle_tmp1 - numSegRech
                            numSegRech = numSegRech + 1 + numSegArc
                        Else
                            numSegRech = tableau_Correspondance(test, 1)
                            numSectRech = tableau_Correspondance(test, 0)
                            angle_tmp2 = Chemin.param2(i)
                        End If

                        ' Unlike BRDEP, this lookup has no fallback for a chord number beyond the
                        ' list.
                        segRef = section(numSectRech - 1).ensemble_seg(numSegRech - 1)
                        SegDr2.ligneMoy.point_B.X = segRef.ligneMoy.point_A.X + segRef.longueur * angle_tmp2 * Round(Cos(segRef.direction * PI / 180), 5)
                        SegDr2.ligneMoy.point_B.Y = segRef.ligneMoy.point_A.Y + segRef.longueur * angle_tmp2 * Round(Sin(segRef.direction * PI / 180), 5)
                        SegDr2.longueur = Sqrt((SegDr2.ligneMoy.point_B.X - SegDr2.ligneMoy.point_A.X) ^ 2 + (SegDr2.ligneMoy.point_B.Y - SegDr2.ligneMoy.point_A.Y) ^ 2)
                        ' Offset lines are always built here, whatever sectionmince is, and the
                        ' segment is added without the zero-length filter.
                        Call fibres(SegDr2.ligneMoy.point_A, SegDr2.ligneMoy.point_B, SegDr2.epaisseur, pointN0, pointN1, pointEx, pointIn, False, 1)
                        SegDr2.ligneInt.point_A = pointN0
                        SegDr2.ligneInt.point_B = pointN1
                        SegDr2.ligneExt.point_A = pointEx
                        SegDr2.ligneExt.point_B = pointIn
                        angle_tmp1 = SegDr2.ligneMoy.point_B.Y - SegDr2.ligneMoy.point_A.Y
                        angle_tmp2 = SegDr2.ligneMoy.point_B.X - SegDr2.ligneMoy.point_A.X
                        SegDr2.direction = angleDirection(angle_tmp1, angle_tmp2, SegDr2.longueur)

                        _pointeur(i).angle = SegDr2.direction
                        tableau_Correspondance(i, 0) = nbreSect
                        tableau_Correspondance(i, 1) = nbreSeg

                        ' The section is marked as closing (section_fermante) rather than closed.
                        section(nbreSect - 1).ensemble_seg.Add(SegDr2)
                        Section_tmp = section(nbreSect - 1)

                        Section_tmp.section_fermee = False
                        Section_tmp.section_fermante = True
                        section(nbreSect - 1) = Section_tmp

                        ' The cursor is set to the start of the segment just added.
                        segRef = section(nbreSect - 1).ensemble_seg(nbreSeg - 1)
                        _pointeur(i).X = segRef.ligneMoy.point_A.X
                        _pointeur(i).Y = segRef.ligneMoy.point_A.Y
                        cumulDecalRotat = 0
                        anglOrigin = 0
                    Else
                        Exit For
                    End If
                Else
                    ' traitement si l'instruction consiste en une fermeture forcée d'un contour
                    If Chemin.codeaction(i) = "FRMCHM" Then ' traitement mot clé "FRMCHM" (fermeture de chemin)
                        ' FRMCHM closes the current section with a straight segment from the end
                        ' of its last segment back to the start of its first.
                        nbreSeg = nbreSeg + 1
                        SegDr = New STR_SegDr
                        SegDr.nbr_seg_cercle = 0
                        SegDr.ligneMoy.angl_cerc = 0
                        SegDr.ligneMoy.rayon = 0
                        SegDr.epaisseur = CDbl(Chemin.param3(i))
                        ' nbreSeg has already been incremented, so index nbreSeg - 2 is the last
                        ' stored segment.
                        SegDr.ligneMoy.point_A = section(nbreSect - 1).ensemble_seg(nbreSeg - 2).ligneMoy.point_B
                        _pointeur(i).X = SegDr.ligneMoy.point_A.X
                        _pointeur(i).Y = SegDr.ligneMoy.point_A.Y
                        SegDr.ligneMoy.point_B = section(nbreSect - 1).ensemble_seg(0).ligneMoy.point_A
                        SegDr.longueur = Sqrt((SegDr.ligneMoy.point_B.X - SegDr.ligneMoy.point_A.X) ^ 2 + (SegDr.ligneMoy.point_B.Y - SegDr.ligneMoy.point_A.Y) ^ 2)
                        If Chemin.sectionmince Then
                            Call fibres(SegDr.ligneMoy.point_A, SegDr.ligneMoy.point_B, SegDr.epaisseur, pointN0, pointN1, pointEx, pointIn, False, 1)
                            SegDr.ligneInt.point_A = pointN0
                            SegDr.ligneInt.point_B = pointN1
                            SegDr.ligneExt.point_A = pointEx
                            SegDr.ligneExt.point_B = pointIn
                        Else

                        End If
                        angle_tmp1 = SegDr.ligneMoy.point_B.Y - SegDr.ligneMoy.point_A.Y
                        angle_tmp2 = SegDr.ligneMoy.point_B.X - SegDr.ligneMoy.point_A.X
                        SegDr.direction = angleDirection(angle_tmp1, angle_tmp2, SegDr.longueur)
                        _pointeur(i).angle = SegDr.direction
                        ' If the path already ends on its start point the closing segment has no
                        ' length and is not stored, but the section is still marked closed.
                        If Not SegDr.longueur = 0 Then
                            section(nbreSect - 1).ensemble_seg.Add(SegDr)
                        End If
                        Section_tmp = section(nbreSect - 1)
                        Section_tmp.section_fermee = True
                        Section_tmp.section_fermante = False
                        section(nbreSect - 1) = Section_tmp
                        tableau_Correspondance(i, 0) = nbreSect
                        tableau_Correspondance(i, 1) = nbreSeg
                        cumulDecalRotat = 0
                        sectfermee = False
                        anglOrigin = 0
                    Else
                        ' FINCHM records the final cursor and stops reading actions; whatever
                        ' follows it is ignored.
                        If Chemin.codeaction(i) = "FINCHM" Then
                            Try
                                _pointeur(i).X = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.point_B.X
                                _pointeur(i).Y = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.point_B.Y
                                _pointeur(i).angle = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).direction + cumulDecalRotat
                                If section(nbreSect - 1).ensemble_seg(nbreSeg - 1).nbr_seg_cercle > 0 Then
                                    _pointeur(i).angle += section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.angl_cerc / 2 / (section(nbreSect - 1).ensemble_seg(nbreSeg - 1).nbr_seg_cercle)
                                End If

                            Catch ex As Exception
                                _pointeur(i).X = pointDepSeg.X
                                _pointeur(i).Y = pointDepSeg.Y
                                _pointeur(i).angle = 0
                            End Try
                            ' Truncates _pointeur to rows 0 to i, so it keeps only the origin and
                            ' the actions that were actually read.
                            ReDim Preserve _pointeur(i)
                            anglOrigin = 0
                            Exit For
                        Else
                            'Additionne le décalage de direction et de rotation
                            Try
                                ' Any other keyword adds no geometry; only the cursor at the end
                                ' of the last segment is recorded.
                                _pointeur(i).X = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.point_B.X
                                _pointeur(i).Y = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.point_B.Y
                                _pointeur(i).angle = section(nbreSect - 1).ensemble_seg(nbreSeg - 1).direction + cumulDecalRotat
                                If section(nbreSect - 1).ensemble_seg(nbreSeg - 1).nbr_seg_cercle > 0 Then
                                    _pointeur(i).angle += section(nbreSect - 1).ensemble_seg(nbreSeg - 1).ligneMoy.angl_cerc / 2 / (section(nbreSect - 1).ensemble_seg(nbreSeg - 1).nbr_seg_cercle)
                                End If
                            Catch ex As Exception
                                _pointeur(i).X = pointDepSeg.X
                                _pointeur(i).Y = pointDepSeg.Y
                                _pointeur(i).angle = 0 + cumulDecalRotat
                            End Try

                        End If

                    End If
                End If
            Next
            ' A section opened by PTDEP or BRDEP that never received a segment is the extra entry
            ' at index nbreSect, so it is removed.
            If sectfermee Then section.Remove(section(nbreSect))
            ' The scale measured on pass 0 sets the arc discretisation of pass 1; the value
            ' computed after pass 1 is not used.
            discS = dimenGlob(section)
            anglOrigin = 0

        Next
        ' Only the list built on the second pass is returned.
        Return section
    End Function

#End Region


End Class
End Namespace
