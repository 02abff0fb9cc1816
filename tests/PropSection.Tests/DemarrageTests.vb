''' <summary>
''' Checks the start state of the main window: its strip of 21 sections on STARTINDEXSECTION, its
''' first dimension of 300, and a temp.cont whose lines hold the unit cm and a node count above 4.
''' </summary>
Public Class DemarrageTests

    <Fact>
    Public Sub LaFenetrePrincipaleDemarreSurLaSectionIParDefaut()
        Dim f = UI.MainForm()
        UI.Run(Sub()
                   Assert.True(f.Visible)
                   Assert.Equal(21, f.Grid_Sections.Columns.Count)
                   Assert.Equal(CInt(STARTINDEXSECTION), f.Grid_Sections.CurrentCell.ColumnIndex)
                   Assert.Equal("300", CStr(f.Grid_Dimensions(1, 0).Value))
               End Sub)
        Dim lignes = File.ReadAllLines(Path.Combine(Dossiers.temp, "temp.cont"))
        Assert.Equal("cm", lignes(0))
        Assert.True(CInt(lignes(1).Split(" "c)(0)) > 4)
    End Sub

End Class
