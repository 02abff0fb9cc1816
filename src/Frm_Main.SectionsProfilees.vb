' Builds the outline and the dimension list for a set of profiled sections (I, T, angle, round and
' related shapes). Each Build_ method follows the same path. It takes built-in sample dimensions
' or reads them from Grid_Dimensions scaled by coefdim, derives the dimensions the profile ties
' together, picks the insertion point and hands everything to a polygon builder in
' Mod_SectionsParametrees, which receives contour and cotation by reference. Afterwards the method
' rebuilds cotation.dimensions itself, dividing each value by valuecoefdim and tagging it with
' current_units.
Imports System.Drawing.Graphics
Imports System.Math
Imports SectionProperties
Imports System
Imports System.Drawing.Drawing2D
Imports Microsoft.Office.Interop

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    Public Sub Build_I_Bisymétrique(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)
        Dim b1, b2, bw As Single
        Dim param As Integer = 0
        bw = 0
        Dim h As Single
        Dim idx As Short
        Dim r1, r2, tf1, tf2, tw As Single
        ' Sample values are used as they stand, without coefdim, while grid values below are
        ' multiplied by it; both are divided by valuecoefdim when listed.
        If defaultvalues Then
            h = 30
            b1 = 15
            tf1 = 1.07
            tw = 0.71
            r1 = 1.5
        Else
            ' The second index selects the dimension, so the cell order h, b, tf, tw, r is fixed
            ' here and must match the names listed below. With coefdim 10 and a cell holding 30, h
            ' becomes 300 internally and is listed as 30 again if valuecoefdim is also 10.
            h = CSng(Grid_Dimensions(1, 0).Value * coefdim)
            b1 = CSng(Grid_Dimensions(1, 1).Value * coefdim)
            tf1 = CSng(Grid_Dimensions(1, 2).Value * coefdim)
            tw = CSng(Grid_Dimensions(1, 3).Value * coefdim)
            r1 = CSng(Grid_Dimensions(1, 4).Value * coefdim)
        End If
        ' Mirroring the first flange onto the second is what makes this the symmetric case of a
        ' builder that otherwise takes two independent flanges.
        b2 = b1
        tf2 = tf1
        r2 = r1
        ' The insertion x is minus half the second flange width; the default b of 15 gives x0 =
        ' -7.5 with y0 = 0.
        Dim x0 As Single = -b2 / 2
        Dim y0 As Single = 0
        ' cotation is replaced by a fresh structure before it is passed to the builder, so fields
        ' set by an earlier call do not carry over; being ByRef, the new instance also reaches the
        ' caller.
        cotation = New STR_COTATION
        ' bw and param are passed as 0 for this profile; in this file bw only becomes nonzero in
        ' Build_II_Bisymétrique.
        Mod_SectionsParametrees.SectionIouIImono_Poly(x0, y0, h, b1, tf1, r1, tw, b2, tf2, r2, bw, param, contour, CotationType, cotation, valuecoefdim)
        cotation.nbdimensions = 5
        ' ReDim without Preserve discards any dimensions already stored and allocates indices 0 to
        ' nbdimensions. Index 0 stays unused and entries 1 to 5 are filled below, so nbdimensions
        ' must equal the number of entries written.
        ReDim cotation.dimensions(cotation.nbdimensions)
        idx = 1
        cotation.dimensions(idx).name = "h"
        ' CStr formats with the current culture, so the decimal separator of the listed values
        ' follows the system settings.
        cotation.dimensions(idx).value = CStr(h / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "b"
        cotation.dimensions(idx).value = CStr(b1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "tf"
        cotation.dimensions(idx).value = CStr(tf1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "tw"
        cotation.dimensions(idx).value = CStr(tw / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "r"
        cotation.dimensions(idx).value = CStr(r1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
    End Sub

    ''' <summary>
    ''' Unequal-flange use of the same builder. Each flange is read separately: b1, tf1 and r1 for
    ''' the first, b2, tf2 and r2 for the second, from cells (1, 0) to (1, 7). All eight are listed.
    ''' Defaults give an 18 wide, 1.5 thick first flange and a 12 wide, 1 thick second flange on a
    ''' section 30 high.
    ''' </summary>
    Public Sub Build_I_Monosymétrique(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)
        Dim b1, b2 As Single
        Dim bw As Single = 0
        Dim param As Integer = 0
        Dim h As Single
        Dim idx As Short
        Dim r1, r2, tf1, tf2, tw As Single
        If defaultvalues Then
            h = 30
            b1 = 18
            b2 = 12
            tf1 = 1.5
            tf2 = 1
            tw = 0.71
            r1 = 2
            r2 = 1
        Else
            h = CSng(Grid_Dimensions(1, 0).Value * coefdim)
            b1 = CSng(Grid_Dimensions(1, 1).Value * coefdim)
            b2 = CSng(Grid_Dimensions(1, 2).Value * coefdim)
            tf1 = CSng(Grid_Dimensions(1, 3).Value * coefdim)
            tf2 = CSng(Grid_Dimensions(1, 4).Value * coefdim)
            tw = CSng(Grid_Dimensions(1, 5).Value * coefdim)
            r1 = CSng(Grid_Dimensions(1, 6).Value * coefdim)
            r2 = CSng(Grid_Dimensions(1, 7).Value * coefdim)
        End If
        ' The insertion x comes from b2, not b1; with the defaults x0 = -12 / 2 = -6.
        Dim x0 As Single = -b2 / 2
        Dim y0 As Single = 0
        cotation = New STR_COTATION
        Mod_SectionsParametrees.SectionIouIImono_Poly(x0, y0, h, b1, tf1, r1, tw, b2, tf2, r2, bw, param, contour, CotationType, cotation, valuecoefdim)
        ' Eight entries, indices 1 to 8, in the same order as the grid cells.
        cotation.nbdimensions = 8
        ReDim cotation.dimensions(cotation.nbdimensions)
        idx = 1
        cotation.dimensions(idx).name = "h"
        cotation.dimensions(idx).value = CStr(h / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "b1"
        cotation.dimensions(idx).value = CStr(b1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "b2"
        cotation.dimensions(idx).value = CStr(b2 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "tf1"
        cotation.dimensions(idx).value = CStr(tf1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "tf2"
        cotation.dimensions(idx).value = CStr(tf2 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "tw"
        cotation.dimensions(idx).value = CStr(tw / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "r1"
        cotation.dimensions(idx).value = CStr(r1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "r2"
        cotation.dimensions(idx).value = CStr(r2 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
    End Sub

    Public Sub Build_Té_Symétrique(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)
        Dim b1, b2, bw As Single
        Dim param As Integer
        Dim h As Single
        Dim idx As Short
        Dim r1, r2, tf1 As Single
        ' tf2 and r2 stay 0 on both paths; neither is read from the grid.
        Dim tf2 As Single = 0
        r2 = 0
        bw = 0
        param = 0
        Dim tw As Single
        If defaultvalues Then
            h = 25
            b1 = 15
            tf1 = 1.6
            tw = 1
            r1 = 2
        Else
            h = CSng(Grid_Dimensions(1, 0).Value * coefdim)
            b1 = CSng(Grid_Dimensions(1, 1).Value * coefdim)
            tf1 = CSng(Grid_Dimensions(1, 2).Value * coefdim)
            tw = CSng(Grid_Dimensions(1, 3).Value * coefdim)
            r1 = CSng(Grid_Dimensions(1, 4).Value * coefdim)
        End If
        ' b2 = tw makes the second flange exactly as wide as the web; with defaults b2 = 1.
        b2 = tw
        Dim x0 As Single = -b2 / 2
        Dim y0 As Single = 0
        cotation = New STR_COTATION
        Mod_SectionsParametrees.SectionIouIImono_Poly(x0, y0, h, b1, tf1, r1, tw, b2, tf2, r2, bw, param, contour, CotationType, cotation, valuecoefdim)
        cotation.nbdimensions = 5
        ReDim cotation.dimensions(cotation.nbdimensions)
        idx = 1
        cotation.dimensions(idx).name = "h"
        cotation.dimensions(idx).value = CStr(h / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "b"
        cotation.dimensions(idx).value = CStr(b1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "tf"
        cotation.dimensions(idx).value = CStr(tf1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "tw"
        cotation.dimensions(idx).value = CStr(tw / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "r"
        cotation.dimensions(idx).value = CStr(r1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
    End Sub

    ''' <summary>
    ''' Same mirroring as Build_I_Bisymétrique, plus bw read from cell (1, 5), which is the only
    ''' nonzero bw passed to SectionIouIImono_Poly in this file. Defaults are h 40, b 30, tf 2, tw
    ''' 1, r 1 and bw 20.
    ''' </summary>
    Public Sub Build_II_Bisymétrique(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)
        Dim b1, b2, bw As Single
        Dim param As Integer = 0
        Dim h As Single
        Dim idx As Short
        Dim r1, r2, tf1, tf2, tw As Single
        If defaultvalues Then
            h = 40
            b1 = 30
            tf1 = 2
            tw = 1
            r1 = 1
            bw = 20
        Else
            h = CSng(Grid_Dimensions(1, 0).Value * coefdim)
            b1 = CSng(Grid_Dimensions(1, 1).Value * coefdim)
            tf1 = CSng(Grid_Dimensions(1, 2).Value * coefdim)
            tw = CSng(Grid_Dimensions(1, 3).Value * coefdim)
            r1 = CSng(Grid_Dimensions(1, 4).Value * coefdim)
            bw = CSng(Grid_Dimensions(1, 5).Value * coefdim)
        End If
        b2 = b1
        tf2 = tf1
        r2 = r1
        Dim x0 As Single = -b2 / 2
        Dim y0 As Single = 0
        cotation = New STR_COTATION
        Mod_SectionsParametrees.SectionIouIImono_Poly(x0, y0, h, b1, tf1, r1, tw, b2, tf2, r2, bw, param, contour, CotationType, cotation, valuecoefdim)
        ' Six entries, with bw listed last to match its grid position.
        cotation.nbdimensions = 6
        ReDim cotation.dimensions(cotation.nbdimensions)
        idx = 1
        cotation.dimensions(idx).name = "h"
        cotation.dimensions(idx).value = CStr(h / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "b"
        cotation.dimensions(idx).value = CStr(b1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "tf"
        cotation.dimensions(idx).value = CStr(tf1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "tw"
        cotation.dimensions(idx).value = CStr(tw / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "r"
        cotation.dimensions(idx).value = CStr(r1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "bw"
        cotation.dimensions(idx).value = CStr(bw / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
    End Sub

    Public Sub Build_CornièreAilesEgales(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)
        Dim param As Integer = 0
        Dim h1, h2 As Single
        Dim idx As Short
        Dim r1, r2, re, ri, t1 As Single
        If defaultvalues Then
            h1 = 10
            t1 = 1
            r1 = 0.5
            ri = 1
            re = 1
        Else
            h1 = CSng(Grid_Dimensions(1, 0).Value * coefdim)
            t1 = CSng(Grid_Dimensions(1, 1).Value * coefdim)
            r1 = CSng(Grid_Dimensions(1, 2).Value * coefdim)
            ri = CSng(Grid_Dimensions(1, 3).Value * coefdim)
            re = CSng(Grid_Dimensions(1, 4).Value * coefdim)
        End If
        ' With defaults this gives h1 = h2 = 10, t1 = t2 = 1 and r1 = r2 = 0.5.
        h2 = h1
        Dim t2 As Single = t1
        r2 = r1
        Dim x0 As Single = 0
        Dim y0 As Single = 0
        cotation = New STR_COTATION
        Mod_SectionsParametrees.SectionCorniere_Poly(x0, y0, h1, h2, t1, t2, r1, r2, ri, re, param, contour, CotationType, cotation, valuecoefdim)
        ' Five entries listed under the single names h, t and r, since the second set only copies
        ' the first.
        cotation.nbdimensions = 5
        ReDim cotation.dimensions(cotation.nbdimensions)
        idx = 1
        cotation.dimensions(idx).name = "h"
        cotation.dimensions(idx).value = CStr(h1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "t"
        cotation.dimensions(idx).value = CStr(t1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "r"
        cotation.dimensions(idx).value = CStr(r1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "ri"
        cotation.dimensions(idx).value = CStr(ri / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "re"
        cotation.dimensions(idx).value = CStr(re / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
    End Sub

    ''' <summary>
    ''' Like the equal version, but h2 is read from cell (1, 1), which shifts the later cells by
    ''' one: t at (1, 2), r at (1, 3), ri at (1, 4) and re at (1, 5). Defaults are h1 8 and h2 12.
    ''' </summary>
    Public Sub Build_CornièreAilesInégales(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)
        Dim param As Integer = 0
        Dim h1, h2 As Single
        Dim idx As Short
        Dim r1, r2, re, ri, t1 As Single
        If defaultvalues Then
            h1 = 8
            h2 = 12
            t1 = 1
            r1 = 0.5
            ri = 1
            re = 1
        Else
            h1 = CSng(Grid_Dimensions(1, 0).Value * coefdim)
            h2 = CSng(Grid_Dimensions(1, 1).Value * coefdim)
            t1 = CSng(Grid_Dimensions(1, 2).Value * coefdim)
            r1 = CSng(Grid_Dimensions(1, 3).Value * coefdim)
            ri = CSng(Grid_Dimensions(1, 4).Value * coefdim)
            re = CSng(Grid_Dimensions(1, 5).Value * coefdim)
        End If
        ' Only one thickness and one radius are read, so t2 and r2 copy t1 and r1 on both paths.
        Dim t2 As Single = t1
        r2 = r1
        Dim x0 As Single = 0
        Dim y0 As Single = 0
        cotation = New STR_COTATION
        Mod_SectionsParametrees.SectionCorniere_Poly(x0, y0, h1, h2, t1, t2, r1, r2, ri, re, param, contour, CotationType, cotation, valuecoefdim)
        ' Six entries: h1 and h2 separately, then the shared t, r, ri and re.
        cotation.nbdimensions = 6
        ReDim cotation.dimensions(cotation.nbdimensions)
        idx = 1
        cotation.dimensions(idx).name = "h1"
        cotation.dimensions(idx).value = CStr(h1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "h2"
        cotation.dimensions(idx).value = CStr(h2 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "t"
        cotation.dimensions(idx).value = CStr(t1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "r"
        cotation.dimensions(idx).value = CStr(r1 / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "ri"
        cotation.dimensions(idx).value = CStr(ri / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "re"
        cotation.dimensions(idx).value = CStr(re / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
    End Sub

    ''' <summary>
    ''' Uses a separate builder, SectionIbisymRenfort_Poly, which takes a single b, tf and r set
    ''' plus hr instead of two flange sets. Six values are read from cells (1, 0) to (1, 5) and
    ''' listed in the same order.
    ''' </summary>
    Public Sub Build_I_BisymétriqueAvecRenfort(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)
        Dim b As Single
        Dim param As Integer = 0
        Dim h, hr As Single
        Dim idx As Short
        Dim r, tf, tw As Single
        If defaultvalues Then
            h = 30
            b = 15
            tf = 1.07
            tw = 0.71
            r = 1.5
            hr = 15
        Else
            h = CSng(Grid_Dimensions(1, 0).Value * coefdim)
            b = CSng(Grid_Dimensions(1, 1).Value * coefdim)
            tf = CSng(Grid_Dimensions(1, 2).Value * coefdim)
            tw = CSng(Grid_Dimensions(1, 3).Value * coefdim)
            r = CSng(Grid_Dimensions(1, 4).Value * coefdim)
            hr = CSng(Grid_Dimensions(1, 5).Value * coefdim)
        End If
        ' Minus half the flange width, as for the symmetric I: -7.5 with the default b of 15.
        Dim x0 As Single = -b / 2
        Dim y0 As Single = 0
        cotation = New STR_COTATION
        ' This builder has no second-flange or bw arguments; hr follows tw in its parameter list.
        Mod_SectionsParametrees.SectionIbisymRenfort_Poly(x0, y0, h, b, tf, r, tw, hr, param, contour, CotationType, cotation, valuecoefdim)
        cotation.nbdimensions = 6
        ReDim cotation.dimensions(cotation.nbdimensions)
        idx = 1
        cotation.dimensions(idx).name = "h"
        cotation.dimensions(idx).value = CStr(h / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "b"
        cotation.dimensions(idx).value = CStr(b / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "tf"
        cotation.dimensions(idx).value = CStr(tf / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "tw"
        cotation.dimensions(idx).value = CStr(tw / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "r"
        cotation.dimensions(idx).value = CStr(r / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
        idx += 1
        cotation.dimensions(idx).name = "hr"
        cotation.dimensions(idx).value = CStr(hr / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
    End Sub

    ''' <summary>
    ''' Only a diameter is read, from cell (1, 0). epaisseur stays 0 and is passed as the thickness
    ''' to SectionRondPleinOuCreux_Poly, and the dimension list holds the single entry d.
    ''' </summary>
    Public Sub Build_RondPlein(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)
        Dim diametre As Single
        Dim param As Integer = 0
        Dim idx As Short
        Dim epaisseur As Single = 0
        If defaultvalues Then
            diametre = 10
        Else
            diametre = CSng(Grid_Dimensions(1, 0).Value * coefdim)
        End If
        ' Unlike the other profiles, the insertion point is offset by the radius in both x and y;
        ' the default diameter of 10 gives (5, 5).
        Dim x0 As Single = diametre / 2
        Dim y0 As Single = diametre / 2
        cotation = New STR_COTATION
        Mod_SectionsParametrees.SectionRondPleinOuCreux_Poly(x0, y0, diametre, epaisseur, param, contour, CotationType, cotation, valuecoefdim)
        ' One entry at index 1, with index 0 left unused as in the other methods.
        cotation.nbdimensions = 1
        ReDim cotation.dimensions(cotation.nbdimensions)
        idx = 1
        cotation.dimensions(idx).name = "d"
        cotation.dimensions(idx).value = CStr(diametre / valuecoefdim)
        cotation.dimensions(idx).unit = current_units
    End Sub

End Class
