''' <summary>
''' Declares a help form class that adds no members, handlers or state here.
''' </summary>
Public Class Frm_Help_Affichage

End Class
