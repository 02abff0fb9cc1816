''' <summary>
''' Lignes d'un fichier texte de paramètres "CLE = valeur" (fichier de mise à jour, par exemple).
''' </summary>
Public Class cls_LinesOfFile

    Private lignes As New List(Of String)

    Public Sub New(ByVal FileName As String)
        RecupereFile(FileName, lignes)
    End Sub

    ''' <summary>
    ''' Ajoute au dictionnaire chaque ligne "CLE = valeur" : la clé en majuscules, coupée au premier
    ''' "=", la valeur sans les espaces qui l'entourent. Les lignes sans "=" sont ignorées.
    ''' </summary>
    Public Sub CreationBloc(ByRef Bloc As Dictionary(Of String, String))
        For Each ligne As String In lignes
            Dim pos As Integer = InStr(ligne, "=")
            If pos > 1 Then Bloc(Mid(ligne, 1, pos - 1).Trim.ToUpper) = Mid(ligne, pos + 1).Trim
        Next
    End Sub

End Class
