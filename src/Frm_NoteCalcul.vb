''' <summary>
''' Aperçu et impression de la note de calcul MyNote.
''' </summary>
Public Class Frm_NoteCalcul
    Inherits Form

End Class
