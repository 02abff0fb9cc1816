''' <summary>
''' Note de calcul : lignes de balisage rangées page par page, comme les modules Mod_NoteDeCalcul
''' les découpent.
''' </summary>
Public Class Cls_Rapport
    Implements IDisposable

    Private ReadOnly pages As New List(Of List(Of String))
    Private ReadOnly etiquettes(4, 1) As String

    Public Police As String
    Public nbLignes As Single
    Public lPageGarde As Boolean
    Public EntetePrincipal As String = ""
    Public EnteteSecond As String = ""

    Public Sub New(ByVal Police As String, ByVal Interligne As Single, ByVal MargeHaut As Integer, ByVal MargeBas As Integer)
        Me.Police = Police
        Clear()
    End Sub

    Public ReadOnly Property NombrePages As Integer
        Get
            Return pages.Count
        End Get
    End Property

    Public Property EtiquetteLigne(ByVal i As Integer, ByVal j As Integer) As String
        Get
            Return etiquettes(i, j)
        End Get
        Set(value As String)
            etiquettes(i, j) = value
        End Set
    End Property

    Public Sub Clear()
        pages.Clear()
        nbLignes = 0
        lPageGarde = False
    End Sub

    Public Sub AddLigneInRapport(ByVal Ligne As String)
        If pages.Count = 0 Then pages.Add(New List(Of String))
        pages(pages.Count - 1).Add(Ligne)
    End Sub

    Public Sub SauteLigne()
        AddLigneInRapport("")
        nbLignes += 1
    End Sub

    Public Sub SautePage()
        pages.Add(New List(Of String))
        nbLignes = 0
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        pages.Clear()
    End Sub

End Class
