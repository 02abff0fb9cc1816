''' <summary>
''' Declares the form class with no members or event handlers of its own here.
''' </summary>
Public Class Frm_Help_Section
End Class
