Imports SectionProperties
Partial Class Frm_ContourChemin
    Inherits System.Windows.Forms.Form

End Class
