<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_ContourChemin
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Grid_ContourChemin As System.Windows.Forms.DataGridView
    Friend WithEvents Lst_Actions As System.Windows.Forms.ComboBox
    Friend WithEvents Img_Chemin As System.Windows.Forms.PictureBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents Menu_Fichier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Ouvrir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_Enregistrer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Dialog_SaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Dialog_OpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Btn_Quitter As System.Windows.Forms.Button
    Friend WithEvents Chk_DisplayPointers As System.Windows.Forms.CheckBox
    Friend WithEvents Cdr_PointeurCourant As System.Windows.Forms.GroupBox
    Friend WithEvents Lbl_Ycurpoint As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Lbl_Titre As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Lbl_Alphacurpoint As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Grp_SectionMince As System.Windows.Forms.GroupBox
    Friend WithEvents Txt_Epaisseur As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Epaisseur As System.Windows.Forms.Label
    Friend WithEvents Menu_Edition As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_AnnulerModifications As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu_EffacerLeChemin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AideToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AideToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Chk_DisplayRepere As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Btn_Help_Section As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Col_Etape As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Figure As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Parametre1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Valeur1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Unite1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Parametre2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Valeur2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Unite2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Parametre3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Valeur3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Unite3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_CodeAction As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AProposDeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Btn_EpaisseurUnique As System.Windows.Forms.Button
    Friend WithEvents Chk_DesactiverTraitement As System.Windows.Forms.CheckBox
    Friend WithEvents NouveauContourCheminToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Lbl_SectionMince As System.Windows.Forms.Label
    Friend WithEvents Lbl_Xcurpoint As System.Windows.Forms.Label
End Class
