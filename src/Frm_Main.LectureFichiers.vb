' Reads a section outline from one of two text formats into an STR_CONTOUR, rescales a computed
' STR_SECTION by a length unit factor, and resets the properties display. Both readers work the
' same way. They fill the arrays x, y, segor and segex from the open file. They close the file in
' a Finally block. Then they copy those arrays into a new contour, where every node and segment is
' flagged as on the border. Both readers and the contour arrays are 1-based, and index 0 is left
' unused.
Imports System.Math
Imports System.Globalization
Imports SectionProperties
Imports PropSection.Mod_Tools

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    ' données temporaires au cours de la saisie

    Public Function convertProperties(section As STR_SECTION, factorUnit As Double) As STR_SECTION
        ' Each length-based field is multiplied by factorUnit raised to the power of length in
        ' that quantity. With factorUnit = 10, Aire is multiplied by 100, the ^3 moduli by 1000
        ' and the ^4 inertias by 10000.
        Dim sectionOut As STR_SECTION

        sectionOut.Aire = section.Aire * factorUnit ^ 2
        ' These two fields scale with the fifth power, so factorUnit = 10 multiplies them by
        ' 100000.
        sectionOut.betastabyp = section.betastabyp * factorUnit ^ 5
        sectionOut.betastabzp = section.betastabzp * factorUnit ^ 5
        sectionOut.betaYp = section.betaYp * factorUnit
        sectionOut.betaZp = section.betaZp * factorUnit
        sectionOut.IrC = section.IrC * factorUnit ^ 4
        sectionOut.It = section.It * factorUnit ^ 4
        ' Iw scales with the sixth power of length, the highest power used here.
        sectionOut.Iw = section.Iw * factorUnit ^ 6
        sectionOut.IyGu = section.IyGu * factorUnit ^ 4
        sectionOut.Iyp = section.Iyp * factorUnit ^ 4
        sectionOut.Iyu = section.Iyu * factorUnit ^ 4
        sectionOut.IyzGu = section.IyzGu * factorUnit ^ 4
        sectionOut.IyzOu = section.IyzOu * factorUnit ^ 4
        sectionOut.Iyzp = section.Iyzp * factorUnit ^ 4
        sectionOut.IzGu = section.IzGu * factorUnit ^ 4
        sectionOut.Izp = section.Izp * factorUnit ^ 4
        sectionOut.Izu = section.Izu * factorUnit ^ 4
        sectionOut.ryp = section.ryp * factorUnit
        sectionOut.ryzp = section.ryzp * factorUnit
        sectionOut.rzp = section.rzp * factorUnit
        sectionOut.Syu = section.Syu * factorUnit ^ 3
        sectionOut.Szu = section.Szu * factorUnit ^ 3
        sectionOut.vyinfp = section.vyinfp * factorUnit
        sectionOut.vyinfu = section.vyinfu * factorUnit
        sectionOut.vysupp = section.vysupp * factorUnit
        sectionOut.vysupu = section.vysupu * factorUnit
        sectionOut.vzinfp = section.vzinfp * factorUnit
        sectionOut.vzinfu = section.vzinfu * factorUnit
        sectionOut.vzsupp = section.vzsupp * factorUnit
        sectionOut.vzsupu = section.vzsupu * factorUnit
        ' The output array is resized to the input's upper bound, so section.w must already be
        ' allocated or GetUpperBound throws.
        ReDim sectionOut.w(section.w.GetUpperBound(0))
        For i As Integer = 0 To section.w.GetUpperBound(0)
            sectionOut.w(i) = section.w(i) * factorUnit ^ 2
        Next
        sectionOut.Welyinfp = section.Welyinfp * factorUnit ^ 3
        sectionOut.Welyinfu = section.Welyinfu * factorUnit ^ 3
        sectionOut.Welysupp = section.Welysupp * factorUnit ^ 3
        sectionOut.Welysupu = section.Welysupu * factorUnit ^ 3
        sectionOut.Welzinfp = section.Welzinfp * factorUnit ^ 3
        sectionOut.Welzinfu = section.Welzinfu * factorUnit ^ 3
        sectionOut.Welzsupp = section.Welzsupp * factorUnit ^ 3
        sectionOut.Welzsupu = section.Welzsupu * factorUnit ^ 3
        sectionOut.wmax = section.wmax * factorUnit ^ 2
        sectionOut.wmin = section.wmin * factorUnit ^ 2
        sectionOut.Wplyp = section.Wplyp * factorUnit ^ 3
        sectionOut.Wplzp = section.Wplzp * factorUnit ^ 3
        sectionOut.yCp = section.yCp * factorUnit
        sectionOut.yCu = section.yCu * factorUnit
        sectionOut.yGu = section.yGu * factorUnit
        sectionOut.zCp = section.zCp * factorUnit
        sectionOut.zCu = section.zCu * factorUnit
        sectionOut.zGu = section.zGu * factorUnit
        sectionOut.yCuS = section.yCuS * factorUnit
        sectionOut.yGuS = section.yGuS * factorUnit
        sectionOut.zCuS = section.zCuS * factorUnit
        sectionOut.zGuS = section.zGuS * factorUnit
        sectionOut.zplyp = section.zplyp * factorUnit
        sectionOut.yplzp = section.yplzp * factorUnit
        ' The fields from here to the end are copied unscaled because they carry no length
        ' dimension.
        sectionOut.tetau = section.tetau
        sectionOut.tetauS = section.tetauS
        sectionOut.nvyinfp = section.nvyinfp
        sectionOut.nvyinfu = section.nvyinfu
        sectionOut.nvysupp = section.nvysupp
        sectionOut.nvysupu = section.nvysupu
        sectionOut.nvzinfp = section.nvzinfp
        sectionOut.nvzinfu = section.nvzinfu
        sectionOut.nvzsupp = section.nvzsupp
        sectionOut.nvzsupu = section.nvzsupu
        sectionOut.nwmax = section.nwmax
        sectionOut.nwmin = section.nwmin

        Return sectionOut
    End Function

    Public Function Get_ContourFromFile(ByRef filenam As String) As STR_CONTOUR
        Dim Contour As STR_CONTOUR = Nothing
        Dim result As STR_CONTOUR = Nothing
        Dim idb As Short
        Dim iseg As Integer, NbNodes As Short
        Dim nb As Short
        Dim unit As String
        Dim filename, line As String
        Dim i As Integer

        nb = FreeFile()
        ' The ".cont" extension is appended to the given name, and the bare name is later stored
        ' as Contour.name.
        filename = filenam & ".cont"
        ' test existence fichier
        If (FileExist(filename) = False) Then
            MsgBox("Fichier '" & filename & "' introuvable!")
            ' When the file is missing, the caller gets a Nothing contour after the message box.
            Return result
        End If
        Dim NbSeg As Short
        FileOpen(nb, filename, OpenMode.Input)
        ' The Finally block closes the file number even when a read throws, and the exception
        ' still reaches the caller.
        Try

        ' The first line is either the unit ("cm" or "mm") or, with no unit line, already the
        ' node-count line.
        unit = LineInput(nb)
        If unit <> "cm" And unit <> "mm" Then
            ' The count must be followed by a space. Without one, InStr returns 0, Mid gives ""
            ' and Val gives 0 nodes.
            ' Seul le nombre avant l'espace est testé : IsNumeric("4 0") est faux hors d'une
            ' culture qui sépare les milliers par une espace.
            If IsNumeric(Mid(unit, 1, InStr(unit, " "))) Then NbNodes = Val(Mid(unit, 1, InStr(unit, " ")))
            ' A file without a unit line is treated as being in centimetres.
            unit = "cm"
            ' pas de déclaration de l'unité
        Else
            ' déclaration d'unité
            line = LineInput(nb)
            ' The count is the text before the first space, so "12 nodes" gives 12.
            NbNodes = Val(Mid(line, 1, InStr(line, " ")))
        End If
        ' The arrays get NbNodes + 1 slots, because nodes are stored from index 1.
        ReDim x(NbNodes)
        ReDim y(NbNodes)
        For i = 1 To NbNodes       'input de la   "i"eme ligne geometrique
            ' Each node record is an id, x and y. The id is read into idb and discarded, so nodes
            ' are numbered by their order in the file.
            Input(nb, idb)
            Input(nb, x(i))
            Input(nb, y(i))
        Next
        line = LineInput(nb)
        ' The segment count is parsed the same way as the node count, from the text before the
        ' first space.
        NbSeg = Val(Mid(line, 1, InStr(line, " ")))
        ReDim segor(NbSeg)
        ReDim segex(NbSeg)
        For iseg = 1 To NbSeg
            Input(nb, idb)                 'lecture de id . pas de b_post après la "structure"!!!!
            Input(nb, segor(iseg))
            Input(nb, segex(iseg))
        Next
        Finally
            FileClose(nb)
        End Try

        ' Contour is built only after the file is closed, from the arrays filled above.
        Contour.unit = unit
        Contour.name = filenam
        Contour.nodes.nbnodes = NbNodes
        Contour.segments.nbsegments = NbSeg
        ReDim Contour.nodes.x(NbNodes)
        ReDim Contour.nodes.y(NbNodes)
        ReDim Contour.nodes.onborder(NbNodes)
        ReDim Contour.segments.startnode(NbSeg)
        ReDim Contour.segments.endnode(NbSeg)
        ReDim Contour.segments.onborder(NbSeg)
        ' The user's requested triangle count comes from the list text through Val, which gives 0
        ' for non-numeric text.
        Contour.nbtrianglesuser = Val(Lst_NbTriUser.Text)
        Dim sep As String = CultureInfo.InstalledUICulture.NumberFormat.NumberDecimalSeparator
        For i = 1 To NbNodes
            Contour.nodes.x(i) = x(i)
            Contour.nodes.y(i) = y(i)
            ' Every node read from the file is flagged as on the border. The segment loop below
            ' does the same for segments.
            Contour.nodes.onborder(i) = True
        Next
        For i = 1 To NbSeg
            Contour.segments.startnode(i) = segor(i)
            Contour.segments.endnode(i) = segex(i)
            Contour.segments.onborder(i) = True
        Next

        Get_ContourFromFile = Contour
    End Function

    Public Function Get_ContourFromFileGEO(ByRef filenam As String) As STR_CONTOUR
        Dim Contour As STR_CONTOUR = Nothing
        Dim result As STR_CONTOUR = Nothing
        Dim idb As Short
        Dim NbSeg, nbNodes As Short
        Dim nb As Short
        Dim filename, line, txt As String
        Dim i As Integer
        Dim xm, ym As Double

        nb = FreeFile()
        ' This reader always stores its result in cm, whatever unit the file uses.
        filename = filenam & ".geo"
        ' test existence fichier
        If (FileExist(filename) = False) Then
            MsgBox("Fichier '" & filename & "' introuvable!")
            Return result
        End If
        FileOpen(nb, filename, OpenMode.Input)
        Try

        line = ""
        txt = ""

        line = LineInput(nb)
        ' Lines are skipped until one that is exactly "$points" after trimming. If the marker is
        ' missing, LineInput reaches end of file and throws.
        While Not Trim(line) = "$points"
            line = LineInput(nb)
        End While

        line = LineInput(nb)
        ' The line right after the marker holds the node count.
        nbNodes = Val(line)
        ReDim x(nbNodes)
        ReDim y(nbNodes)
        For i = 1 To nbNodes       'input de la   "i"eme ligne geometrique
            Input(nb, idb)
            ' Coordinates in this format are multiplied by 100 so that they end up in cm. Lus en
            ' Double, puis convertis : la conversion en Single vient après le produit.
            Input(nb, xm)
            x(i) = xm * 100 ' convert en cm
            Input(nb, ym)
            y(i) = ym * 100 ' convert en cm
            ' Each node record carries a fourth field, which is read into txt and not used.
            Input(nb, txt)
        Next

        line = LineInput(nb)        ' skip "$LINES"

        ' The segment count is not given in the file, so the arrays start with room for 10000
        ' segments and are trimmed after the loop.
        ReDim segor(10000)
        ReDim segex(10000)
        NbSeg = 0
        Input(nb, line)

        ' Reading stops at the first field that does not begin with "segment".
        While Mid(line, 1, 7) = "segment"
            NbSeg = NbSeg + 1
            ' Position 9 skips "segment" plus one separator. For example, "segment 3 4 " gives
            ' start node 3 and end node 4. The end node may also be the last token, with no
            ' trailing space.
            line = Mid(line, 9)
            segor(NbSeg) = Val(Mid(line, 1, InStr(line, " ")))
            line = Mid(line, InStr(line, " ") + 1)
            segex(NbSeg) = Val(Mid(line & " ", 1, InStr(line & " ", " ")))
            Input(nb, line)
        End While

        ' ReDim Preserve shrinks the buffers to the segments actually read and keeps their values.
        ReDim Preserve segor(NbSeg)
        ReDim Preserve segex(NbSeg)

        Finally
            FileClose(nb)
        End Try

        Contour.name = filenam
        Contour.unit = "cm"
        Contour.nodes.nbnodes = nbNodes
        Contour.segments.nbsegments = NbSeg
        ReDim Contour.nodes.x(nbNodes)
        ReDim Contour.nodes.y(nbNodes)
        ReDim Contour.nodes.onborder(nbNodes)
        ReDim Contour.segments.startnode(NbSeg)
        ReDim Contour.segments.endnode(NbSeg)
        ReDim Contour.segments.onborder(NbSeg)
        Contour.nbtrianglesuser = Val(Lst_NbTriUser.Text)
        For i = 1 To nbNodes
            Contour.nodes.x(i) = x(i)
            Contour.nodes.y(i) = y(i)
            Contour.nodes.onborder(i) = True
        Next
        For i = 1 To NbSeg
            Contour.segments.startnode(i) = segor(i)
            Contour.segments.endnode(i) = segex(i)
            Contour.segments.onborder(i) = True
        Next

        Get_ContourFromFileGEO = Contour
    End Function

    ''' <summary>
    ''' Unchecks and disables the four display options, sets the grid text back to black, and
    ''' rebuilds the properties grid.
    ''' </summary>
    Private Sub Btn_InitProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_InitProperties.Click
        axesandpoints.drawPointsExtremes = 0
        CHk_DrawTriangles.Checked = False
        Chk_CentresGS.Checked = False
        Chk_ANP.Checked = False
        Chk_ReperePrincipal.Checked = False

        CHk_DrawTriangles.Enabled = False
        Chk_CentresGS.Enabled = False
        Chk_ANP.Enabled = False
        Chk_ReperePrincipal.Enabled = False

        Grid_Properties.DefaultCellStyle.ForeColor = Color.Black

        ' jumpbuild is raised only for the duration of Build_GridProperties and cleared as soon as
        ' it returns.
        jumpbuild = True
        Build_GridProperties()
        jumpbuild = False
    End Sub

End Class
