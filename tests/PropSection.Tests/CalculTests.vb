''' <summary>
''' "Calculer Propriétés" dans la fenêtre : valeurs de la grille des propriétés (en cm) comparées
''' aux formules à la main.
''' </summary>
Public Class CalculTests

    ''' <summary>Choisit la forme de la colonne du bandeau, calcule et rend la colonne des valeurs.</summary>
    Friend Shared Function Calculer(colonne As Integer, Optional avant As Action(Of Frm_Main) = Nothing) As String()
        Dim f = UI.MainForm()
        Return UI.Run(Function()
                          f.Grid_Sections.CurrentCell = f.Grid_Sections.Rows(0).Cells(colonne)
                          If avant IsNot Nothing Then avant(f)
                          f.Btn_CalculateProperties.PerformClick()
                          Return Enumerable.Range(0, f.Grid_Properties.Rows.Count).Select(Function(i) CStr(f.Grid_Properties(f.Col_PropVal.Index, i).Value)).ToArray()
                      End Function)
    End Function

    Friend Shared Function Nombre(texte As String) As Double
        Return CDbl(texte.Split("/"c)(0).Replace(" ", "").Replace(ChrW(160), ""))
    End Function

    Private Shared Sub Proche(attendu As Double, texte As String, tolerance As Double)
        Assert.True(Math.Abs(Nombre(texte) - attendu) <= tolerance * Math.Abs(attendu), attendu & " attendu, " & texte & " obtenu")
    End Sub

    <Fact>
    Public Sub LesSectionsDuBandeauDonnentLesValeursDesFormules()
        ' Rectangle plein 30 x 15 cm : intégrales exactes
        Dim v = Calculer(1)
        Proche(450, v(0), 0.000001)
        Proche(15 * 30 ^ 3 / 12, v(10), 0.000001)
        Proche(30 * 15 ^ 3 / 12, v(11), 0.000001)
        Proche(15 * 30 ^ 2 / 6, v(13), 0.000001)
        Proche(15 * 30 ^ 3 / 12, v(26), 0.000001)
        Proche(15 * 30 ^ 2 / 4, v(46), 0.000001)
        Proche(30 * 15 ^ 2 / 4, v(48), 0.000001)
        Proche(0.229 * 30 * 15 ^ 3, v(55), 0.01)
        ' Rond plein d = 10 cm : It = pi d^4 / 32
        v = Calculer(2)
        Proche(Math.PI * 10 ^ 2 / 4, v(0), 0.002)
        Proche(Math.PI * 10 ^ 4 / 32, v(55), 0.01)
        ' Rectangle creux avec arrondis 200 x 100 x 10 mm, ri 20, re 30
        v = Calculer(3)
        Proche(20 * 10 - (4 - Math.PI) * 3 ^ 2 - (18 * 8 - (4 - Math.PI) * 2 ^ 2), v(0), 0.005)
        ' I bisymétrique 300 x 150 x 10.7 x 7.1, r 15 mm : S en G, Iw = tf b^3 h'^2 / 24
        v = Calculer(5)
        Proche(2 * 15 * 1.07 + (30 - 2 * 1.07) * 0.71 + (4 - Math.PI) * 1.5 ^ 2, v(0), 0.005)
        Proche(8356, v(26), 0.005)
        Proche(628.4, v(46), 0.005)
        Assert.Equal(Nombre(v(7)), Nombre(v(51)), 2)
        Assert.Equal(Nombre(v(8)), Nombre(v(52)), 2)
        Proche(1.07 * 15 ^ 3 * (30 - 1.07) ^ 2 / 24, v(56), 0.03)
    End Sub

    <Fact>
    Public Sub LeRepereUtilisateurDeplaceLesResultats()
        ' Rectangle 30 x 15 cm de G (7.5, 15) ; yO = 10 mm, zO = 20 mm, alpha = 30°
        Dim v = Calculer(1, Sub(f)
                                For Each t In {f.Txt_yU, f.Txt_zU, f.Txt_AlphaU}
                                    t.Text = If(t Is f.Txt_yU, "10", If(t Is f.Txt_zU, "20", "30"))
                                    t.Focus()
                                    f.Btn_CalculateProperties.Focus()
                                Next
                            End Sub)
        Dim a As Double = Math.PI / 6
        Proche(6.5 * Math.Cos(a) + 13 * Math.Sin(a), v(7), 0.001)
        Proche(-6.5 * Math.Sin(a) + 13 * Math.Cos(a), v(8), 0.001)
        Proche(-30, v(9), 0.001)
        Proche(15 * 30 ^ 3 / 12, v(26), 0.000001)
        UI.Run(Sub()
                   Dim f = UI.MainForm()
                   f.Grid_Sections.CurrentCell = f.Grid_Sections.Rows(0).Cells(STARTINDEXSECTION)
               End Sub)
    End Sub

End Class
