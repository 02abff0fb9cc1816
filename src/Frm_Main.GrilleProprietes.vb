Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Math
Imports SectionProperties
Imports Microsoft.Office.Interop

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

#Region "Fill_Values_Grid_Properties"

    ''' <summary>
    ''' Fills the value column of Grid_Properties in a fixed row order and keeps each displayed text
    ''' in propval at the same row index, then records the mesh, timing and input settings used when
    ''' printing. section is only read here. Each property step below must stay in the same order as
    ''' the grid rows; moving or inserting one shifts every later value into the wrong row.
    ''' </summary>
    Private Sub FillValues_Grid_Properties(ByRef section As STR_SECTION)
        'Facteur échelle
        Dim Factor1 As Double = 1
        'Format avec séparateur de milliers
        Dim format1 As String = "### ### ### ##0.000"
        'Création d'un compteur

        Dim index As Short = -1

        ' index starts at -1 so this first step looks at row 0. Each step advances one row, plus
        ' Abs(Val(IsTitle(row))) more rows for the row it lands on, which steps over a grouped
        ' title row. For example, from index 4, if IsTitle(5) gives 1 or -1, index becomes 6 and
        ' row 5 keeps its title. Only the next row is checked, so a second title right after it is
        ' not skipped unless that value is 2 or more.
        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Aire * (Factor1 ^ 2), format1)
        ' The cell gets the rounded, grouped text; propval keeps the same text so printing matches
        ' the screen.
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        ' The tooltip gets the unrounded value converted to text, so the full precision stays
        ' readable. Factor1 is raised to the length dimension of each property: 2 for area, 3 for
        ' moduli, 4 for inertia, 5 for betastab, 6 for Iw, 1 for distances. With Factor1 = 10,
        ' area is multiplied by 100 and inertia by 10,000; with Factor1 = 1 values pass unchanged.
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Aire * (Factor1 ^ 2)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Syu * (Factor1 ^ 3), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Syu * (Factor1 ^ 3)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Szu * (Factor1 ^ 3), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Szu * (Factor1 ^ 3)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Iyu * (Factor1 ^ 4), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Iyu * (Factor1 ^ 4)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Izu * (Factor1 ^ 4), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Izu * (Factor1 ^ 4)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.IyzOu * (Factor1 ^ 4), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.IyzOu * (Factor1 ^ 4)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.yGuS * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        ' The cell text comes from yGuS and the tooltip from yGu, two separate fields, so they can
        ' differ. The zGu, yCu and zCu rows below follow the same split.
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.yGu * (Factor1 ^ 1)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.zGuS * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.zGu * (Factor1 ^ 1)

        ' The text joins two values: tetauS converted to degrees with two decimals, then tetauS
        ' itself with three decimals. For tetauS = 0.5236 this gives "30.00  /  0.524". The
        ' tooltip takes tetau, not tetauS, and appends " rd".
        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(180 * section.tetauS / PI, "0.00") + "  /  " + Format(section.tetauS, "0.000")
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.tetau & " rd"

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.IyGu * (Factor1 ^ 4), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.IyGu * (Factor1 ^ 4)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.IzGu * (Factor1 ^ 4), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.IzGu * (Factor1 ^ 4)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.IyzGu * (Factor1 ^ 4), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.IyzGu * (Factor1 ^ 4)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Welysupu * (Factor1 ^ 3), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Welysupu * (Factor1 ^ 3)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Welyinfu * (Factor1 ^ 3), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Welyinfu * (Factor1 ^ 3)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Welzsupu * (Factor1 ^ 3), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Welzsupu * (Factor1 ^ 3)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Welzinfu * (Factor1 ^ 3), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Welzinfu * (Factor1 ^ 3)

        ' The four nv rows here, and those of the p group and nwmax/nwmin, are stored as they
        ' come, with no Factor1 scaling, no number format and no tooltip. Any tooltip left on
        ' these cells is not cleared by this method.
        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = section.nvzsupu
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = section.nvzinfu
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = section.nvysupu
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = section.nvyinfu
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.vzsupu * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.vzsupu * (Factor1 ^ 1)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.vzinfu * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.vzinfu * (Factor1 ^ 1)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.vysupu * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.vysupu * (Factor1 ^ 1)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.vyinfu * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.vyinfu * (Factor1 ^ 1)


        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Iyp * (Factor1 ^ 4), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Iyp * (Factor1 ^ 4)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Izp * (Factor1 ^ 4), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Izp * (Factor1 ^ 4)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Iyzp * (Factor1 ^ 4), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Iyzp * (Factor1 ^ 4)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.ryp * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.ryp * (Factor1 ^ 1)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.rzp * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.rzp * (Factor1 ^ 1)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.ryzp * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.ryzp * (Factor1 ^ 1)


        ' betastab values scale with the fifth power of Factor1.
        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.betastabyp * (Factor1 ^ 5), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.betastabyp * (Factor1 ^ 5)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.betastabzp * (Factor1 ^ 5), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.betastabzp * (Factor1 ^ 5)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Welysupp * (Factor1 ^ 3), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Welysupp * (Factor1 ^ 3)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Welyinfp * (Factor1 ^ 3), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Welyinfp * (Factor1 ^ 3)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Welzsupp * (Factor1 ^ 3), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Welzsupp * (Factor1 ^ 3)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Welzinfp * (Factor1 ^ 3), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Welzinfp * (Factor1 ^ 3)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = section.nvzsupp
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = section.nvzinfp
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = section.nvysupp
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = section.nvyinfp
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))


        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.vzsupp * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.vzsupp * (Factor1 ^ 1)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.vzinfp * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.vzinfp * (Factor1 ^ 1)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.vysupp * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.vysupp * (Factor1 ^ 1)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.vyinfp * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.vyinfp * (Factor1 ^ 1)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Wplyp * (Factor1 ^ 3), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Wplyp * (Factor1 ^ 3)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.zplyp * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.zplyp * (Factor1 ^ 1)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Wplzp * (Factor1 ^ 3), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Wplzp * (Factor1 ^ 3)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.yplzp * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.yplzp * (Factor1 ^ 1)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.yCuS * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.yCu * (Factor1 ^ 1)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.zCuS * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.zCu * (Factor1 ^ 1)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.yCp * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.yCp * (Factor1 ^ 1)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.zCp * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.zCp * (Factor1 ^ 1)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.It * (Factor1 ^ 4), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.It * (Factor1 ^ 4)

        ' Iw uses a format with no decimals, unlike the rows using format1, so its cell shows
        ' whole units only; the tooltip still carries the unrounded value.
        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.Iw * (Factor1 ^ 6), "### ### ### ##0")

        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.Iw * (Factor1 ^ 6)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.wmax * (Factor1 ^ 2), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.wmax * (Factor1 ^ 2)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.wmin * (Factor1 ^ 2), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.wmin * (Factor1 ^ 2)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = section.nwmax
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = section.nwmin
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.IrC * (Factor1 ^ 4), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.IrC * (Factor1 ^ 4)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.betaYp * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.betaYp * (Factor1 ^ 1)

        index = CInt((index + 1) + Abs(Val(IsTitle(index + 1))))
        'Numérotation dynamique des lignes et ajout des titres groupés
        propval(CInt(index)) = Format(section.betaZp * (Factor1 ^ 1), format1)
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).Value = propval(CInt(index))
        Grid_Properties.Item(Col_PropVal.Index, CInt(index)).ToolTipText = section.betaZp * (Factor1 ^ 1)

        ' The count check keeps Item(0, 0) from being read when nothing is selected. Only cell (0,
        ' 0) is deselected; any other selected cell stays selected. Print is enabled only after
        ' every row has a value, so printing never reads an unfilled grid.
        If Grid_Properties.SelectedCells.Count > 0 Then Grid_Properties.Item(0, 0).Selected = False
        'Bascule sur l'état activé du menu Impression fichier
        Me.Menu_PrintResults.Enabled = True

        NDC_nbtriangles = CInt(mesh.triangles.nbtriangles)
        NDC_nbnoeuds = CInt(mesh.nodes.nbnodes)
        NDC_CPU = milliseconds
        NDC_dataunit = Lst_DataUnits.Text

        ' The mesh, element count, timing and unit are stored with the results so printing reports
        ' the settings that produced them, not later changes.
        NDC_Mesh = mesh

        'Paramètres supplémentaires pour affichage des résultats
        NDC_TypeElem = CByte(3 + 3 * Abs(CInt(Me.Menu_Elem6.Checked)))
        NDC_RedBandWidth = Me.Menu_RedBandWidth.Checked
        ' yU, zU and AlphaU are kept as the raw text of the boxes and are not parsed or checked
        ' here.
        NDC_yU = Me.Txt_yU.Text
        NDC_zU = Me.Txt_zU.Text
        NDC_AlphaU = Me.Txt_AlphaU.Text
    End Sub

#End Region

End Class
