''' <summary>
''' Bit flags naming the four sides of a border, combined with Or; Tous = 1+2+4+8 = 15 selects every
''' side, and Aucun selects none.
''' </summary>
Public Class Bordures
    Public Const Aucun As Integer = 0
    Public Const Gauche As Integer = 1
    Public Const Haut As Integer = 2
    Public Const Droite As Integer = 4
    Public Const Bas As Integer = 8
    Public Const Tous As Integer = 15
End Class
