''' <summary>
''' Declares an empty form class with no members or handlers of its own.
''' </summary>
Public Class Frm_Avertissement

End Class
