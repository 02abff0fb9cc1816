''' <summary>
''' Calcul des propriétés d'une section : maillage en triangles puis calcul par éléments finis.
''' </summary>
Public Class SectionProperties

    ''' <summary>
    ''' Maille le contour et calcule les propriétés de la section. Rend 0 en cas de succès, sinon
    ''' un code non nul et un message.
    ''' </summary>
    ''' <param name="elem6">True : triangles à 6 noeuds ; False : triangles à 3 noeuds.</param>
    ''' <param name="bandReduction">True : renumérotation des noeuds pour réduire la largeur de bande.</param>
    Public Function Exec(ByVal elem6 As Boolean, ByVal bandReduction As Boolean, ByRef contour As STR_CONTOUR,
                         ByRef section As STR_SECTION, ByRef mesh As STR_MESH, ByRef message As String,
                         ByRef milliseconds As Integer, ByRef wNode() As Double) As Short
        message = "Le calcul des propriétés n'est pas disponible."
        Return 1
    End Function

End Class
