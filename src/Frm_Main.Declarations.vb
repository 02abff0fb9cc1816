Option Explicit On
Imports System.Resources
Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form
#Region "Declaration des objets et des variables"

#End Region
End Class
