Imports System.Diagnostics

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
    ''' <param name="contour">Contour dans le repère utilisateur yOz (non modifié).</param>
    ''' <param name="section">Propriétés, dans l'unité du contour.</param>
    ''' <param name="mesh">Maillage (noeuds sommets, arêtes, triangles, aire sectorielle moyenne par triangle).</param>
    ''' <param name="message">Message d'erreur si le code rendu est non nul.</param>
    ''' <param name="milliseconds">Durée du calcul (ms).</param>
    ''' <param name="wNode">Aire sectorielle aux noeuds sommets (1..nbnodes).</param>
    ''' <returns>0 : succès ; 1 : contour non valide ; 2 : maillage ; 3 : torsion ; 9 : erreur imprévue.</returns>
    Public Function Exec(ByVal elem6 As Boolean, ByVal bandReduction As Boolean, ByRef contour As STR_CONTOUR,
                         ByRef section As STR_SECTION, ByRef mesh As STR_MESH, ByRef message As String,
                         ByRef milliseconds As Integer, ByRef wNode() As Double) As Short
        Dim chrono As Stopwatch = Stopwatch.StartNew()
        Dim code As Short = 0
        message = String.Empty
        Try
            section = New STR_SECTION
            ReDim section.w(0)
            mesh = New STR_MESH
            mesh.unit = contour.unit

            ' 1. Validation du contour et boucles orientées
            Dim geo As Geometrie = Geometrie.Construire(contour, message)
            If geo Is Nothing Then
                code = 1
            Else
                ' 2. Maillage
                Dim triAretes(,) As Integer = Nothing
                Dim nbAretes As Integer
                If Not New Mailleur(geo).Mailler(contour.nbtrianglesuser, mesh, triAretes, nbAretes, message) Then
                    code = 2
                Else
                    ' 3. Propriétés exactes sur les polygones
                    Proprietes.Calculer(geo, mesh, section)
                    ' 4. Torsion, centre de cisaillement, aire sectorielle
                    If Not Torsion.Calculer(elem6, bandReduction, mesh, triAretes, nbAretes, section, wNode, message) Then
                        code = 3
                    Else
                        section.yGuS = section.yGu
                        section.zGuS = section.zGu
                        section.tetauS = section.tetau
                        section.yCuS = section.yCu
                        section.zCuS = section.zCu
                    End If
                End If
            End If
        Catch ex As Exception
            message = "Erreur dans le calcul des propriétés : " & ex.Message
            code = 9
        End Try
        milliseconds = CInt(chrono.ElapsedMilliseconds)
        Return code
    End Function

End Class
