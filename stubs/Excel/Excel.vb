' Stand-in for Microsoft Excel and its interop assembly (Excel is a host program that can't run
' here). Only the members PropSection calls exist. Each workbook keeps its cells (value, bold,
' fill colour) and writes its first sheet, as tab-separated text, to
' <temp folder>/<workbook name>.txt every time a cell value changes, so that what Excel would
' show can be read. Bold and fill don't show in that text.
Imports System.IO

Public Class Application
    Public Visible As Boolean
    Public ReadOnly Workbooks As New Workbooks(Me)
    Private _screenUpdating As Boolean = True

    ''' <summary>False suspends the writing of the sheets until it is set back to True.</summary>
    Public Property ScreenUpdating As Boolean
        Get
            Return _screenUpdating
        End Get
        Set(value As Boolean)
            _screenUpdating = value
            If value Then
                For Each wb As Workbook In Workbooks.Ouverts.Where(Function(w) w.App Is Me)
                    wb.Ecrire()
                Next
            End If
        End Set
    End Property
End Class

Public Class Workbooks
    ''' <summary>Every workbook added in this process, as Excel keeps them open (read by the tests).</summary>
    Friend Shared ReadOnly Ouverts As New List(Of Workbook)
    Private ReadOnly app As Application

    Friend Sub New(app As Application)
        Me.app = app
    End Sub

    ''' <summary>Adds a workbook with one sheet, named Classeur1, Classeur2... in this process.</summary>
    Public Function Add(Optional Template As Object = Nothing) As Workbook
        Dim wb As New Workbook(app, "Classeur" & (Ouverts.Count + 1))
        Ouverts.Add(wb)
        Return wb
    End Function
End Class

Public Class Workbook
    Friend ReadOnly App As Application
    Friend ReadOnly Nom As String
    Private ReadOnly feuille As Worksheet

    Friend Sub New(app As Application, nom As String)
        Me.App = app
        Me.Nom = nom
        feuille = New Worksheet(Me)
        Ecrire()
    End Sub

    ''' <summary>The workbook's only sheet (Index 1).</summary>
    Public ReadOnly Property Worksheets(ByVal Index As Integer) As Worksheet
        Get
            Return feuille
        End Get
    End Property

    ''' <summary>Writes the sheet to the text file, unless ScreenUpdating is False.</summary>
    Friend Sub Ecrire()
        If Not App.ScreenUpdating Then Exit Sub
        Dim nbLignes = feuille.Cellules.Keys.Select(Function(k) k.Item1).DefaultIfEmpty().Max()
        Dim nbColonnes = feuille.Cellules.Keys.Select(Function(k) k.Item2).DefaultIfEmpty().Max()
        Dim lignes As New List(Of String) From {"# Excel stand-in (PropSection stubs/Excel): " & Nom & ", sheet 1"}
        For r = 1 To nbLignes
            Dim valeurs(nbColonnes - 1) As String
            For c = 1 To nbColonnes
                Dim cellule As Range = Nothing
                If feuille.Cellules.TryGetValue(Tuple.Create(r, c), cellule) Then valeurs(c - 1) = Convert.ToString(cellule.Value, Globalization.CultureInfo.InvariantCulture)
            Next
            lignes.Add(String.Join(vbTab, valeurs))
        Next
        File.WriteAllLines(Path.Combine(Path.GetTempPath(), Nom & ".txt"), lignes)
    End Sub
End Class

Public Class Worksheet
    Friend ReadOnly Cellules As New Dictionary(Of Tuple(Of Integer, Integer), Range)
    Friend ReadOnly Classeur As Workbook

    Friend Sub New(wb As Workbook)
        Classeur = wb
    End Sub

    Public ReadOnly Property Application As Application
        Get
            Return Classeur.App
        End Get
    End Property

    ''' <summary>The cell at row, column (both from 1).</summary>
    Public ReadOnly Property Cells(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Range
        Get
            Dim cle = Tuple.Create(RowIndex, ColumnIndex)
            If Not Cellules.ContainsKey(cle) Then Cellules(cle) = New Range(Classeur, RowIndex, ColumnIndex, Nothing)
            Return Cellules(cle)
        End Get
    End Property

    ''' <summary>The rectangle of cells between two corner cells.</summary>
    Public ReadOnly Property Range(ByVal Cell1 As Range, ByVal Cell2 As Range) As Range
        Get
            Dim liste As New List(Of Range)
            For r = Math.Min(Cell1.Ligne, Cell2.Ligne) To Math.Max(Cell1.Ligne, Cell2.Ligne)
                For c = Math.Min(Cell1.Colonne, Cell2.Colonne) To Math.Max(Cell1.Colonne, Cell2.Colonne)
                    liste.Add(Cells(r, c))
                Next
            Next
            Return New Range(Classeur, liste(0).Ligne, liste(0).Colonne, liste)
        End Get
    End Property

    ''' <summary>A whole column (only AutoFit is used on it).</summary>
    Public ReadOnly Property Columns(ByVal ColumnIndex As Integer) As Range
        Get
            Return New Range(Classeur, 1, ColumnIndex, New List(Of Range))
        End Get
    End Property
End Class

Public Class Range
    Private ReadOnly classeur As Workbook
    ''' <summary>The first cell's row and column.</summary>
    Friend ReadOnly Ligne, Colonne As Integer
    ''' <summary>The cells of a range of several cells; Nothing for a single cell.</summary>
    Private ReadOnly liste As List(Of Range)
    Private _value As Object
    Public ReadOnly Font As New Font(Me)
    Public ReadOnly Interior As New Interior(Me)

    Friend Sub New(wb As Workbook, ligne As Integer, colonne As Integer, cellules As List(Of Range))
        classeur = wb
        Me.Ligne = ligne
        Me.Colonne = colonne
        liste = cellules
    End Sub

    ''' <summary>The cells this range covers (itself for a single cell).</summary>
    Friend ReadOnly Property Cellules As IEnumerable(Of Range)
        Get
            Return If(liste, {Me})
        End Get
    End Property

    Public Property Value As Object
        Get
            Return _value
        End Get
        Set(v As Object)
            _value = v
            classeur.Ecrire()
        End Set
    End Property

    ''' <summary>Column widths don't exist in the text view: nothing to do.</summary>
    Public Function AutoFit() As Object
        Return True
    End Function
End Class

Public Class Font
    Private ReadOnly plage As Range
    Private _bold As Boolean

    Friend Sub New(r As Range)
        plage = r
    End Sub

    Public Property Bold As Object
        Get
            Return _bold
        End Get
        Set(v As Object)
            For Each c In plage.Cellules
                c.Font._bold = CBool(v)
            Next
        End Set
    End Property
End Class

Public Class Interior
    Private ReadOnly plage As Range
    Private _color As Object

    Friend Sub New(r As Range)
        plage = r
    End Sub

    Public Property Color As Object
        Get
            Return _color
        End Get
        Set(v As Object)
            For Each c In plage.Cellules
                c.Interior._color = v
            Next
        End Set
    End Property
End Class
