''' <summary>
''' Noeuds d'un contour ou d'un maillage. Tableaux indexés à partir de 1 (l'indice 0 est inutilisé).
''' </summary>
Public Structure STR_NODES
    Public nbnodes As Integer
    Public x() As Double
    Public y() As Double
    Public onborder() As Boolean
End Structure

''' <summary>
''' Segments d'un contour (boucles fermées consécutives) ou arêtes d'un maillage. Indexés à partir de 1.
''' </summary>
Public Structure STR_SEGMENTS
    Public nbsegments As Integer
    Public startnode() As Integer
    Public endnode() As Integer
    Public onborder() As Boolean
End Structure

''' <summary>
''' Triangles du maillage : sommets (t, 1..3), aire et aire sectorielle moyenne du triangle.
''' </summary>
Public Structure STR_TRIANGLES
    Public nbtriangles As Integer
    Public vertices(,) As Integer
    Public area() As Double
    Public w() As Double
End Structure

''' <summary>
''' Contour de la section : boucle extérieure et trous, coordonnées dans l'unité du contour.
''' </summary>
Public Structure STR_CONTOUR
    Public name As String
    Public unit As String
    Public nbtrianglesuser As Integer
    Public nodes As STR_NODES
    Public segments As STR_SEGMENTS
End Structure

''' <summary>
''' Maillage en triangles rendu par Exec (noeuds sommets seulement).
''' </summary>
Public Structure STR_MESH
    Public unit As String
    Public nodes As STR_NODES
    Public segments As STR_SEGMENTS
    Public triangles As STR_TRIANGLES
End Structure

''' <summary>
''' Propriétés de la section, dans l'unité du contour. u : repère utilisateur yOz ; p : repère
''' principal YGZ ; C : centre de cisaillement ; S : copie de la valeur dans yOz.
''' </summary>
Public Structure STR_SECTION
    Public Aire As Double
    Public Syu As Double
    Public Szu As Double
    Public Iyu As Double
    Public Izu As Double
    Public IyzOu As Double
    Public yGu As Double
    Public zGu As Double
    Public yGuS As Double
    Public zGuS As Double
    Public tetau As Double
    Public tetauS As Double
    Public IyGu As Double
    Public IzGu As Double
    Public IyzGu As Double
    Public Welysupu As Double
    Public Welyinfu As Double
    Public Welzsupu As Double
    Public Welzinfu As Double
    Public nvzsupu As Integer
    Public nvzinfu As Integer
    Public nvysupu As Integer
    Public nvyinfu As Integer
    Public vzsupu As Double
    Public vzinfu As Double
    Public vysupu As Double
    Public vyinfu As Double
    Public Iyp As Double
    Public Izp As Double
    Public Iyzp As Double
    Public ryp As Double
    Public rzp As Double
    Public ryzp As Double
    Public betastabyp As Double
    Public betastabzp As Double
    Public Welysupp As Double
    Public Welyinfp As Double
    Public Welzsupp As Double
    Public Welzinfp As Double
    Public nvzsupp As Integer
    Public nvzinfp As Integer
    Public nvysupp As Integer
    Public nvyinfp As Integer
    Public vzsupp As Double
    Public vzinfp As Double
    Public vysupp As Double
    Public vyinfp As Double
    Public Wplyp As Double
    Public zplyp As Double
    Public Wplzp As Double
    Public yplzp As Double
    Public yCu As Double
    Public zCu As Double
    Public yCuS As Double
    Public zCuS As Double
    Public yCp As Double
    Public zCp As Double
    Public It As Double
    Public Iw As Double
    Public wmax As Double
    Public wmin As Double
    Public nwmax As Integer
    Public nwmin As Integer
    Public IrC As Double
    Public betaYp As Double
    Public betaZp As Double
    Public w() As Double
End Structure

''' <summary>
''' Déclarée par le programme (Mod_SectionsParametrees) sans membre utilisé.
''' </summary>
Public Class SectionGeoPoly
End Class
