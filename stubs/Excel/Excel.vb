' Stand-in for Microsoft Excel and its interop assembly (Excel is a host program that can't run
' here). Only the members PropSection calls exist. Each workbook keeps its cells (value, bold,
' fill colour) and writes its first sheet, as tab-separated text, to
' <temp folder>/<workbook name>.txt every time a cell changes, so that what Excel would show can
' be read.
Imports System.IO
Imports System.Text

Public Class Application
    Public Visible As Boolean
    Public ReadOnly Workbooks As Workbooks
    Private _screenUpdating As Boolean = True

    Public Sub New()
        Workbooks = New Workbooks(Me)
    End Sub

    ''' <summary>False suspends the writing of the sheets until it is set back to True.</summary>
    Public Property ScreenUpdating As Boolean
        Get
            Return _screenUpdating
        End Get
        Set(value As Boolean)
            _screenUpdating = value
            If value Then
                For Each wb As Workbook In Workbooks.Liste
                    wb.Ecrire()
                Next
            End If
        End Set
    End Property
End Class

Public Class Workbooks
    Private Shared nbClasseurs As Integer
    Friend ReadOnly Liste As New List(Of Workbook)
    Private ReadOnly app As Application

    Friend Sub New(app As Application)
        Me.app = app
    End Sub

    ''' <summary>Adds a workbook with one sheet, named Classeur1, Classeur2... in this process.</summary>
    Public Function Add(Optional Template As Object = Nothing) As Workbook
        nbClasseurs += 1
        Dim wb As New Workbook(app, "Classeur" & nbClasseurs)
        Liste.Add(wb)
        Return wb
    End Function
End Class

Public Class Workbook
    Public ReadOnly Name As String
    Public ReadOnly Worksheets As Sheets
    Friend ReadOnly app As Application

    Friend Sub New(app As Application, name As String)
        Me.app = app
        Me.Name = name
        Worksheets = New Sheets(Me)
        Ecrire()
    End Sub

    ''' <summary>Path of the text file that shows the first sheet.</summary>
    Public ReadOnly Property FullName As String
        Get
            Return Path.Combine(Path.GetTempPath(), Name & ".txt")
        End Get
    End Property

    Friend Sub Ecrire()
        If Not app.ScreenUpdating Then Exit Sub
        Dim feuille As Worksheet = Worksheets(1)
        Dim texte As New StringBuilder("# Excel stand-in (PropSection stubs/Excel): " & Name & ", sheet 1" & vbLf)
        Dim nbLignes As Integer = 0, nbColonnes As Integer = 0
        For Each cle As Long In feuille.Cellules.Keys
            nbLignes = Math.Max(nbLignes, CInt(cle \ 65536))
            nbColonnes = Math.Max(nbColonnes, CInt(cle Mod 65536))
        Next
        For r As Integer = 1 To nbLignes
            Dim valeurs(nbColonnes - 1) As String
            For c As Integer = 1 To nbColonnes
                valeurs(c - 1) = Convert.ToString(feuille.Cells(r, c).Value, Globalization.CultureInfo.InvariantCulture)
            Next
            texte.Append(String.Join(vbTab, valeurs)).Append(vbLf)
        Next
        File.WriteAllText(FullName, texte.ToString(), Encoding.UTF8)
    End Sub
End Class

Public Class Sheets
    Private ReadOnly feuilles As New List(Of Worksheet)

    Friend Sub New(wb As Workbook)
        feuilles.Add(New Worksheet(wb))
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Worksheet
        Get
            Return feuilles(Index - 1)
        End Get
    End Property
End Class

Public Class Worksheet
    Friend ReadOnly Cellules As New Dictionary(Of Long, Range)
    Friend ReadOnly Classeur As Workbook

    Friend Sub New(wb As Workbook)
        Classeur = wb
    End Sub

    Public ReadOnly Property Application As Application
        Get
            Return Classeur.app
        End Get
    End Property

    ''' <summary>The cell at row, column (both from 1).</summary>
    Public ReadOnly Property Cells(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Range
        Get
            Dim cle As Long = CLng(RowIndex) * 65536 + ColumnIndex
            If Not Cellules.ContainsKey(cle) Then Cellules(cle) = New Range(Me, New List(Of Long) From {cle})
            Return Cellules(cle)
        End Get
    End Property

    ''' <summary>The rectangle of cells between two corner cells.</summary>
    Public ReadOnly Property Range(ByVal Cell1 As Range, ByVal Cell2 As Range) As Range
        Get
            Dim cles As New List(Of Long)
            For r As Long = Math.Min(Cell1.Cles(0), Cell2.Cles(0)) \ 65536 To Math.Max(Cell1.Cles(0), Cell2.Cles(0)) \ 65536
                For c As Long = Math.Min(Cell1.Cles(0) Mod 65536, Cell2.Cles(0) Mod 65536) To Math.Max(Cell1.Cles(0) Mod 65536, Cell2.Cles(0) Mod 65536)
                    cles.Add(r * 65536 + c)
                Next
            Next
            Return New Range(Me, cles)
        End Get
    End Property

    ''' <summary>A whole column (only AutoFit is used on it).</summary>
    Public ReadOnly Property Columns(ByVal ColumnIndex As Integer) As Range
        Get
            Return New Range(Me, New List(Of Long))
        End Get
    End Property
End Class

Public Class Range
    Friend ReadOnly Cles As List(Of Long)
    Private ReadOnly feuille As Worksheet
    Private _value As Object
    Public ReadOnly Font As Font
    Public ReadOnly Interior As Interior

    Friend Sub New(ws As Worksheet, cles As List(Of Long))
        feuille = ws
        Me.Cles = cles
        Font = New Font(Me)
        Interior = New Interior(Me)
    End Sub

    ''' <summary>The cells this range covers (itself for a single cell).</summary>
    Friend Iterator Function Cellules() As IEnumerable(Of Range)
        For Each cle As Long In Cles
            Yield feuille.Cells(CInt(cle \ 65536), CInt(cle Mod 65536))
        Next
    End Function

    Public Property Value As Object
        Get
            Return _value
        End Get
        Set(v As Object)
            _value = v
            feuille.Classeur.Ecrire()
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
            For Each c As Range In plage.Cellules()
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
            For Each c As Range In plage.Cellules()
                c.Interior._color = v
            Next
        End Set
    End Property
End Class
