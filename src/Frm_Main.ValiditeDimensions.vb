' Checks the section dimensions typed into Grid_Dimensions against a set of geometric limits
' chosen by a numeric shape code, and builds a text list of every limit it checked.
' AreDimensionsValid first reads the length unit from column 2, row 0, and derives a factor that
' brings lengths to centimetres. It then reads each dimension from column 1, one grid row per
' dimension, in an order fixed for each shape. Each check fills the next slot of two parallel
' arrays: a pass/fail flag and the condition's label, with err counting the slots used. A final
' loop walks those slots to set the result and fill the ByRef ConditionsARespecter string for the
' caller.
Imports System.Math
Imports Microsoft.Office.Interop
Imports SectionProperties

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

#Region "Fonctions et sub pour  check dimensions "

#Region "AreDimensionsValid"

#Region "Sub Infos relatives aux domaines de validité"
    ''' <summary>
    ''' Declared without an As clause, so the Boolean result comes back typed as Object.
    ''' sectionshape is a String matched against integer Case labels through implicit conversion, so
    ''' the code must be numeric text such as "3". Codes 0 and 20 run no checks and return True. Any
    ''' code outside 0 to 20 returns False with an empty condition list. ConditionsARespecter is
    ''' purely an output and is overwritten on every call.
    ''' </summary>
    Private Function AreDimensionsValid(ByRef sectionshape As String, ByRef ConditionsARespecter As String) 'sub function  row validity domains 
#Region "Déclaration des variables"
        ' ---------------------------------------------------------------
        'déclaration des variables

        AreDimensionsValid = True 'valeur de retour

        ' Reset first so that a call that records no checks (codes 0, 20 or an unknown code) hands
        ' back an empty string, not the previous call's text.
        ConditionsARespecter = "" 'string avec les  conditions à respecter accessible à partir d'Autres subs ou fonctions

        ' The two arrays are parallel and indexed from 1 up to err. Slot 0 is never read. A shape
        ' can therefore record at most 20 checks; shape code 15, with 16 checks, has the longest
        ' list here.
        Dim dimensionsvalide(20) As Boolean ' tableau des valeurs True ou False des conditions
        Dim ConditionsEnvisagees(20) As String ' tableau des conditions envisagées   

        Dim borne As Single

        Dim Errdim As String
        ' Despite its name, err counts every recorded check, passing or failing, and is the index
        ' of the last filled slot in both arrays.
        Dim err As Short 'erreurs des dimensions saisies non cohérentes avec le type de section

#End Region
#Region "Initialisation des variables et unité des longueurs"

        ' défini les valeurs possibles du tableau de validité à true initialement
        For i = 1 To 20 Step 1
            ' Every slot up to err is overwritten by a check before the output loop reads it.
            ' These defaults only matter for slots beyond err, which the loop never visits.
            dimensionsvalide(i) = True
            ConditionsEnvisagees(i) = ""
        Next i

        ' -----------------------------------------------------------------
        err = 0
        ' Margin in centimetres added to the right-hand side of several strict inequalities.
        ' Example for code 2 with tw = 1 and r = 1.5: b must exceed 1 + 3 + 0.01 = 4.01 cm, not
        ' merely 4 cm.
        borne = 0.01

        '----------------------------------------------------------------
        ' unité de longueur dans la grille
        On Error Resume Next
        ' défini à l'unité de base du programme si la case est vide
        Errdim = DEFAULTDATAUNIT
        ' Under On Error Resume Next, if reading this cell throws, Errdim keeps DEFAULTDATAUNIT. A
        ' cell that reads without error replaces the default, even when it is empty.
        Errdim = Grid_Dimensions.Item(2, 0).Value
        On Error GoTo 0
        '-------------------------------------------------------------------------
        ' définition du facteur à appliquer à la longueur saisie afin de l'avoir en cm          
        Dim mult As Double = 1
        ' Only the exact texts "mm" and "cm" are recognised. Any other value, including an empty
        ' cell, leaves mult at 1, so lengths are taken as centimetres. Example: 250 with unit mm
        ' gives 250 × 0.1 = 25 cm.
        Select Case Errdim
            Case "mm"
                mult = 0.1
            Case "cm"
                mult = 1
        End Select

#End Region
#Region "logique des conditions"

        ' Each case reads its own dimensions and appends its checks in a fixed order. That order
        ' is also the order in which the conditions are listed to the user.
        Select Case sectionshape
            ' Code 0 records nothing, so err stays 0 and the function returns True with an empty
            ' condition string.
            Case 0
                'Aucune forme de section définie

            Case 1

                'rectangulaire
                Dim h As Single
                Dim b As Single

                ' Item takes (column, row): column 1 holds the values, and the row index picks the
                ' dimension. For this code, row 0 is h and row 1 is b, so these indices must match
                ' the row where each dimension is entered.
                h = Grid_Dimensions.Item(1, 0).Value * mult
                b = Grid_Dimensions.Item(1, 1).Value * mult

                err += 1
                dimensionsvalide(err) = (h >= 0.1)
                ConditionsEnvisagees(err) = "h >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (b >= 0.1)
                ConditionsEnvisagees(err) = "b >= 0,1 cm"

                err += 1
                ' Passes as long as at least one of h and b reaches 1 cm; the other may be as
                ' small as 0.1 cm.
                dimensionsvalide(err) = (Max(h, b) >= 1)
                ConditionsEnvisagees(err) = "max(h,b) >= 1 cm"

            ' b must clear tw plus a radius on each side, and h must clear two tf plus two radii,
            ' each by more than borne. Example: tf = 1, r = 1.5 needs h > 2 + 3 + 0.01 = 5.01 cm.
            Case 2
                'I, h constant
                Dim h As Single
                Dim b As Single
                Dim tw As Single
                Dim tf As Single
                Dim r As Single

                h = Grid_Dimensions.Item(1, 0).Value * mult
                b = Grid_Dimensions.Item(1, 1).Value * mult
                tf = Grid_Dimensions.Item(1, 2).Value * mult
                tw = Grid_Dimensions.Item(1, 3).Value * mult
                r = Grid_Dimensions.Item(1, 4).Value * mult

                err += 1
                dimensionsvalide(err) = (tw >= 0.1)
                ConditionsEnvisagees(err) = "tw >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (tf >= 0.1)
                ConditionsEnvisagees(err) = "tf >= 0,1 cm"

                err += 1
                ' A radius of exactly zero is accepted; only negative values fail.
                dimensionsvalide(err) = (r >= 0)
                ConditionsEnvisagees(err) = "r >= 0"

                err += 1
                dimensionsvalide(err) = (b > (tw + 2 * r + borne))
                ConditionsEnvisagees(err) = "b > tw + 2r"

                err += 1
                dimensionsvalide(err) = (h > (2 * tf + 2 * r + borne))
                ConditionsEnvisagees(err) = "h > 2tf + 2r"

                err += 1
                dimensionsvalide(err) = (b <= 5 * h)
                ConditionsEnvisagees(err) = "b <= 5h"

                err += 1
                dimensionsvalide(err) = (h <= 15 * b)
                ConditionsEnvisagees(err) = "h <= 15b"

                err += 1
                dimensionsvalide(err) = (Max(h, b) <= 500)
                ConditionsEnvisagees(err) = "max(h,b) <= 500 cm"

            ' Each width is checked with its own radius, r1 for b1 and r2 for b2. The height must
            ' clear both thicknesses and both radii. Example: tf1 = 1, tf2 = 1.2, r1 = r2 = 0.5
            ' needs h > 3.21 cm.
            Case 3
                'I, b1 <> b2, h constant
                Dim h As Single
                Dim b1 As Single
                Dim b2 As Single
                Dim tw As Single
                Dim tf1 As Single
                Dim tf2 As Single
                Dim r1 As Single
                Dim r2 As Single

                h = Grid_Dimensions.Item(1, 0).Value * mult
                b1 = Grid_Dimensions.Item(1, 1).Value * mult
                b2 = Grid_Dimensions.Item(1, 2).Value * mult
                tf1 = Grid_Dimensions.Item(1, 3).Value * mult
                tf2 = Grid_Dimensions.Item(1, 4).Value * mult
                tw = Grid_Dimensions.Item(1, 5).Value * mult
                r1 = Grid_Dimensions.Item(1, 6).Value * mult
                r2 = Grid_Dimensions.Item(1, 7).Value * mult

                err += 1
                dimensionsvalide(err) = (tw >= 0.1)
                ConditionsEnvisagees(err) = "tw >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (tf1 >= 0.1)
                ConditionsEnvisagees(err) = "tf1 >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (tf2 >= 0.1)
                ConditionsEnvisagees(err) = "tf2 >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (r1 >= 0)
                ConditionsEnvisagees(err) = "r1 >= 0"

                err += 1
                dimensionsvalide(err) = (r2 >= 0)
                ConditionsEnvisagees(err) = "r2 >= 0"

                err += 1
                dimensionsvalide(err) = (b1 > (tw + 2 * r1 + borne))
                ConditionsEnvisagees(err) = "b1 > tw + 2r1"

                err += 1
                dimensionsvalide(err) = (b2 > (tw + 2 * r2 + borne))
                ConditionsEnvisagees(err) = "b2 > tw + 2r2"

                err += 1
                dimensionsvalide(err) = (h > (tf1 + tf2 + r1 + r2 + borne))
                ConditionsEnvisagees(err) = "h > tf1 + tf2 + r1 + r2"

                err += 1
                ' Together with the next check, this bounds the ratio between the larger width and
                ' h to a factor of 10 either way.
                dimensionsvalide(err) = (Max(b1, b2) <= 10 * h)
                ConditionsEnvisagees(err) = "max(b1,b2) <= 10h"

                err += 1
                dimensionsvalide(err) = (h <= 10 * Max(b1, b2))
                ConditionsEnvisagees(err) = "h <= 10.max(b1,b2)"

                err += 1
                dimensionsvalide(err) = (Max(h, Max(b1, b2)) <= 500)
                ConditionsEnvisagees(err) = "max(h,b1,b2) <= 500 cm"

            ' Unlike code 2, the height check counts only one tf and one r. Example: tf = 1, r = 1
            ' needs h > 2.01 cm.
            Case 4
                'U constant
                Dim h As Single
                Dim b As Single
                Dim tw As Single
                Dim tf As Single
                Dim r As Single

                h = Grid_Dimensions.Item(1, 0).Value * mult
                b = Grid_Dimensions.Item(1, 1).Value * mult
                tf = Grid_Dimensions.Item(1, 2).Value * mult
                tw = Grid_Dimensions.Item(1, 3).Value * mult
                r = Grid_Dimensions.Item(1, 4).Value * mult

                err += 1
                dimensionsvalide(err) = (tw >= 0.1)
                ConditionsEnvisagees(err) = "tw >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (tf >= 0.1)
                ConditionsEnvisagees(err) = "tf >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (r >= 0)
                ConditionsEnvisagees(err) = "r >= 0"

                err += 1
                dimensionsvalide(err) = (b > (tw + 2 * r + borne))
                ConditionsEnvisagees(err) = "b > tw + 2r"

                err += 1
                dimensionsvalide(err) = (h > (tf + r + borne))
                ConditionsEnvisagees(err) = "h > tf + r"

                err += 1
                dimensionsvalide(err) = (b <= 5 * h)
                ConditionsEnvisagees(err) = "b <= 5h"

                err += 1
                dimensionsvalide(err) = (h <= 10 * b)
                ConditionsEnvisagees(err) = "h <= 10b"

                err += 1
                dimensionsvalide(err) = (Max(h, b) <= 400)
                ConditionsEnvisagees(err) = "max(h,b) <= 400 cm"

            ' The overall width must clear two tw and four radii, and bw sits between 2tw + 2r +
            ' borne and b − 2r. Example: tw = 0.5, r = 1 gives b > 5.01, bw > 3.01 and b ≥ bw + 2.
            Case 5
                'Double U constant
                Dim h As Single
                Dim b As Single
                Dim tw As Single
                Dim tf As Single
                Dim r As Single
                Dim bw As Single

                h = Grid_Dimensions.Item(1, 0).Value * mult
                b = Grid_Dimensions.Item(1, 1).Value * mult
                tf = Grid_Dimensions.Item(1, 2).Value * mult
                tw = Grid_Dimensions.Item(1, 3).Value * mult
                r = Grid_Dimensions.Item(1, 4).Value * mult
                bw = Grid_Dimensions.Item(1, 5).Value * mult

                err += 1
                dimensionsvalide(err) = (tw >= 0.1)
                ConditionsEnvisagees(err) = "tw >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (tf >= 0.1)
                ConditionsEnvisagees(err) = "tf >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (r >= 0)
                ConditionsEnvisagees(err) = "r >= 0"

                err += 1
                dimensionsvalide(err) = (b > (2 * tw + 4 * r + borne))
                ConditionsEnvisagees(err) = "b > 2tw + 4r"

                err += 1
                dimensionsvalide(err) = (b >= (bw + 2 * r))
                ConditionsEnvisagees(err) = "b >= bw + 2r"

                err += 1
                dimensionsvalide(err) = (h > (2 * tf + 2 * r + borne))
                ConditionsEnvisagees(err) = "h > 2tf + 2r"

                err += 1
                dimensionsvalide(err) = (b <= 5 * h)
                ConditionsEnvisagees(err) = "b <= 5h"

                err += 1
                dimensionsvalide(err) = (h <= 10 * b)
                ConditionsEnvisagees(err) = "h <= 15b"

                err += 1
                dimensionsvalide(err) = (Max(h, b) <= 200)
                ConditionsEnvisagees(err) = "max(h,b) <= 500 cm"

                err += 1
                ' Both h and b must reach 1 cm here, not just the larger one as in code 1.
                dimensionsvalide(err) = (Min(h, b) >= 1)
                ConditionsEnvisagees(err) = "min(h,b) >= 1 cm"

                err += 1
                dimensionsvalide(err) = (bw > 2 * tw + 2 * r + borne)
                ConditionsEnvisagees(err) = "bw > 2tw + 2.max(r1,r2)"

            ' Requires b1 ≥ b2. Each width must hold bw plus its own radius, and bw is checked
            ' against the larger of the two radii.
            Case 6
                'Double U, b1<>b2, h constant
                Dim h As Single
                Dim b1 As Single
                Dim b2 As Single
                Dim tw As Single
                Dim tf1 As Single
                Dim tf2 As Single
                Dim r1 As Single
                Dim r2 As Single
                Dim bw As Single

                h = Grid_Dimensions.Item(1, 0).Value * mult
                b1 = Grid_Dimensions.Item(1, 1).Value * mult
                b2 = Grid_Dimensions.Item(1, 2).Value * mult
                tf1 = Grid_Dimensions.Item(1, 3).Value * mult
                tf2 = Grid_Dimensions.Item(1, 4).Value * mult
                tw = Grid_Dimensions.Item(1, 5).Value * mult
                r1 = Grid_Dimensions.Item(1, 6).Value * mult
                r2 = Grid_Dimensions.Item(1, 7).Value * mult
                bw = Grid_Dimensions.Item(1, 8).Value * mult

                err += 1
                dimensionsvalide(err) = (tw >= 0.1)
                ConditionsEnvisagees(err) = "tw >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (tf1 >= 0.1)
                ConditionsEnvisagees(err) = "tf1 >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (tf2 >= 0.1)
                ConditionsEnvisagees(err) = "tf2 >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (r1 >= 0)
                ConditionsEnvisagees(err) = "r1 >= 0"

                err += 1
                dimensionsvalide(err) = (r2 >= 0)
                ConditionsEnvisagees(err) = "r2 >= 0"

                err += 1
                dimensionsvalide(err) = (b1 >= b2)
                ConditionsEnvisagees(err) = "b1 >= b2"

                err += 1
                dimensionsvalide(err) = (b1 >= (bw + 2 * r1))
                ConditionsEnvisagees(err) = "b1 >= bw + 2r1"

                err += 1
                dimensionsvalide(err) = (b2 >= (bw + 2 * r2))
                ConditionsEnvisagees(err) = "b2 >= bw + 2r2"

                err += 1
                dimensionsvalide(err) = (h > (tf1 + tf2 + r1 + r2 + borne))
                ConditionsEnvisagees(err) = "h > tf1 + tf2 + r1 + r2"

                err += 1
                dimensionsvalide(err) = (Max(b1, b2) <= 5 * h)
                ConditionsEnvisagees(err) = "b1 <= 5h"

                err += 1
                dimensionsvalide(err) = (h <= 10 * Max(b1, b2))
                ConditionsEnvisagees(err) = "h <= 10.max(b1,b2)"

                err += 1
                dimensionsvalide(err) = (Max(h, b1) <= 200)
                ConditionsEnvisagees(err) = "max(h,b1) <= 500 cm"

                err += 1
                dimensionsvalide(err) = (Min(h, b2) >= 1)
                ConditionsEnvisagees(err) = "min(h,b2) >= 1 cm"

                err += 1
                ' Using Max(r1, r2) means the larger radius governs. Example: tw = 0.5, r1 = 1, r2
                ' = 0.6 needs bw > 1 + 2 + 0.01 = 3.01 cm.
                dimensionsvalide(err) = (bw > 2 * tw + 2 * Max(r1, r2) + borne)
                ConditionsEnvisagees(err) = "bw > 2tw + 2.max(r1,r2)"

            ' A single diameter, read from row 0, must lie between 0.5 and 100 cm inclusive.
            Case 7
                'Rond
                Dim d As Single

                d = Grid_Dimensions.Item(1, 0).Value * mult

                err += 1
                dimensionsvalide(err) = (d >= 0.5)
                ConditionsEnvisagees(err) = "d >= 0,5 cm"

                err += 1
                dimensionsvalide(err) = (d <= 100)
                ConditionsEnvisagees(err) = "d <= 100 cm"

            ' Besides absolute limits, t is tied to d from both sides: d/100 ≤ t ≤ 0.3d. Example:
            ' d = 10 cm allows t from 0.1 to 3 cm.
            Case 8
                'Tube
                Dim d As Single
                Dim t As Single

                d = Grid_Dimensions.Item(1, 0).Value * mult
                t = Grid_Dimensions.Item(1, 1).Value * mult

                err += 1
                dimensionsvalide(err) = (d >= 0.5)
                ConditionsEnvisagees(err) = "d >= 0,5 cm"

                err += 1
                dimensionsvalide(err) = (d <= 100)
                ConditionsEnvisagees(err) = "d <= 100 cm"

                err += 1
                dimensionsvalide(err) = (t >= 0.1)
                ConditionsEnvisagees(err) = "t >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (d <= 100 * t)
                ConditionsEnvisagees(err) = "d <= 100t"

                err += 1
                dimensionsvalide(err) = (t <= 0.3 * d)
                ConditionsEnvisagees(err) = "t <= 0,3d"

            ' The outer radius may not exceed the inner radius plus t, and each side must hold two
            ' thicknesses, two inner radii and 0.1 cm. Example: t = 0.5, ri = 0.5 needs min(h, b)
            ' ≥ 2.1 cm and max(h, b) ≤ 25 cm.
            Case 9
                'rectangle creux
                Dim h As Single
                Dim b As Single
                Dim t As Single
                Dim ri As Single
                Dim re As Single

                h = Grid_Dimensions.Item(1, 0).Value * mult
                b = Grid_Dimensions.Item(1, 1).Value * mult
                t = Grid_Dimensions.Item(1, 2).Value * mult
                ri = Grid_Dimensions.Item(1, 3).Value * mult
                re = Grid_Dimensions.Item(1, 4).Value * mult

                err += 1
                dimensionsvalide(err) = (Min(h, b) >= 1)
                ConditionsEnvisagees(err) = "min(h,b) >= 1 cm"

                err += 1
                dimensionsvalide(err) = (t >= 0.1)
                ConditionsEnvisagees(err) = "t >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (ri >= 0)
                ConditionsEnvisagees(err) = "ri >= 0"

                err += 1
                dimensionsvalide(err) = (re >= 0)
                ConditionsEnvisagees(err) = "re >= 0"

                err += 1
                dimensionsvalide(err) = (re <= ri + t)
                ConditionsEnvisagees(err) = "re <= ri + t"

                err += 1
                dimensionsvalide(err) = (h >= 2 * re)
                ConditionsEnvisagees(err) = "h >= 2re"

                err += 1
                dimensionsvalide(err) = (b >= 2 * re)
                ConditionsEnvisagees(err) = "b >= 2re"

                err += 1
                ' This margin is the literal 0.1 cm, not borne, and the comparison is non-strict.
                dimensionsvalide(err) = (Min(h, b) >= 2 * t + 2 * ri + 0.1)
                ConditionsEnvisagees(err) = "min(h,b) >= 2t + 2ri + 0,1cm"

                err += 1
                dimensionsvalide(err) = (Max(h, b) <= 50 * t)
                ConditionsEnvisagees(err) = "max(h,b) <= 50t"

            ' r may not exceed tw, and ri is limited by what remains of h after tw and r. Example:
            ' h = 10, tw = 1, r = 0.5 allows ri up to 8.5 and re up to ri + 1.
            Case 10
                'Té
                Dim h As Single
                Dim tw As Single
                Dim r As Single
                Dim ri As Single
                Dim re As Single

                h = Grid_Dimensions.Item(1, 0).Value * mult
                tw = Grid_Dimensions.Item(1, 1).Value * mult
                r = Grid_Dimensions.Item(1, 2).Value * mult
                ri = Grid_Dimensions.Item(1, 3).Value * mult
                re = Grid_Dimensions.Item(1, 4).Value * mult

                err += 1
                dimensionsvalide(err) = (h >= 1)
                ConditionsEnvisagees(err) = "h >= 1 cm"

                err += 1
                dimensionsvalide(err) = (tw >= 0.1)
                ConditionsEnvisagees(err) = "t >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (r >= 0)
                ConditionsEnvisagees(err) = "r >= 0"

                err += 1
                dimensionsvalide(err) = (ri >= 0)
                ConditionsEnvisagees(err) = "ri >= 0"

                err += 1
                dimensionsvalide(err) = (re >= 0)
                ConditionsEnvisagees(err) = "re >= 0"

                err += 1
                dimensionsvalide(err) = (r <= tw)
                ConditionsEnvisagees(err) = "r <= t"

                err += 1
                dimensionsvalide(err) = (ri <= h - tw - r)
                ConditionsEnvisagees(err) = "ri <= h - t - r"

                err += 1
                dimensionsvalide(err) = (re <= ri + tw)
                ConditionsEnvisagees(err) = "re <= ri + t"

                err += 1
                dimensionsvalide(err) = (h <= 50 * tw)
                ConditionsEnvisagees(err) = "h <= 50t"

            ' Same rules as code 10, except that lower bounds use the smaller of h1 and h2 and the
            ' slenderness limit uses the larger.
            Case 11
                'Té avec semelles inférieures différentes h1 & h2
                Dim h1 As Single
                Dim h2 As Single
                Dim tw As Single
                Dim r As Single
                Dim ri As Single
                Dim re As Single

                h1 = Grid_Dimensions.Item(1, 0).Value * mult
                h2 = Grid_Dimensions.Item(1, 1).Value * mult
                tw = Grid_Dimensions.Item(1, 2).Value * mult
                r = Grid_Dimensions.Item(1, 3).Value * mult
                ri = Grid_Dimensions.Item(1, 4).Value * mult
                re = Grid_Dimensions.Item(1, 5).Value * mult

                err += 1
                dimensionsvalide(err) = (Min(h1, h2) >= 1)
                ConditionsEnvisagees(err) = "min(h1,h2) >= 1 cm"

                err += 1
                dimensionsvalide(err) = (tw >= 0.1)
                ConditionsEnvisagees(err) = "t >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (r >= 0)
                ConditionsEnvisagees(err) = "r >= 0"

                err += 1
                dimensionsvalide(err) = (ri >= 0)
                ConditionsEnvisagees(err) = "ri >= 0"

                err += 1
                dimensionsvalide(err) = (re >= 0)
                ConditionsEnvisagees(err) = "re >= 0"

                err += 1
                dimensionsvalide(err) = (r <= tw)
                ConditionsEnvisagees(err) = "r <= t"

                err += 1
                dimensionsvalide(err) = (ri <= Min(h1, h2) - tw - r)
                ConditionsEnvisagees(err) = "ri <= min(h1,h2) - t - r"

                err += 1
                dimensionsvalide(err) = (re <= ri + tw)
                ConditionsEnvisagees(err) = "re <= ri + t"

                err += 1
                dimensionsvalide(err) = (Max(h1, h2) <= 50 * tw)
                ConditionsEnvisagees(err) = "max(h1,h2) <= 50t"

            ' Same limits as code 2 but without borne in the strict checks, plus hr, which must
            ' lie between tf + r and h inclusive.
            Case 12
                'T
                Dim h As Single
                Dim b As Single
                Dim tw As Single
                Dim tf As Single
                Dim r As Single
                Dim hr As Single

                h = Grid_Dimensions.Item(1, 0).Value * mult
                b = Grid_Dimensions.Item(1, 1).Value * mult
                tf = Grid_Dimensions.Item(1, 2).Value * mult
                tw = Grid_Dimensions.Item(1, 3).Value * mult
                r = Grid_Dimensions.Item(1, 4).Value * mult
                hr = Grid_Dimensions.Item(1, 5).Value * mult

                err += 1
                dimensionsvalide(err) = (tw >= 0.1)
                ConditionsEnvisagees(err) = "tw >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (tf >= 0.1)
                ConditionsEnvisagees(err) = "tf >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (r >= 0)
                ConditionsEnvisagees(err) = "r >= 0"

                err += 1
                dimensionsvalide(err) = (b > (tw + 2 * r))
                ConditionsEnvisagees(err) = "b > tw + 2r"

                err += 1
                dimensionsvalide(err) = (h > (2 * tf + 2 * r))
                ConditionsEnvisagees(err) = "h > 2tf + 2r"

                err += 1
                dimensionsvalide(err) = (b <= 5 * h)
                ConditionsEnvisagees(err) = "b <= 5h"

                err += 1
                dimensionsvalide(err) = (h <= 10 * b)
                ConditionsEnvisagees(err) = "h <= 15b"

                err += 1
                dimensionsvalide(err) = (Max(h, b) <= 200)
                ConditionsEnvisagees(err) = "max(h,b) <= 500 cm"

                err += 1
                dimensionsvalide(err) = (hr >= (tf + r))
                ConditionsEnvisagees(err) = "hr >= tf + r"

                err += 1
                dimensionsvalide(err) = (hr <= h)
                ConditionsEnvisagees(err) = "hr <= h"

            ' Adds the bs, ts and d checks to the code 12 set. d must be strictly below 0.45b; for
            ' example, b = 20 needs d < 9 cm.
            Case 13
                'I Bridée
                Dim h As Single
                Dim b As Single
                Dim tw As Single
                Dim tf As Single
                Dim r As Single
                Dim bs As Single
                Dim ts As Single
                Dim d As Single

                h = Grid_Dimensions.Item(1, 0).Value * mult
                b = Grid_Dimensions.Item(1, 1).Value * mult
                tf = Grid_Dimensions.Item(1, 2).Value * mult
                tw = Grid_Dimensions.Item(1, 3).Value * mult
                r = Grid_Dimensions.Item(1, 4).Value * mult
                bs = Grid_Dimensions.Item(1, 5).Value * mult
                ts = Grid_Dimensions.Item(1, 6).Value * mult
                d = Grid_Dimensions.Item(1, 7).Value * mult

                err += 1
                dimensionsvalide(err) = (tw >= 0.1)
                ConditionsEnvisagees(err) = "tw >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (tf >= 0.1)
                ConditionsEnvisagees(err) = "tf >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (r >= 0)
                ConditionsEnvisagees(err) = "r >= 0"

                err += 1
                dimensionsvalide(err) = (b > (tw + 2 * r))
                ConditionsEnvisagees(err) = "b > tw + 2r"

                err += 1
                dimensionsvalide(err) = (h > (2 * tf + 2 * r))
                ConditionsEnvisagees(err) = "h > 2tf + 2r"

                err += 1
                dimensionsvalide(err) = (b <= 5 * h)
                ConditionsEnvisagees(err) = "b <= 5h"

                err += 1
                dimensionsvalide(err) = (h <= 10 * b)
                ConditionsEnvisagees(err) = "h <= 15b"

                err += 1
                dimensionsvalide(err) = (Max(h, b) <= 200)
                ConditionsEnvisagees(err) = "max(h,b) <= 500 cm"

                err += 1
                dimensionsvalide(err) = (bs >= tw)
                ConditionsEnvisagees(err) = "bs >= tw"

                err += 1
                dimensionsvalide(err) = (bs <= 4 * b)
                ConditionsEnvisagees(err) = "bs <= 4b"

                err += 1
                dimensionsvalide(err) = (ts >= 0.1)
                ConditionsEnvisagees(err) = "ts >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (ts <= 10 * tf)
                ConditionsEnvisagees(err) = "ts <= 10tf"

                err += 1
                dimensionsvalide(err) = (d >= 0.1)
                ConditionsEnvisagees(err) = "d >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (d < 0.45 * b)
                ConditionsEnvisagees(err) = "d <= 0,45b"

            ' re must stay strictly below the smaller of h/2 and b, and must not exceed ri plus
            ' the thicker of tf and tw.
            Case 14
                'CAISSON CAISSON RECTANGULAIRE CREUX
                Dim h As Single
                Dim b As Single
                Dim tw As Single
                Dim tf As Single
                Dim r As Single
                Dim ri As Single
                Dim re As Single

                h = Grid_Dimensions.Item(1, 0).Value * mult
                b = Grid_Dimensions.Item(1, 1).Value * mult
                tf = Grid_Dimensions.Item(1, 2).Value * mult
                tw = Grid_Dimensions.Item(1, 3).Value * mult
                r = Grid_Dimensions.Item(1, 4).Value * mult
                ri = Grid_Dimensions.Item(1, 5).Value * mult
                re = Grid_Dimensions.Item(1, 6).Value * mult

                err += 1
                dimensionsvalide(err) = (tw >= 0.1)
                ConditionsEnvisagees(err) = "tw >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (tf >= 0.1)
                ConditionsEnvisagees(err) = "tf >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (r >= 0)
                ConditionsEnvisagees(err) = "r >= 0"

                err += 1
                dimensionsvalide(err) = (ri >= 0)
                ConditionsEnvisagees(err) = "ri >= 0"

                err += 1
                dimensionsvalide(err) = (re >= 0)
                ConditionsEnvisagees(err) = "re >= 0"

                err += 1
                dimensionsvalide(err) = (re <= (ri + Max(tf, tw)))
                ConditionsEnvisagees(err) = "re <= ri + max(tf,tw)"

                err += 1
                dimensionsvalide(err) = (re < (Min(h / 2, b)))
                ConditionsEnvisagees(err) = "re <= min(h/2,b)"

                err += 1
                dimensionsvalide(err) = (b > tw + ri + r)
                ConditionsEnvisagees(err) = "b > tw + ri + r"

                err += 1
                dimensionsvalide(err) = (h > 2 * tf + 2 * ri)
                ConditionsEnvisagees(err) = "h > 2tf + 2ri"

                err += 1
                dimensionsvalide(err) = (b <= 2 * h)
                ConditionsEnvisagees(err) = "b <= 2h"

                err += 1
                dimensionsvalide(err) = (h <= 10 * b)
                ConditionsEnvisagees(err) = "h <= 10b"

                err += 1
                dimensionsvalide(err) = (Max(h, b) <= 100)
                ConditionsEnvisagees(err) = "max(h,b) <= 100 cm"

            ' Adds u and p to the code 14 checks. u must lie between r and b − tw − ri, and the
            ' height check counts four tf instead of two.
            Case 15
                'CAISSON TRAPEZOIDAL CREUX
                Dim h As Single
                Dim b As Single
                Dim tw As Single
                Dim tf As Single
                Dim r As Single
                Dim ri As Single
                Dim re As Single
                Dim u As Single
                Dim p As Single

                h = Grid_Dimensions.Item(1, 0).Value * mult
                b = Grid_Dimensions.Item(1, 1).Value * mult
                tf = Grid_Dimensions.Item(1, 2).Value * mult
                u = Grid_Dimensions.Item(1, 3).Value * mult
                ' p is read without mult because it is a percentage, checked below to lie between
                ' 1 and 15, so the length unit does not apply.
                p = Grid_Dimensions.Item(1, 4).Value
                tw = Grid_Dimensions.Item(1, 5).Value * mult
                r = Grid_Dimensions.Item(1, 6).Value * mult
                ri = Grid_Dimensions.Item(1, 7).Value * mult
                re = Grid_Dimensions.Item(1, 8).Value * mult

                err += 1
                dimensionsvalide(err) = (tw >= 0.1)
                ConditionsEnvisagees(err) = "tw >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (tf >= 0.1)
                ConditionsEnvisagees(err) = "tf >= 0,1 cm"

                err += 1
                dimensionsvalide(err) = (r >= 0)
                ConditionsEnvisagees(err) = "r >= 0"

                err += 1
                dimensionsvalide(err) = (ri >= 0)
                ConditionsEnvisagees(err) = "ri >= 0"

                err += 1
                dimensionsvalide(err) = (re >= 0)
                ConditionsEnvisagees(err) = "re >= 0"

                err += 1
                dimensionsvalide(err) = (u >= (r))
                ConditionsEnvisagees(err) = "u >= r"

                err += 1
                dimensionsvalide(err) = (u <= (b - tw - ri))
                ConditionsEnvisagees(err) = "u <= b - tw - ri"

                err += 1
                dimensionsvalide(err) = (p >= 1)
                ConditionsEnvisagees(err) = "p >= 1%"

                err += 1
                dimensionsvalide(err) = (p <= 15)
                ConditionsEnvisagees(err) = "p <= 15%"

                err += 1
                dimensionsvalide(err) = (re <= (ri + Max(tf, tw)))
                ConditionsEnvisagees(err) = "re <= ri + max(tf,tw)"

                err += 1
                dimensionsvalide(err) = (re < (Min(h / 2, b)))
                ConditionsEnvisagees(err) = "re <= min(h/2,b)"

                err += 1
                dimensionsvalide(err) = (b > (tw + ri + r))
                ConditionsEnvisagees(err) = "b > tw + ri + r"

                err += 1
                dimensionsvalide(err) = (h > 4 * tf + 2 * ri)
                ConditionsEnvisagees(err) = "h > 4tf + 2ri"

                err += 1
                dimensionsvalide(err) = (b <= 2 * h)
                ConditionsEnvisagees(err) = "b <= 2h"

                err += 1
                dimensionsvalide(err) = (h <= 10 * b)
                ConditionsEnvisagees(err) = "h <= 10b"

                err += 1
                dimensionsvalide(err) = (Max(h, b) <= 100)
                ConditionsEnvisagees(err) = "max(h,b) <= 100 cm"

            ' n is read without mult because it is a count, accepted from 3 to 16 inclusive. p and
            ' re are lengths converted to centimetres.
            Case 16
                'Caisson SANDWIC
                Dim n As Single
                Dim p As Single
                Dim re As Single

                n = Grid_Dimensions.Item(1, 0).Value
                p = Grid_Dimensions.Item(1, 1).Value * mult
                re = Grid_Dimensions.Item(1, 2).Value * mult

                err += 1
                dimensionsvalide(err) = ((n >= 3) And (n <= 16))
                ConditionsEnvisagees(err) = "3 <= n <= 16"

                err += 1
                dimensionsvalide(err) = (p >= 1)
                ConditionsEnvisagees(err) = "p >= 1 cm"

                err += 1
                dimensionsvalide(err) = (re >= 0)
                ConditionsEnvisagees(err) = "re >= 0"

                err += 1
                ' Example: p = 10 cm allows re from 0 to 8 cm.
                dimensionsvalide(err) = (re <= 0.8 * p)
                ConditionsEnvisagees(err) = "re <= 0,8p"

            ' t is bounded by p from both sides, and re must be either exactly 0 or at least 1.5t.
            ' Example: p = 10 allows t from 0.2 to 4 cm; with t = 0.4, re must be 0 or 0.6 to 8
            ' cm.
            Case 17
                'Caisson HOURDI
                Dim n As Single
                Dim p As Single
                Dim t As Single
                Dim re As Single

                n = Grid_Dimensions.Item(1, 0).Value
                p = Grid_Dimensions.Item(1, 1).Value * mult
                re = Grid_Dimensions.Item(1, 2).Value * mult
                t = Grid_Dimensions.Item(1, 3).Value * mult

                err += 1
                dimensionsvalide(err) = ((n >= 3) And (n <= 16))
                ConditionsEnvisagees(err) = "3 <= n <= 16"

                err += 1
                dimensionsvalide(err) = (p >= 1)
                ConditionsEnvisagees(err) = "p >= 1 cm"

                err += 1
                dimensionsvalide(err) = (t >= (p / 50))
                ConditionsEnvisagees(err) = "t >= p/50"

                err += 1
                dimensionsvalide(err) = (t <= 0.4 * p)
                ConditionsEnvisagees(err) = "t <= 0,4p"

                err += 1
                dimensionsvalide(err) = (re >= 1.5 * t Or re = 0)
                ConditionsEnvisagees(err) = "re = 0  ou  re >= 1,5t"

                err += 1
                dimensionsvalide(err) = (re <= 0.8 * p)
                ConditionsEnvisagees(err) = "re <= 0,8p"

            Case 18
                'Quadrilatére TRAPEZOIDAL
                Dim h As Single
                Dim b As Single
                Dim a As Single
                Dim e As Single
                Dim f As Single
                Dim c As Single
                Dim t As Single
                Dim res As Single
                Dim ria As Single
                Dim d As Single
                Dim beta As Single

                h = Grid_Dimensions.Item(1, 0).Value * mult
                b = Grid_Dimensions.Item(1, 1).Value * mult
                a = Grid_Dimensions.Item(1, 2).Value * mult
                e = Grid_Dimensions.Item(1, 3).Value * mult
                f = Grid_Dimensions.Item(1, 4).Value * mult
                c = Grid_Dimensions.Item(1, 5).Value * mult
                t = Grid_Dimensions.Item(1, 6).Value * mult
                res = Grid_Dimensions.Item(1, 7).Value * mult
                ria = Grid_Dimensions.Item(1, 8).Value * mult
                d = Grid_Dimensions.Item(1, 9).Value * mult
                ' The angle is entered in degrees and converted to radians here, with no unit
                ' factor. The limit below is compared in radians too.
                beta = Grid_Dimensions.Item(1, 10).Value / 180 * PI

                err += 1
                dimensionsvalide(err) = ((h / 2) > (a + e))
                ConditionsEnvisagees(err) = "h/2 > a + e"

                err += 1
                ' Both bounds are strict, so 0° and 135° themselves fail.
                dimensionsvalide(err) = ((beta > 0) And (beta < (135 * (PI / 180))))
                ConditionsEnvisagees(err) = "0° < beta < 135°"

                err += 1
                dimensionsvalide(err) = (e > 0)
                ConditionsEnvisagees(err) = "e > 0"

                err += 1
                dimensionsvalide(err) = (res > t)
                ConditionsEnvisagees(err) = "res > t"

                err += 1
                dimensionsvalide(err) = (res < c)
                ConditionsEnvisagees(err) = "res < c"

                err += 1
                dimensionsvalide(err) = (2 * res < b)
                ConditionsEnvisagees(err) = "b > 2 * res"

                err += 1
                dimensionsvalide(err) = (f > 0)
                ConditionsEnvisagees(err) = "f > 0"

                err += 1
                dimensionsvalide(err) = (a > 2 * res)
                ConditionsEnvisagees(err) = "a > 2 * res"

                err += 1
                dimensionsvalide(err) = (t >= 0.05)
                ' The limit is 0.05 cm, matching the label's 0.5 mm.
                ConditionsEnvisagees(err) = "t >= 0.5 mm"

                Dim alf As Single
                Dim CL As Double

                err += 1
                ' What is left of h after two a, two e and two ria must be strictly positive.
                dimensionsvalide(err) = (((h - 2 * a - 2 * e) - 2 * ria) > 0)
                ConditionsEnvisagees(err) = "h - 2 * a - 2 * e - 2 * ria > 0"

                ' alf is the angle of the f-by-e slope in degrees. The next line converts it back
                ' to radians for Sin. If e is 0 and f is positive, f/e is infinite and the angle
                ' comes out as 90°.
                alf = (Atan(f / e) / PI) * 180
                ' Subtracts 4(ria + t/2)·sin(alf) from h − 2a − 2e. Example: h = 20, a = 5, e = 4,
                ' f = 3, ria = 1, t = 0.2 gives sin(alf) = 0.6 and CL = 2 − 4 × 1.1 × 0.6 = −0.64.
                CL = (h - 2 * a - 2 * e) - 4 * (ria + t / 2) * Sin((alf / 180) * PI)

                ' When CL is negative, err is reset to 1, so the output loop reports only slot 1,
                ' overwritten here. h < 0 is False for any non-negative h, so the message is
                ' listed as failing and the function returns False.
                If CL < 0 Then
                    err = 1
                    dimensionsvalide(err) = (h < 0)
                    ConditionsEnvisagees(err) = _
                    "La hauteur de l'âme de la section est inférieure à 0 - Réduisez le rayon ria, la hauteur a ou la hauteur e"
                End If

            ' res must exceed t and fit within c1, c2, b and e, h must exceed 2res, and beta,
            ' converted to radians as in code 18, must stay below 150°.
            Case 19
                'Réservoir / Goulottes
                Dim h As Single
                Dim b As Single
                Dim e As Single
                Dim c1 As Single
                Dim c2 As Single
                Dim beta As Single
                Dim res As Single
                Dim t As Single

                h = Grid_Dimensions.Item(1, 0).Value * mult
                b = Grid_Dimensions.Item(1, 1).Value * mult
                e = Grid_Dimensions.Item(1, 2).Value * mult
                c1 = Grid_Dimensions.Item(1, 3).Value * mult
                c2 = Grid_Dimensions.Item(1, 4).Value * mult
                beta = Grid_Dimensions.Item(1, 5).Value / 180 * PI
                res = Grid_Dimensions.Item(1, 6).Value * mult
                t = Grid_Dimensions.Item(1, 7).Value * mult

                err += 1
                dimensionsvalide(err) = (c1 > t)
                ConditionsEnvisagees(err) = "c1 > t"

                err += 1
                dimensionsvalide(err) = (c2 > t)
                ConditionsEnvisagees(err) = "c2 > t"

                err += 1
                dimensionsvalide(err) = (res > t)
                ConditionsEnvisagees(err) = "res > t"

                err += 1
                dimensionsvalide(err) = (res <= c1)
                ConditionsEnvisagees(err) = "res <= c1"

                err += 1
                dimensionsvalide(err) = (res <= c2)
                ConditionsEnvisagees(err) = "res <= c2"

                err += 1
                dimensionsvalide(err) = (res <= b)
                ConditionsEnvisagees(err) = "res <= b1"

                err += 1
                dimensionsvalide(err) = (res <= e)
                ConditionsEnvisagees(err) = "res <= b2"

                err += 1
                dimensionsvalide(err) = (h > 2 * res)
                ConditionsEnvisagees(err) = "h > 2*res"

                err += 1
                dimensionsvalide(err) = (beta < (150 * PI / 180))
                ConditionsEnvisagees(err) = "beta < 150°"

            ' Code 20 records no checks, so it returns True with an empty condition string, like
            ' code 0.
            Case 20
                'TUBULAIRE
            Case Else

                ' An unknown code sets False without recording any check. With err still 0,
                ' ConditionsARespecter stays empty.
                AreDimensionsValid = False

        End Select

#End Region
#Region "logique de sortie"

        ' With no recorded checks, the string keeps the empty value set at the start.
        If err > 0 Then

            ConditionsARespecter = _
            vbCr & vbCr & "Conditions à respecter :"

            ' Only slots 1 to err are read, so the default True/empty slots beyond the last check
            ' are never listed.
            For i = 1 To err

                If dimensionsvalide(i) = False Then

                    ' The result starts True, so a single failing slot is enough to make it False.
                    ' Every condition, passing or failing, is still appended.
                    AreDimensionsValid = False
                    ConditionsARespecter = _
                    ConditionsARespecter & vbCr & "-->  " & ConditionsEnvisagees(i)
                Else
                    ' CInt(True) is −1 in Visual Basic, so the character is Chr(32 + 10 × 0) =
                    ' Chr(32), a space. Passing lines therefore start with six spaces, while
                    ' failing lines start with "-->  ".
                    ConditionsARespecter =
                    ConditionsARespecter & vbCr & Chr(32 + 10 * (CInt(dimensionsvalide(i)) + 1)) &
                        "     " & ConditionsEnvisagees(i)

                End If

            Next

        End If

#End Region

        ' Returns the value built up above, including the False set by Case Else or by any failing
        ' check.
        Return AreDimensionsValid 'valeur de retour
    End Function

#End Region

#End Region

#End Region

End Class
