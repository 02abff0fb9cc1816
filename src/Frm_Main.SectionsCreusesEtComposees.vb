' Builds the outline and the labelled dimension list of several hollow and composite sections for
' the main form, with one Build_ method per shape. Each method takes its sizes either from fixed
' defaults or from column 1 of Grid_Dimensions multiplied by coefdim. It then passes them to a
' matching *_Poly routine, which receives contour, nbpoly, CotationType, cotation and
' valuecoefdim. Afterwards it rebuilds cotation.dimensions, giving each entry a name, its size
' divided by valuecoefdim and a unit. cotation is replaced by a new STR_COTATION before each
' *_Poly call, so nothing from an earlier section survives in it.
Imports System.Math
Imports SectionProperties

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    'Section générée
#Region "Méthodes de construction de la section"
    ''' <summary>
    ''' Reads a diameter and a wall thickness, builds the outline through
    ''' SectionRondPleinOuCreux_Poly and lists the two sizes as "d" and "t".
    ''' </summary>
    Public Sub Build_RondCreux(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, _
                                 ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)
        Dim hauteur As Single, nbpoly As Integer = 0
        Dim cmpt As Short, di_p As Single, ep As Single

        ' With defaults the sizes are d = 10 and t = 1, used as they are without coefdim scaling;
        ' otherwise grid rows 0 and 1 hold d and t.
        If defaultvalues = True Then
            hauteur = 10 : ep = 1
        Else
            hauteur = Grid_Dimensions.Item(1, 0).Value * coefdim
            ep = Grid_Dimensions.Item(1, 1).Value * coefdim
        End If

        ' di_p and yb are both half the diameter, so the default d = 10 gives di_p = 5 and yb = 5.
        di_p = hauteur / 2 : Dim yb As Single = hauteur / 2
        cotation = New STR_COTATION

        Call SectionRondPleinOuCreux_Poly(di_p, yb, hauteur, ep, nbpoly, contour, CotationType, cotation, valuecoefdim)
        cotation.nbdimensions = 2
        ' ReDim without Preserve allocates a new array of indices 0 to nbdimensions, so the list
        ' is written here from scratch and index 0 stays unused.
        ReDim cotation.dimensions(cotation.nbdimensions)

        cmpt = 1 : cotation.dimensions(cmpt).name = "d"
        ' Dividing by valuecoefdim turns the scaled size back into display units, for example
        ' hauteur 20 with valuecoefdim 10 is shown as 2.
        cotation.dimensions(cmpt).value = hauteur / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "t"
        cotation.dimensions(cmpt).value = ep / valuecoefdim : cotation.dimensions(cmpt).unit = current_units

    End Sub
    ''' <summary>
    ''' Reads height, width, thickness and two radii from grid rows 0 to 4, builds the outline
    ''' through SectionRectangleCreuxArrondi's SectionRectangleCreux_Poly and lists five sizes.
    ''' </summary>
    Public Sub Build_RectangleCreuxArrondi(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, _
                              ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)
        Dim hauteur As Single, largeur As Single, nbpoly As Integer = 0
        Dim epaisseur As Single, cmpt As Short, ri As Single, re As Single

        ' xb is 0 and yb is minus half the width, so the default width of 10 gives yb = -5.
        Dim xb As Single = 0
        If defaultvalues = True Then
            hauteur = 20 : largeur = 10 : epaisseur = 1 : re = 2 : ri = 3
        Else
            hauteur = Grid_Dimensions.Item(1, 0).Value * coefdim
            largeur = Grid_Dimensions.Item(1, 1).Value * coefdim
            epaisseur = Grid_Dimensions.Item(1, 2).Value * coefdim
            re = Grid_Dimensions.Item(1, 3).Value * coefdim
            ri = Grid_Dimensions.Item(1, 4).Value * coefdim
        End If
        Dim yb As Single = -largeur / 2
        cotation = New STR_COTATION

        Call SectionRectangleCreux_Poly(yb, xb, hauteur, largeur, epaisseur, re, ri, nbpoly, contour, CotationType, cotation, valuecoefdim)
        ' Five entries fill indices 1 to 5 of the six-slot array.
        cotation.nbdimensions = 5
        ReDim cotation.dimensions(cotation.nbdimensions)
        cmpt = 1 : cotation.dimensions(cmpt).name = "h"
        cotation.dimensions(cmpt).value = hauteur / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "b"
        cotation.dimensions(cmpt).value = largeur / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "t"
        cotation.dimensions(cmpt).value = epaisseur / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        ' The entry named "ri" takes its value from re (grid row 3), and the entry named "re"
        ' below takes it from ri (grid row 4).
        cmpt += 1 : cotation.dimensions(cmpt).name = "ri"
        cotation.dimensions(cmpt).value = re / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "re"
        cotation.dimensions(cmpt).value = ri / valuecoefdim : cotation.dimensions(cmpt).unit = current_units

    End Sub
    ''' <summary>
    ''' Reads seven sizes from grid rows 0 to 6 in the order h, b, tf, tw, r, then the values stored
    ''' in re and ri. It builds the outline through SectionCparallele_Poly with both origin
    ''' coordinates at 0.
    ''' </summary>
    Public Sub Build_C_SymétriqueParallèle(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, _
                                 ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)
        Dim hauteur As Single, largeur As Single, epaisseur_s As Single, epaisseur_w As Single, nbpoly As Integer = 0
        Dim cmpt As Short, ri As Single, re As Single, r As Single

        ' Defaults: h = 20, b = 10, tf = 1.8, tw = 0.8 and all three radii equal to 1.
        If defaultvalues = True Then
            hauteur = 20 : largeur = 10 : epaisseur_s = 1.8 : epaisseur_w = 0.8
            r = 1 : re = 1 : ri = 1
        Else
            hauteur = Grid_Dimensions.Item(1, 0).Value * coefdim
            largeur = Grid_Dimensions.Item(1, 1).Value * coefdim
            epaisseur_s = Grid_Dimensions.Item(1, 2).Value * coefdim
            epaisseur_w = Grid_Dimensions.Item(1, 3).Value * coefdim
            r = Grid_Dimensions.Item(1, 4).Value * coefdim
            re = Grid_Dimensions.Item(1, 5).Value * coefdim
            ri = Grid_Dimensions.Item(1, 6).Value * coefdim
        End If

        Dim yb As Single = 0, xb As Single = 0
        cotation = New STR_COTATION

        Call SectionCparallele_Poly(yb, xb, hauteur, largeur, epaisseur_s, epaisseur_w, r, re, ri, nbpoly, contour, CotationType, cotation, valuecoefdim)
        ' Seven entries fill indices 1 to 7; their order matches the grid row order above.
        cotation.nbdimensions = 7
        ReDim cotation.dimensions(cotation.nbdimensions)
        cmpt = 1 : cotation.dimensions(cmpt).name = "h"
        cotation.dimensions(cmpt).value = hauteur / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "b"
        cotation.dimensions(cmpt).value = largeur / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "tf"
        cotation.dimensions(cmpt).value = epaisseur_s / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "tw"
        cotation.dimensions(cmpt).value = epaisseur_w / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "r"
        cotation.dimensions(cmpt).value = r / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "ri"
        cotation.dimensions(cmpt).value = re / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "re"
        cotation.dimensions(cmpt).value = ri / valuecoefdim : cotation.dimensions(cmpt).unit = current_units

    End Sub
    ''' <summary>
    ''' Reads nine values from the grid with a running row counter, so rows 0 to 8 map in
    ''' declaration order. Adding a value means shifting every later row.
    ''' </summary>
    Public Sub Build_C_SymétriqueIncliné(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, _
                               ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)
        Dim hauteur As Single, largeur As Single, epaisseur_s As Single, u As Single, p As Single, epaisseur_w As Single, nbpoly As Integer = 0
        Dim cmpt As Short, ri As Single, re As Single, r As Single, pente As Single

        If defaultvalues = True Then
            ' By default u is half the width, 10 / 2 = 5, and the slope is 10 percent.
            hauteur = 20 : largeur = 10 : epaisseur_s = 1.6 : u = largeur / 2
            p = 10 : epaisseur_w = 0.8 : r = 1 : re = 1 : ri = 1
        Else
            cmpt = 0
            hauteur = Grid_Dimensions.Item(1, cmpt).Value * coefdim
            cmpt += 1 : largeur = Grid_Dimensions.Item(1, cmpt).Value * coefdim
            cmpt += 1 : epaisseur_s = Grid_Dimensions.Item(1, cmpt).Value * coefdim
            cmpt += 1 : u = Grid_Dimensions.Item(1, cmpt).Value * coefdim
            ' The slope is a percentage, not a length, so it is the only value here not multiplied
            ' by coefdim.
            cmpt += 1 : p = Grid_Dimensions.Item(1, cmpt).Value
            cmpt += 1 : epaisseur_w = Grid_Dimensions.Item(1, cmpt).Value * coefdim
            cmpt += 1 : r = Grid_Dimensions.Item(1, cmpt).Value * coefdim
            cmpt += 1 : re = Grid_Dimensions.Item(1, cmpt).Value * coefdim
            cmpt += 1 : ri = Grid_Dimensions.Item(1, cmpt).Value * coefdim
        End If
        ' The percentage becomes a ratio before it reaches SectionCincline_Poly, for example p =
        ' 10 gives pente = 0.1.
        pente = p / 100
        Dim yb As Single = 0, xb As Single = 0
        cotation = New STR_COTATION

        Call SectionCincline_Poly(yb, xb, hauteur, largeur, epaisseur_s, u, pente, epaisseur_w, r, re, ri, nbpoly, contour, CotationType, cotation, valuecoefdim)

        ' 12 - 3 evaluates to 9, one slot for each entry written below.
        cotation.nbdimensions = 12 - 3
        ' cmpt starts at 0 and each entry pre-increments it, so the first entry still lands at
        ' index 1.
        cmpt = 0 : ReDim cotation.dimensions(cotation.nbdimensions)

        cmpt += 1 : cotation.dimensions(cmpt).name = "h"
        cotation.dimensions(cmpt).value = hauteur / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "b"
        cotation.dimensions(cmpt).value = largeur / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "tf"
        cotation.dimensions(cmpt).value = epaisseur_s / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "u"
        cotation.dimensions(cmpt).value = u / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "p%"
        ' The slope is listed as the raw percentage p with unit "%", not divided by valuecoefdim,
        ' so it reads the same in any length unit.
        cotation.dimensions(cmpt).value = p : cotation.dimensions(cmpt).unit = "%"
        cmpt += 1 : cotation.dimensions(cmpt).name = "tw"
        cotation.dimensions(cmpt).value = epaisseur_w / valuecoefdim : cotation.dimensions(cmpt).unit = current_units

        cmpt += 1 : cotation.dimensions(cmpt).name = "r"
        cotation.dimensions(cmpt).value = r / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "ri"
        cotation.dimensions(cmpt).value = re / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "re"
        cotation.dimensions(cmpt).value = ri / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
    End Sub
    ''' <summary>
    ''' Reads eight sizes from grid rows 0 to 7 and builds the outline through
    ''' SectionIavecSemelleAdd_Poly. The sizes are the height, the flange width and thickness, the
    ''' web thickness, the radius, then the values listed below as bs, ts and d.
    ''' </summary>
    Sub Build_I_BisymétriqueAvecSemelleAdditionnelle(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, _
                                ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)
        Dim hauteur As Single, Bf As Single, Ts As Single
        Dim tw As Single, r As Single, Bs As Single, Ds As Single, D As Single

        Dim nbpoly As Integer = 0

        If defaultvalues = True Then
            ' Defaults: h = 30, b = 15, tf = 1.07, tw = 0.71, r = 1.5, bs = 21, ts = 1.6, d = 0.4.
            hauteur = 30 : Bf = 15 : Ts = 1.07 : tw = 0.71 : r = 1.5
            Bs = 21 : Ds = 1.6 : D = 0.4
        Else
            hauteur = Grid_Dimensions.Item(1, 0).Value * coefdim
            Bf = Grid_Dimensions.Item(1, 1).Value * coefdim
            Ts = Grid_Dimensions.Item(1, 2).Value * coefdim
            tw = Grid_Dimensions.Item(1, 3).Value * coefdim
            r = Grid_Dimensions.Item(1, 4).Value * coefdim
            Bs = Grid_Dimensions.Item(1, 5).Value * coefdim
            Ds = Grid_Dimensions.Item(1, 6).Value * coefdim
            D = Grid_Dimensions.Item(1, 7).Value * coefdim
        End If

        Dim cmpt As Short
        ' yb is minus half the flange width, which is -7.5 with the default b = 15; xb is 0.
        Dim yb As Single = -Bf / 2
        Dim xb As Single = 0

        cotation = New STR_COTATION

        ' The argument order here (hauteur, Bf, Ts, r, tw, ...) differs from the grid row order
        ' (tw before r), so both orders must be kept in step by hand.
        Call SectionIavecSemelleAdd_Poly(yb, xb, hauteur, Bf, Ts, r, tw, Bs, Ds, D, nbpoly, contour, CotationType, cotation, valuecoefdim)
        ' Eight entries fill indices 1 to 8, listing Ts as "tf" and Ds as "ts".
        cotation.nbdimensions = 8 : ReDim cotation.dimensions(cotation.nbdimensions)
        cmpt = 1 : cotation.dimensions(cmpt).name = "h"
        cotation.dimensions(cmpt).value = hauteur / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "b"
        cotation.dimensions(cmpt).value = Bf / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "tf"
        cotation.dimensions(cmpt).value = Ts / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "tw"
        cotation.dimensions(cmpt).value = tw / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "r"
        cotation.dimensions(cmpt).value = r / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "bs"
        cotation.dimensions(cmpt).value = Bs / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "ts"
        cotation.dimensions(cmpt).value = Ds / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "d"
        cotation.dimensions(cmpt).value = D / valuecoefdim : cotation.dimensions(cmpt).unit = current_units

    End Sub
    ''' <summary>
    ''' Reads nine sizes from grid rows 0 to 8: the height, two flange widths and thicknesses, the
    ''' web thickness, two radii and bw. It builds the outline through SectionIouIImono_Poly.
    ''' </summary>
    Public Sub Build_II_Monosymétrique(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, _
                                 ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)
        Dim hauteur As Single, Bf1 As Single, Bf2 As Single, tf1 As Single, tf2 As Single, tw As Single, nbpoly As Integer = 0
        Dim cmpt As Short, r1 As Single, r2 As Single, bw1 As Single, yb As Single, xb As Single

        If defaultvalues = True Then
            ' Defaults: h = 40, flanges 30 by 2 and 25 by 1.5, tw = 1, both radii 1 and bw = 15.
            hauteur = 40 : Bf1 = 30 : Bf2 = 25 : tf1 = 2 : tf2 = 1.5 : tw = 1 : r1 = 1 : r2 = 1 : bw1 = 15
        Else
            hauteur = Grid_Dimensions.Item(1, 0).Value * coefdim
            Bf1 = Grid_Dimensions.Item(1, 1).Value * coefdim
            Bf2 = Grid_Dimensions.Item(1, 2).Value * coefdim
            tf1 = Grid_Dimensions.Item(1, 3).Value * coefdim
            tf2 = Grid_Dimensions.Item(1, 4).Value * coefdim
            tw = Grid_Dimensions.Item(1, 5).Value * coefdim
            r1 = Grid_Dimensions.Item(1, 6).Value * coefdim
            r2 = Grid_Dimensions.Item(1, 7).Value * coefdim
            bw1 = Grid_Dimensions.Item(1, 8).Value * coefdim
        End If
        ' yb is minus half the first flange width, -15 with the defaults, and xb is 0.
        yb = -Bf1 / 2 : xb = 0
        cotation = New STR_COTATION

        ' The call takes the first flange's width, thickness and radius, then tw, then the second
        ' flange's group, then bw1. This order differs from the grid rows, which list both widths
        ' before both thicknesses.
        Call SectionIouIImono_Poly(yb, xb, hauteur, Bf1, tf1, r1, tw, Bf2, tf2, r2, bw1, nbpoly, contour, CotationType, cotation, valuecoefdim)
        cotation.nbdimensions = 9
        ReDim cotation.dimensions(cotation.nbdimensions)
        cmpt = 1 : cotation.dimensions(cmpt).name = "h"
        cotation.dimensions(cmpt).value = hauteur / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "b1"
        cotation.dimensions(cmpt).value = Bf1 / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "b2"
        cotation.dimensions(cmpt).value = Bf2 / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "tf1"
        cotation.dimensions(cmpt).value = tf1 / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "tf2"
        cotation.dimensions(cmpt).value = tf2 / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "tw"
        cotation.dimensions(cmpt).value = tw / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "r1"
        cotation.dimensions(cmpt).value = r1 / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "r2"
        cotation.dimensions(cmpt).value = r2 / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "bw"
        cotation.dimensions(cmpt).value = bw1 / valuecoefdim : cotation.dimensions(cmpt).unit = current_units

    End Sub
    ''' <summary>
    ''' Reads a side count and two lengths, builds the outline through
    ''' SectionPolygonePleinOuCreux_Poly with a rotation angle of 0 and lists the three values.
    ''' </summary>
    Public Sub Build_PolygonePlein(ByRef defaultvalues As Boolean, ByRef coefdim As Double, ByRef valuecoefdim As Double, ByRef CotationType As Short, ByRef current_units As String, _
                                ByRef contour As SectionProperties.STR_CONTOUR, ByRef cotation As STR_COTATION)

        ' ang starts at 0 and is passed as the polygon's angle argument.
        Dim nbcote As Integer, p As Single, re As Single, cmpt As Short, ang As Single = 0, nbpoly As Integer = 0

        If defaultvalues = True Then
            ' Defaults: 5 sides, p = 5 and re = 2.
            nbcote = 5 : p = 5 : re = 2
        Else
            ' The side count is a plain number, so it is not scaled by coefdim; assigning the grid
            ' value to an Integer rounds any fractional entry.
            nbcote = Grid_Dimensions.Item(1, 0).Value
            p = Grid_Dimensions.Item(1, 1).Value * coefdim
            re = Grid_Dimensions.Item(1, 2).Value * coefdim
        End If
        Dim xb As Single = 0, yb As Single = 0

        cotation = New STR_COTATION
        ' Unlike the other calls, the origin is passed as xb then yb; both are 0 here, so the
        ' order has no effect.
        Call SectionPolygonePleinOuCreux_Poly(xb, yb, nbcote, p, re, ang, nbpoly, contour, CotationType, cotation, valuecoefdim)

        cotation.nbdimensions = 3 : ReDim cotation.dimensions(cotation.nbdimensions)
        cmpt = 1 : cotation.dimensions(cmpt).name = "n"
        ' The side count is listed unscaled with the unit "côtés", while p and re are divided by
        ' valuecoefdim like every length.
        cotation.dimensions(cmpt).value = nbcote : cotation.dimensions(cmpt).unit = "côtés"
        cmpt += 1 : cotation.dimensions(cmpt).name = "p"
        cotation.dimensions(cmpt).value = p / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
        cmpt += 1 : cotation.dimensions(cmpt).name = "re"
        cotation.dimensions(cmpt).value = re / valuecoefdim : cotation.dimensions(cmpt).unit = current_units
    End Sub

#End Region
End Class
